Partial Class FrmSPR_CONFIRMD
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents tbNumberSpravki As System.Windows.Forms.TextBox
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents tbD_PRED As System.Windows.Forms.TextBox
   'Требуется для конструктора форм Windows
   Private components As System.ComponentModel.IContainer
   Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
   Friend WithEvents tbKKURS As System.Windows.Forms.TextBox
   Friend WithEvents tbSUMK As System.Windows.Forms.TextBox
   Friend WithEvents tbSUMP As System.Windows.Forms.TextBox
   Friend WithEvents cmbNameVALP As System.Windows.Forms.ComboBox
   Friend WithEvents cmbVALP As System.Windows.Forms.ComboBox
   Friend WithEvents tbNPP As System.Windows.Forms.TextBox
   Friend WithEvents lblKKURS As System.Windows.Forms.Label
   Friend WithEvents Label15 As System.Windows.Forms.Label
   Friend WithEvents Label14 As System.Windows.Forms.Label
   Friend WithEvents Label12 As System.Windows.Forms.Label
   Friend WithEvents Label10 As System.Windows.Forms.Label
   Friend WithEvents Label9 As System.Windows.Forms.Label
   Friend WithEvents Label7 As System.Windows.Forms.Label
   Friend WithEvents Label6 As System.Windows.Forms.Label
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents tbD_DOC As System.Windows.Forms.TextBox
   Friend WithEvents Label4 As System.Windows.Forms.Label
   Friend WithEvents cmdAdd As System.Windows.Forms.Button
   Friend WithEvents cmdExit As System.Windows.Forms.Button
   Friend WithEvents chkKOR As System.Windows.Forms.CheckBox
   Friend WithEvents cmbVALK As System.Windows.Forms.ComboBox
   Friend WithEvents cmbNameVALK As System.Windows.Forms.ComboBox
   Friend WithEvents Label19 As System.Windows.Forms.Label
   Friend WithEvents cmbTYPE As System.Windows.Forms.ComboBox
   Friend WithEvents Label5 As System.Windows.Forms.Label
   Friend WithEvents LN_PS As System.Windows.Forms.Label
   Friend WithEvents tbPrim As System.Windows.Forms.TextBox
   Friend WithEvents Label8 As System.Windows.Forms.Label
   Friend WithEvents Label11 As System.Windows.Forms.Label
   Friend WithEvents tbPrimCl As System.Windows.Forms.TextBox
   Friend WithEvents Label13 As System.Windows.Forms.Label
   Friend WithEvents tbStatus As System.Windows.Forms.TextBox
   Friend WithEvents cmbKODD As System.Windows.Forms.ComboBox
   Friend WithEvents tbN_GTD As System.Windows.Forms.TextBox
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_CONFIRMD))
      Me.Label1 = New System.Windows.Forms.Label()
      Me.tbNumberSpravki = New System.Windows.Forms.TextBox()
      Me.Label2 = New System.Windows.Forms.Label()
      Me.tbD_PRED = New System.Windows.Forms.TextBox()
      Me.GroupBox1 = New System.Windows.Forms.GroupBox()
      Me.Label8 = New System.Windows.Forms.Label()
      Me.tbPrim = New System.Windows.Forms.TextBox()
      Me.cmbTYPE = New System.Windows.Forms.ComboBox()
      Me.Label19 = New System.Windows.Forms.Label()
      Me.cmbNameVALK = New System.Windows.Forms.ComboBox()
      Me.cmbVALK = New System.Windows.Forms.ComboBox()
      Me.Label4 = New System.Windows.Forms.Label()
      Me.chkKOR = New System.Windows.Forms.CheckBox()
      Me.tbKKURS = New System.Windows.Forms.TextBox()
      Me.tbSUMK = New System.Windows.Forms.TextBox()
      Me.tbN_GTD = New System.Windows.Forms.TextBox()
      Me.tbSUMP = New System.Windows.Forms.TextBox()
      Me.cmbNameVALP = New System.Windows.Forms.ComboBox()
      Me.cmbVALP = New System.Windows.Forms.ComboBox()
      Me.cmbKODD = New System.Windows.Forms.ComboBox()
      Me.tbD_DOC = New System.Windows.Forms.TextBox()
      Me.tbNPP = New System.Windows.Forms.TextBox()
      Me.lblKKURS = New System.Windows.Forms.Label()
      Me.Label15 = New System.Windows.Forms.Label()
      Me.Label14 = New System.Windows.Forms.Label()
      Me.Label12 = New System.Windows.Forms.Label()
      Me.Label10 = New System.Windows.Forms.Label()
      Me.Label9 = New System.Windows.Forms.Label()
      Me.Label7 = New System.Windows.Forms.Label()
      Me.Label6 = New System.Windows.Forms.Label()
      Me.Label3 = New System.Windows.Forms.Label()
      Me.cmdAdd = New System.Windows.Forms.Button()
      Me.cmdExit = New System.Windows.Forms.Button()
      Me.Label5 = New System.Windows.Forms.Label()
      Me.LN_PS = New System.Windows.Forms.Label()
      Me.Label11 = New System.Windows.Forms.Label()
      Me.tbPrimCl = New System.Windows.Forms.TextBox()
      Me.Label13 = New System.Windows.Forms.Label()
      Me.tbStatus = New System.Windows.Forms.TextBox()
      Me.GroupBox1.SuspendLayout()
      Me.SuspendLayout()
      '
      'Label1
      '
      Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.Label1.Location = New System.Drawing.Point(0, 4)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(384, 24)
      Me.Label1.TabIndex = 32
      Me.Label1.Text = "Проект справки о подтверждающих документах №"
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'tbNumberSpravki
      '
      Me.tbNumberSpravki.Location = New System.Drawing.Point(384, 8)
      Me.tbNumberSpravki.Name = "tbNumberSpravki"
      Me.tbNumberSpravki.Size = New System.Drawing.Size(168, 20)
      Me.tbNumberSpravki.TabIndex = 0
      Me.tbNumberSpravki.Text = ""
      '
      'Label2
      '
      Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.Label2.Location = New System.Drawing.Point(336, 32)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(48, 20)
      Me.Label2.TabIndex = 34
      Me.Label2.Text = "от"
      Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'tbD_PRED
      '
      Me.tbD_PRED.Location = New System.Drawing.Point(384, 32)
      Me.tbD_PRED.MaxLength = 10
      Me.tbD_PRED.Name = "tbD_PRED"
      Me.tbD_PRED.Size = New System.Drawing.Size(168, 20)
      Me.tbD_PRED.TabIndex = 1
      Me.tbD_PRED.Text = ""
      '
      'GroupBox1
      '
      Me.GroupBox1.Controls.Add(Me.tbStatus)
      Me.GroupBox1.Controls.Add(Me.Label13)
      Me.GroupBox1.Controls.Add(Me.tbPrimCl)
      Me.GroupBox1.Controls.Add(Me.Label11)
      Me.GroupBox1.Controls.Add(Me.Label8)
      Me.GroupBox1.Controls.Add(Me.tbPrim)
      Me.GroupBox1.Controls.Add(Me.cmbTYPE)
      Me.GroupBox1.Controls.Add(Me.Label19)
      Me.GroupBox1.Controls.Add(Me.cmbNameVALK)
      Me.GroupBox1.Controls.Add(Me.cmbVALK)
      Me.GroupBox1.Controls.Add(Me.Label4)
      Me.GroupBox1.Controls.Add(Me.chkKOR)
      Me.GroupBox1.Controls.Add(Me.tbKKURS)
      Me.GroupBox1.Controls.Add(Me.tbSUMK)
      Me.GroupBox1.Controls.Add(Me.tbN_GTD)
      Me.GroupBox1.Controls.Add(Me.tbSUMP)
      Me.GroupBox1.Controls.Add(Me.cmbNameVALP)
      Me.GroupBox1.Controls.Add(Me.cmbVALP)
      Me.GroupBox1.Controls.Add(Me.cmbKODD)
      Me.GroupBox1.Controls.Add(Me.tbD_DOC)
      Me.GroupBox1.Controls.Add(Me.tbNPP)
      Me.GroupBox1.Controls.Add(Me.lblKKURS)
      Me.GroupBox1.Controls.Add(Me.Label15)
      Me.GroupBox1.Controls.Add(Me.Label14)
      Me.GroupBox1.Controls.Add(Me.Label12)
      Me.GroupBox1.Controls.Add(Me.Label10)
      Me.GroupBox1.Controls.Add(Me.Label9)
      Me.GroupBox1.Controls.Add(Me.Label7)
      Me.GroupBox1.Controls.Add(Me.Label6)
      Me.GroupBox1.Controls.Add(Me.Label3)
      Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.Size = New System.Drawing.Size(552, 360)
      Me.GroupBox1.TabIndex = 2
      Me.GroupBox1.TabStop = False
      '
      'Label8
      '
      Me.Label8.BackColor = System.Drawing.Color.Silver
      Me.Label8.Location = New System.Drawing.Point(8, 288)
      Me.Label8.Name = "Label8"
      Me.Label8.Size = New System.Drawing.Size(208, 19)
      Me.Label8.TabIndex = 122
      Me.Label8.Text = "Особые отметки Операциониста"
      '
      'tbPrim
      '
      Me.tbPrim.Location = New System.Drawing.Point(216, 288)
      Me.tbPrim.MaxLength = 100
      Me.tbPrim.Name = "tbPrim"
      Me.tbPrim.Size = New System.Drawing.Size(328, 20)
      Me.tbPrim.TabIndex = 16
      Me.tbPrim.Text = ""
      '
      'cmbTYPE
      '
      Me.cmbTYPE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cmbTYPE.Items.AddRange(New Object() {"1 - ЗАЧИСЛЕНИЕ", "2 - СПИСАНИЕ"})
      Me.cmbTYPE.Location = New System.Drawing.Point(216, 256)
      Me.cmbTYPE.Name = "cmbTYPE"
      Me.cmbTYPE.Size = New System.Drawing.Size(328, 21)
      Me.cmbTYPE.TabIndex = 15
      '
      'Label19
      '
      Me.Label19.BackColor = System.Drawing.Color.Silver
      Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.Label19.Location = New System.Drawing.Point(8, 256)
      Me.Label19.Name = "Label19"
      Me.Label19.Size = New System.Drawing.Size(208, 32)
      Me.Label19.TabIndex = 119
      Me.Label19.Text = "Детализация смешанного        контракта"
      '
      'cmbNameVALK
      '
      Me.cmbNameVALK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cmbNameVALK.Location = New System.Drawing.Point(320, 158)
      Me.cmbNameVALK.Name = "cmbNameVALK"
      Me.cmbNameVALK.Size = New System.Drawing.Size(224, 21)
      Me.cmbNameVALK.TabIndex = 11
      Me.cmbNameVALK.TabStop = False
      '
      'cmbVALK
      '
      Me.cmbVALK.Location = New System.Drawing.Point(216, 158)
      Me.cmbVALK.MaxLength = 3
      Me.cmbVALK.Name = "cmbVALK"
      Me.cmbVALK.Size = New System.Drawing.Size(99, 21)
      Me.cmbVALK.TabIndex = 10
      '
      'Label4
      '
      Me.Label4.BackColor = System.Drawing.Color.Silver
      Me.Label4.Location = New System.Drawing.Point(8, 232)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(208, 19)
      Me.Label4.TabIndex = 78
      Me.Label4.Text = "Признак корректировки записи"
      '
      'chkKOR
      '
      Me.chkKOR.Location = New System.Drawing.Point(216, 232)
      Me.chkKOR.Name = "chkKOR"
      Me.chkKOR.Size = New System.Drawing.Size(16, 16)
      Me.chkKOR.TabIndex = 14
      '
      'tbKKURS
      '
      Me.tbKKURS.Location = New System.Drawing.Point(216, 208)
      Me.tbKKURS.MaxLength = 20
      Me.tbKKURS.Name = "tbKKURS"
      Me.tbKKURS.Size = New System.Drawing.Size(328, 20)
      Me.tbKKURS.TabIndex = 13
      Me.tbKKURS.Text = ""
      '
      'tbSUMK
      '
      Me.tbSUMK.Location = New System.Drawing.Point(216, 184)
      Me.tbSUMK.MaxLength = 20
      Me.tbSUMK.Name = "tbSUMK"
      Me.tbSUMK.Size = New System.Drawing.Size(328, 20)
      Me.tbSUMK.TabIndex = 12
      Me.tbSUMK.Text = ""
      '
      'tbN_GTD
      '
      Me.tbN_GTD.Location = New System.Drawing.Point(216, 88)
      Me.tbN_GTD.MaxLength = 100
      Me.tbN_GTD.Name = "tbN_GTD"
      Me.tbN_GTD.Size = New System.Drawing.Size(328, 20)
      Me.tbN_GTD.TabIndex = 6
      Me.tbN_GTD.Text = ""
      '
      'tbSUMP
      '
      Me.tbSUMP.Location = New System.Drawing.Point(216, 136)
      Me.tbSUMP.MaxLength = 20
      Me.tbSUMP.Name = "tbSUMP"
      Me.tbSUMP.Size = New System.Drawing.Size(328, 20)
      Me.tbSUMP.TabIndex = 9
      Me.tbSUMP.Text = ""
      '
      'cmbNameVALP
      '
      Me.cmbNameVALP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cmbNameVALP.Location = New System.Drawing.Point(320, 112)
      Me.cmbNameVALP.Name = "cmbNameVALP"
      Me.cmbNameVALP.Size = New System.Drawing.Size(224, 21)
      Me.cmbNameVALP.TabIndex = 8
      Me.cmbNameVALP.TabStop = False
      '
      'cmbVALP
      '
      Me.cmbVALP.Location = New System.Drawing.Point(216, 112)
      Me.cmbVALP.MaxLength = 3
      Me.cmbVALP.Name = "cmbVALP"
      Me.cmbVALP.Size = New System.Drawing.Size(96, 21)
      Me.cmbVALP.TabIndex = 7
      '
      'cmbKODD
      '
      Me.cmbKODD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cmbKODD.Location = New System.Drawing.Point(216, 64)
      Me.cmbKODD.Name = "cmbKODD"
      Me.cmbKODD.Size = New System.Drawing.Size(328, 21)
      Me.cmbKODD.TabIndex = 5
      '
      'tbD_DOC
      '
      Me.tbD_DOC.Location = New System.Drawing.Point(216, 40)
      Me.tbD_DOC.MaxLength = 10
      Me.tbD_DOC.Name = "tbD_DOC"
      Me.tbD_DOC.Size = New System.Drawing.Size(328, 20)
      Me.tbD_DOC.TabIndex = 4
      Me.tbD_DOC.Text = ""
      '
      'tbNPP
      '
      Me.tbNPP.Location = New System.Drawing.Point(216, 16)
      Me.tbNPP.MaxLength = 20
      Me.tbNPP.Name = "tbNPP"
      Me.tbNPP.Size = New System.Drawing.Size(328, 20)
      Me.tbNPP.TabIndex = 3
      Me.tbNPP.Text = ""
      '
      'lblKKURS
      '
      Me.lblKKURS.BackColor = System.Drawing.Color.Silver
      Me.lblKKURS.Location = New System.Drawing.Point(8, 208)
      Me.lblKKURS.Name = "lblKKURS"
      Me.lblKKURS.Size = New System.Drawing.Size(208, 19)
      Me.lblKKURS.TabIndex = 76
      Me.lblKKURS.Text = "Кросс курс"
      '
      'Label15
      '
      Me.Label15.BackColor = System.Drawing.Color.Silver
      Me.Label15.Location = New System.Drawing.Point(8, 184)
      Me.Label15.Name = "Label15"
      Me.Label15.Size = New System.Drawing.Size(208, 18)
      Me.Label15.TabIndex = 75
      Me.Label15.Text = "Сумма в валюте цены контракта "
      '
      'Label14
      '
      Me.Label14.BackColor = System.Drawing.Color.Silver
      Me.Label14.Location = New System.Drawing.Point(8, 160)
      Me.Label14.Name = "Label14"
      Me.Label14.Size = New System.Drawing.Size(208, 19)
      Me.Label14.TabIndex = 74
      Me.Label14.Text = "Валюта цены контракта "
      '
      'Label12
      '
      Me.Label12.BackColor = System.Drawing.Color.Silver
      Me.Label12.Location = New System.Drawing.Point(8, 88)
      Me.Label12.Name = "Label12"
      Me.Label12.Size = New System.Drawing.Size(208, 18)
      Me.Label12.TabIndex = 72
      Me.Label12.Text = "Номер таможенной декларации"
      '
      'Label10
      '
      Me.Label10.BackColor = System.Drawing.Color.Silver
      Me.Label10.Location = New System.Drawing.Point(8, 136)
      Me.Label10.Name = "Label10"
      Me.Label10.Size = New System.Drawing.Size(208, 18)
      Me.Label10.TabIndex = 70
      Me.Label10.Text = "Сумма документа"
      '
      'Label9
      '
      Me.Label9.BackColor = System.Drawing.Color.Silver
      Me.Label9.Location = New System.Drawing.Point(8, 112)
      Me.Label9.Name = "Label9"
      Me.Label9.Size = New System.Drawing.Size(208, 19)
      Me.Label9.TabIndex = 69
      Me.Label9.Text = "Валюта документа"
      '
      'Label7
      '
      Me.Label7.BackColor = System.Drawing.Color.Silver
      Me.Label7.Location = New System.Drawing.Point(8, 64)
      Me.Label7.Name = "Label7"
      Me.Label7.Size = New System.Drawing.Size(208, 19)
      Me.Label7.TabIndex = 67
      Me.Label7.Text = "Код вида документа"
      '
      'Label6
      '
      Me.Label6.BackColor = System.Drawing.Color.Silver
      Me.Label6.Location = New System.Drawing.Point(8, 40)
      Me.Label6.Name = "Label6"
      Me.Label6.Size = New System.Drawing.Size(208, 19)
      Me.Label6.TabIndex = 66
      Me.Label6.Text = "Дата"
      '
      'Label3
      '
      Me.Label3.BackColor = System.Drawing.Color.Silver
      Me.Label3.Location = New System.Drawing.Point(8, 16)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(208, 19)
      Me.Label3.TabIndex = 63
      Me.Label3.Text = "Номер п/п"
      '
      'cmdAdd
      '
      Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.cmdAdd.Location = New System.Drawing.Point(8, 424)
      Me.cmdAdd.Name = "cmdAdd"
      Me.cmdAdd.Size = New System.Drawing.Size(120, 24)
      Me.cmdAdd.TabIndex = 17
      Me.cmdAdd.Text = "Добавить"
      '
      'cmdExit
      '
      Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.cmdExit.Location = New System.Drawing.Point(440, 424)
      Me.cmdExit.Name = "cmdExit"
      Me.cmdExit.Size = New System.Drawing.Size(120, 24)
      Me.cmdExit.TabIndex = 18
      Me.cmdExit.Text = "Выход"
      '
      'Label5
      '
      Me.Label5.Location = New System.Drawing.Point(16, 32)
      Me.Label5.Name = "Label5"
      Me.Label5.Size = New System.Drawing.Size(56, 24)
      Me.Label5.TabIndex = 35
      Me.Label5.Text = "ПС №"
      '
      'LN_PS
      '
      Me.LN_PS.Location = New System.Drawing.Point(88, 32)
      Me.LN_PS.Name = "LN_PS"
      Me.LN_PS.Size = New System.Drawing.Size(240, 24)
      Me.LN_PS.TabIndex = 36
      '
      'Label11
      '
      Me.Label11.BackColor = System.Drawing.Color.Silver
      Me.Label11.Location = New System.Drawing.Point(8, 312)
      Me.Label11.Name = "Label11"
      Me.Label11.Size = New System.Drawing.Size(208, 18)
      Me.Label11.TabIndex = 123
      Me.Label11.Text = "Особые отметки  Клиента"
      '
      'tbPrimCl
      '
      Me.tbPrimCl.Location = New System.Drawing.Point(216, 312)
      Me.tbPrimCl.MaxLength = 100
      Me.tbPrimCl.Name = "tbPrimCl"
      Me.tbPrimCl.Size = New System.Drawing.Size(328, 20)
      Me.tbPrimCl.TabIndex = 124
      Me.tbPrimCl.Text = ""
      '
      'Label13
      '
      Me.Label13.BackColor = System.Drawing.Color.Silver
      Me.Label13.Location = New System.Drawing.Point(8, 336)
      Me.Label13.Name = "Label13"
      Me.Label13.Size = New System.Drawing.Size(208, 18)
      Me.Label13.TabIndex = 125
      Me.Label13.Text = "Статус проекта"
      '
      'tbStatus
      '
      Me.tbStatus.Location = New System.Drawing.Point(216, 336)
      Me.tbStatus.MaxLength = 100
      Me.tbStatus.Name = "tbStatus"
      Me.tbStatus.Size = New System.Drawing.Size(328, 20)
      Me.tbStatus.TabIndex = 126
      Me.tbStatus.Text = ""
      '
      'FrmSPR_CONFIRMD
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
      Me.ClientSize = New System.Drawing.Size(563, 455)
      Me.Controls.Add(Me.LN_PS)
      Me.Controls.Add(Me.Label5)
      Me.Controls.Add(Me.cmdExit)
      Me.Controls.Add(Me.cmdAdd)
      Me.Controls.Add(Me.GroupBox1)
      Me.Controls.Add(Me.tbD_PRED)
      Me.Controls.Add(Me.tbNumberSpravki)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.Label1)
      Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.KeyPreview = True
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FrmSPR_CONFIRMD"
      Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.GroupBox1.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
