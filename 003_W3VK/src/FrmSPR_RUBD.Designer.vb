<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSPR_RUBD
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbNumberSpravki As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbD_PRED As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbNPP As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents tbD_ZACH As System.Windows.Forms.TextBox
    Friend WithEvents cmbKODOP As System.Windows.Forms.ComboBox
    Friend WithEvents tbSUM_RUB As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbPS As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbNumSchet As System.Windows.Forms.ComboBox
    Friend WithEvents lblKKURS As System.Windows.Forms.Label
    Friend WithEvents tbKKURS As System.Windows.Forms.TextBox
    Friend WithEvents cmbVALK As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNameVALK As System.Windows.Forms.ComboBox
    Friend WithEvents tbSUMK As System.Windows.Forms.TextBox
    Friend WithEvents cmbNumberSpravki As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTipKODOP As System.Windows.Forms.ToolTip
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbPrim As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbPrimCl As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbStatus As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_RUBD))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbNumberSpravki = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbD_PRED = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbStatus = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbPrimCl = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbPrim = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbNameVALK = New System.Windows.Forms.ComboBox
        Me.cmbVALK = New System.Windows.Forms.ComboBox
        Me.tbKKURS = New System.Windows.Forms.TextBox
        Me.lblKKURS = New System.Windows.Forms.Label
        Me.tbSUMK = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmbPS = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbKODOP = New System.Windows.Forms.ComboBox
        Me.tbSUM_RUB = New System.Windows.Forms.TextBox
        Me.tbD_ZACH = New System.Windows.Forms.TextBox
        Me.tbNPP = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbNumSchet = New System.Windows.Forms.ComboBox
        Me.cmbNumberSpravki = New System.Windows.Forms.ComboBox
        Me.ToolTipKODOP = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 24)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Проект справки о поступлении валюты РФ №"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbNumberSpravki
        '
        Me.tbNumberSpravki.Location = New System.Drawing.Point(370, 10)
        Me.tbNumberSpravki.Name = "tbNumberSpravki"
        Me.tbNumberSpravki.Size = New System.Drawing.Size(185, 20)
        Me.tbNumberSpravki.TabIndex = 0
        Me.tbNumberSpravki.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(184, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 20)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "от"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbD_PRED
        '
        Me.tbD_PRED.Location = New System.Drawing.Point(224, 32)
        Me.tbD_PRED.MaxLength = 10
        Me.tbD_PRED.Name = "tbD_PRED"
        Me.tbD_PRED.Size = New System.Drawing.Size(144, 20)
        Me.tbD_PRED.TabIndex = 1
        Me.tbD_PRED.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbStatus)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.tbPrimCl)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.tbPrim)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbNameVALK)
        Me.GroupBox1.Controls.Add(Me.cmbVALK)
        Me.GroupBox1.Controls.Add(Me.tbKKURS)
        Me.GroupBox1.Controls.Add(Me.lblKKURS)
        Me.GroupBox1.Controls.Add(Me.tbSUMK)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.cmbPS)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.cmbKODOP)
        Me.GroupBox1.Controls.Add(Me.tbSUM_RUB)
        Me.GroupBox1.Controls.Add(Me.tbD_ZACH)
        Me.GroupBox1.Controls.Add(Me.tbNPP)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 106)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(552, 286)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'tbStatus
        '
        Me.tbStatus.Location = New System.Drawing.Point(216, 256)
        Me.tbStatus.MaxLength = 100
        Me.tbStatus.Name = "tbStatus"
        Me.tbStatus.Size = New System.Drawing.Size(328, 20)
        Me.tbStatus.TabIndex = 93
        Me.tbStatus.Text = ""
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Silver
        Me.Label8.Location = New System.Drawing.Point(8, 256)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(208, 18)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "Статус проекта"
        '
        'tbPrimCl
        '
        Me.tbPrimCl.Location = New System.Drawing.Point(216, 232)
        Me.tbPrimCl.MaxLength = 100
        Me.tbPrimCl.Name = "tbPrimCl"
        Me.tbPrimCl.Size = New System.Drawing.Size(328, 20)
        Me.tbPrimCl.TabIndex = 91
        Me.tbPrimCl.Text = ""
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Silver
        Me.Label5.Location = New System.Drawing.Point(8, 232)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(208, 18)
        Me.Label5.TabIndex = 90
        Me.Label5.Text = "Особые отметки  Клиента"
        '
        'tbPrim
        '
        Me.tbPrim.Location = New System.Drawing.Point(216, 208)
        Me.tbPrim.MaxLength = 100
        Me.tbPrim.Name = "tbPrim"
        Me.tbPrim.Size = New System.Drawing.Size(328, 20)
        Me.tbPrim.TabIndex = 89
        Me.tbPrim.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Silver
        Me.Label4.Location = New System.Drawing.Point(8, 208)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 18)
        Me.Label4.TabIndex = 88
        Me.Label4.Text = "Особые отметки Операциониста"
        '
        'cmbNameVALK
        '
        Me.cmbNameVALK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNameVALK.Location = New System.Drawing.Point(322, 137)
        Me.cmbNameVALK.Name = "cmbNameVALK"
        Me.cmbNameVALK.Size = New System.Drawing.Size(221, 21)
        Me.cmbNameVALK.TabIndex = 10
        Me.cmbNameVALK.TabStop = False
        '
        'cmbVALK
        '
        Me.cmbVALK.Location = New System.Drawing.Point(216, 137)
        Me.cmbVALK.MaxLength = 3
        Me.cmbVALK.Name = "cmbVALK"
        Me.cmbVALK.Size = New System.Drawing.Size(99, 21)
        Me.cmbVALK.TabIndex = 9
        '
        'tbKKURS
        '
        Me.tbKKURS.Location = New System.Drawing.Point(216, 184)
        Me.tbKKURS.MaxLength = 20
        Me.tbKKURS.Name = "tbKKURS"
        Me.tbKKURS.Size = New System.Drawing.Size(328, 20)
        Me.tbKKURS.TabIndex = 12
        Me.tbKKURS.Text = ""
        '
        'lblKKURS
        '
        Me.lblKKURS.BackColor = System.Drawing.Color.Silver
        Me.lblKKURS.Location = New System.Drawing.Point(8, 184)
        Me.lblKKURS.Name = "lblKKURS"
        Me.lblKKURS.Size = New System.Drawing.Size(208, 18)
        Me.lblKKURS.TabIndex = 87
        Me.lblKKURS.Text = "Кросс курс"
        '
        'tbSUMK
        '
        Me.tbSUMK.Location = New System.Drawing.Point(216, 160)
        Me.tbSUMK.MaxLength = 20
        Me.tbSUMK.Name = "tbSUMK"
        Me.tbSUMK.Size = New System.Drawing.Size(328, 20)
        Me.tbSUMK.TabIndex = 11
        Me.tbSUMK.Text = ""
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Silver
        Me.Label15.Location = New System.Drawing.Point(8, 160)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(208, 19)
        Me.Label15.TabIndex = 85
        Me.Label15.Text = "Сумма в валюте цены контракта "
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Silver
        Me.Label14.Location = New System.Drawing.Point(8, 136)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(208, 18)
        Me.Label14.TabIndex = 82
        Me.Label14.Text = "Валюта цены контракта "
        '
        'cmbPS
        '
        Me.cmbPS.Location = New System.Drawing.Point(216, 112)
        Me.cmbPS.MaxLength = 22
        Me.cmbPS.Name = "cmbPS"
        Me.cmbPS.Size = New System.Drawing.Size(328, 21)
        Me.cmbPS.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Silver
        Me.Label13.Location = New System.Drawing.Point(8, 112)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(208, 19)
        Me.Label13.TabIndex = 80
        Me.Label13.Text = "Номер Паспорта сделки"
        '
        'cmbKODOP
        '
        Me.cmbKODOP.Location = New System.Drawing.Point(216, 64)
        Me.cmbKODOP.MaxLength = 5
        Me.cmbKODOP.Name = "cmbKODOP"
        Me.cmbKODOP.Size = New System.Drawing.Size(328, 21)
        Me.cmbKODOP.TabIndex = 6
        '
        'tbSUM_RUB
        '
        Me.tbSUM_RUB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSUM_RUB.Location = New System.Drawing.Point(216, 88)
        Me.tbSUM_RUB.MaxLength = 20
        Me.tbSUM_RUB.Name = "tbSUM_RUB"
        Me.tbSUM_RUB.Size = New System.Drawing.Size(328, 20)
        Me.tbSUM_RUB.TabIndex = 7
        Me.tbSUM_RUB.Text = ""
        '
        'tbD_ZACH
        '
        Me.tbD_ZACH.Location = New System.Drawing.Point(216, 40)
        Me.tbD_ZACH.MaxLength = 10
        Me.tbD_ZACH.Name = "tbD_ZACH"
        Me.tbD_ZACH.Size = New System.Drawing.Size(328, 20)
        Me.tbD_ZACH.TabIndex = 5
        Me.tbD_ZACH.Text = ""
        '
        'tbNPP
        '
        Me.tbNPP.Location = New System.Drawing.Point(216, 16)
        Me.tbNPP.MaxLength = 20
        Me.tbNPP.Name = "tbNPP"
        Me.tbNPP.Size = New System.Drawing.Size(328, 20)
        Me.tbNPP.TabIndex = 4
        Me.tbNPP.Text = ""
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Silver
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(208, 18)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Сумма платежа в рублях"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Silver
        Me.Label7.Location = New System.Drawing.Point(8, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(216, 19)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "Код вида валютной операции"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Silver
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 19)
        Me.Label6.TabIndex = 66
        Me.Label6.Text = "Дата зачисления"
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
        Me.cmdAdd.Location = New System.Drawing.Point(7, 400)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(120, 23)
        Me.cmdAdd.TabIndex = 13
        Me.cmdAdd.Text = "Добавить"
        '
        'cmdExit
        '
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(439, 400)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(120, 23)
        Me.cmdExit.TabIndex = 14
        Me.cmdExit.Text = "Выход"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbNumSchet)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(552, 48)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Номер счета Клиента банка в валюте РФ"
        '
        'cmbNumSchet
        '
        Me.cmbNumSchet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumSchet.Location = New System.Drawing.Point(8, 16)
        Me.cmbNumSchet.MaxLength = 50
        Me.cmbNumSchet.Name = "cmbNumSchet"
        Me.cmbNumSchet.Size = New System.Drawing.Size(536, 21)
        Me.cmbNumSchet.TabIndex = 2
        '
        'cmbNumberSpravki
        '
        Me.cmbNumberSpravki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumberSpravki.Location = New System.Drawing.Point(370, 10)
        Me.cmbNumberSpravki.Name = "cmbNumberSpravki"
        Me.cmbNumberSpravki.Size = New System.Drawing.Size(192, 21)
        Me.cmbNumberSpravki.TabIndex = 0
        Me.cmbNumberSpravki.Visible = False
        '
        'ToolTipKODOP
        '
        Me.ToolTipKODOP.AutoPopDelay = 5000
        Me.ToolTipKODOP.InitialDelay = 500
        Me.ToolTipKODOP.ReshowDelay = 100
        '
        'FrmSPR_RUBD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.ClientSize = New System.Drawing.Size(570, 431)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tbD_PRED)
        Me.Controls.Add(Me.tbNumberSpravki)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbNumberSpravki)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FrmSPR_RUBD"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
