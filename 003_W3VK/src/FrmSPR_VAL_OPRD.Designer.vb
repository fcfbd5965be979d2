<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSPR_VAL_OPRD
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbD_PRED As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblKKURS As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbKKURS As System.Windows.Forms.TextBox
    Friend WithEvents tbSUMK As System.Windows.Forms.TextBox
    Friend WithEvents cmbPS As System.Windows.Forms.ComboBox
    Friend WithEvents tbN_ZA As System.Windows.Forms.TextBox
    Friend WithEvents tbD_ZA As System.Windows.Forms.TextBox
    Friend WithEvents tbSUMP As System.Windows.Forms.TextBox
    Friend WithEvents cmbNameVALP As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVALP As System.Windows.Forms.ComboBox
    Friend WithEvents cmbKODOP As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDIRECTION As System.Windows.Forms.ComboBox
    Friend WithEvents tbD_SPR As System.Windows.Forms.TextBox
    Friend WithEvents cmbNumSchet As System.Windows.Forms.ComboBox
    Friend WithEvents tbN_UVED As System.Windows.Forms.TextBox
    Friend WithEvents tbNPP As System.Windows.Forms.TextBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents tbNumberSpravki As System.Windows.Forms.TextBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmbVALK As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNameVALK As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNumberSpravki As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTipKODOP As System.Windows.Forms.ToolTip
    Friend WithEvents tbPrim As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbPrimCl As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents tbStatus As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_VAL_OPRD))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbD_PRED = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbStatus = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.tbPrimCl = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.tbPrim = New System.Windows.Forms.TextBox
        Me.cmbNameVALK = New System.Windows.Forms.ComboBox
        Me.cmbVALK = New System.Windows.Forms.ComboBox
        Me.tbKKURS = New System.Windows.Forms.TextBox
        Me.tbSUMK = New System.Windows.Forms.TextBox
        Me.cmbPS = New System.Windows.Forms.ComboBox
        Me.tbN_ZA = New System.Windows.Forms.TextBox
        Me.tbD_ZA = New System.Windows.Forms.TextBox
        Me.tbSUMP = New System.Windows.Forms.TextBox
        Me.cmbNameVALP = New System.Windows.Forms.ComboBox
        Me.cmbVALP = New System.Windows.Forms.ComboBox
        Me.cmbKODOP = New System.Windows.Forms.ComboBox
        Me.cmbDIRECTION = New System.Windows.Forms.ComboBox
        Me.tbD_SPR = New System.Windows.Forms.TextBox
        Me.cmbNumSchet = New System.Windows.Forms.ComboBox
        Me.tbN_UVED = New System.Windows.Forms.TextBox
        Me.tbNPP = New System.Windows.Forms.TextBox
        Me.lblKKURS = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.tbNumberSpravki = New System.Windows.Forms.TextBox
        Me.cmbNumberSpravki = New System.Windows.Forms.ComboBox
        Me.ToolTipKODOP = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 24)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Проект справки о валютных операциях №"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(199, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 20)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "от"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbD_PRED
        '
        Me.tbD_PRED.Location = New System.Drawing.Point(226, 39)
        Me.tbD_PRED.MaxLength = 10
        Me.tbD_PRED.Name = "tbD_PRED"
        Me.tbD_PRED.Size = New System.Drawing.Size(144, 20)
        Me.tbD_PRED.TabIndex = 1
        Me.tbD_PRED.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbStatus)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.tbPrimCl)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.tbPrim)
        Me.GroupBox1.Controls.Add(Me.cmbNameVALK)
        Me.GroupBox1.Controls.Add(Me.cmbVALK)
        Me.GroupBox1.Controls.Add(Me.tbKKURS)
        Me.GroupBox1.Controls.Add(Me.tbSUMK)
        Me.GroupBox1.Controls.Add(Me.cmbPS)
        Me.GroupBox1.Controls.Add(Me.tbN_ZA)
        Me.GroupBox1.Controls.Add(Me.tbD_ZA)
        Me.GroupBox1.Controls.Add(Me.tbSUMP)
        Me.GroupBox1.Controls.Add(Me.cmbNameVALP)
        Me.GroupBox1.Controls.Add(Me.cmbVALP)
        Me.GroupBox1.Controls.Add(Me.cmbKODOP)
        Me.GroupBox1.Controls.Add(Me.cmbDIRECTION)
        Me.GroupBox1.Controls.Add(Me.tbD_SPR)
        Me.GroupBox1.Controls.Add(Me.cmbNumSchet)
        Me.GroupBox1.Controls.Add(Me.tbN_UVED)
        Me.GroupBox1.Controls.Add(Me.tbNPP)
        Me.GroupBox1.Controls.Add(Me.lblKKURS)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(552, 424)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'tbStatus
        '
        Me.tbStatus.Location = New System.Drawing.Point(232, 400)
        Me.tbStatus.MaxLength = 100
        Me.tbStatus.Name = "tbStatus"
        Me.tbStatus.Size = New System.Drawing.Size(309, 20)
        Me.tbStatus.TabIndex = 94
        Me.tbStatus.Text = ""
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Silver
        Me.Label18.Location = New System.Drawing.Point(8, 400)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(225, 19)
        Me.Label18.TabIndex = 93
        Me.Label18.Text = "Статус проекта"
        '
        'tbPrimCl
        '
        Me.tbPrimCl.Location = New System.Drawing.Point(232, 376)
        Me.tbPrimCl.MaxLength = 100
        Me.tbPrimCl.Name = "tbPrimCl"
        Me.tbPrimCl.Size = New System.Drawing.Size(309, 20)
        Me.tbPrimCl.TabIndex = 92
        Me.tbPrimCl.Text = ""
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Silver
        Me.Label16.Location = New System.Drawing.Point(8, 352)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(225, 19)
        Me.Label16.TabIndex = 78
        Me.Label16.Text = "Особые отметки  Операциониста"
        '
        'tbPrim
        '
        Me.tbPrim.Location = New System.Drawing.Point(232, 352)
        Me.tbPrim.MaxLength = 100
        Me.tbPrim.Name = "tbPrim"
        Me.tbPrim.Size = New System.Drawing.Size(309, 20)
        Me.tbPrim.TabIndex = 19
        Me.tbPrim.Text = ""
        '
        'cmbNameVALK
        '
        Me.cmbNameVALK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNameVALK.Location = New System.Drawing.Point(336, 280)
        Me.cmbNameVALK.Name = "cmbNameVALK"
        Me.cmbNameVALK.Size = New System.Drawing.Size(206, 21)
        Me.cmbNameVALK.TabIndex = 16
        Me.cmbNameVALK.TabStop = False
        '
        'cmbVALK
        '
        Me.cmbVALK.Location = New System.Drawing.Point(233, 280)
        Me.cmbVALK.MaxLength = 3
        Me.cmbVALK.Name = "cmbVALK"
        Me.cmbVALK.Size = New System.Drawing.Size(99, 21)
        Me.cmbVALK.TabIndex = 15
        '
        'tbKKURS
        '
        Me.tbKKURS.Location = New System.Drawing.Point(233, 328)
        Me.tbKKURS.MaxLength = 20
        Me.tbKKURS.Name = "tbKKURS"
        Me.tbKKURS.Size = New System.Drawing.Size(309, 20)
        Me.tbKKURS.TabIndex = 18
        Me.tbKKURS.Text = ""
        '
        'tbSUMK
        '
        Me.tbSUMK.Location = New System.Drawing.Point(233, 304)
        Me.tbSUMK.MaxLength = 20
        Me.tbSUMK.Name = "tbSUMK"
        Me.tbSUMK.Size = New System.Drawing.Size(309, 20)
        Me.tbSUMK.TabIndex = 17
        Me.tbSUMK.Text = ""
        '
        'cmbPS
        '
        Me.cmbPS.Location = New System.Drawing.Point(233, 256)
        Me.cmbPS.MaxLength = 22
        Me.cmbPS.Name = "cmbPS"
        Me.cmbPS.Size = New System.Drawing.Size(309, 21)
        Me.cmbPS.TabIndex = 14
        '
        'tbN_ZA
        '
        Me.tbN_ZA.Location = New System.Drawing.Point(233, 232)
        Me.tbN_ZA.MaxLength = 50
        Me.tbN_ZA.Name = "tbN_ZA"
        Me.tbN_ZA.Size = New System.Drawing.Size(309, 20)
        Me.tbN_ZA.TabIndex = 13
        Me.tbN_ZA.Text = ""
        '
        'tbD_ZA
        '
        Me.tbD_ZA.Location = New System.Drawing.Point(233, 208)
        Me.tbD_ZA.MaxLength = 10
        Me.tbD_ZA.Name = "tbD_ZA"
        Me.tbD_ZA.Size = New System.Drawing.Size(309, 20)
        Me.tbD_ZA.TabIndex = 12
        Me.tbD_ZA.Text = ""
        '
        'tbSUMP
        '
        Me.tbSUMP.Location = New System.Drawing.Point(233, 184)
        Me.tbSUMP.MaxLength = 20
        Me.tbSUMP.Name = "tbSUMP"
        Me.tbSUMP.Size = New System.Drawing.Size(309, 20)
        Me.tbSUMP.TabIndex = 11
        Me.tbSUMP.Text = ""
        '
        'cmbNameVALP
        '
        Me.cmbNameVALP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNameVALP.Location = New System.Drawing.Point(320, 160)
        Me.cmbNameVALP.Name = "cmbNameVALP"
        Me.cmbNameVALP.Size = New System.Drawing.Size(223, 21)
        Me.cmbNameVALP.TabIndex = 10
        '
        'cmbVALP
        '
        Me.cmbVALP.Location = New System.Drawing.Point(233, 160)
        Me.cmbVALP.MaxLength = 3
        Me.cmbVALP.Name = "cmbVALP"
        Me.cmbVALP.Size = New System.Drawing.Size(82, 21)
        Me.cmbVALP.TabIndex = 9
        '
        'cmbKODOP
        '
        Me.cmbKODOP.Location = New System.Drawing.Point(233, 136)
        Me.cmbKODOP.MaxLength = 5
        Me.cmbKODOP.Name = "cmbKODOP"
        Me.cmbKODOP.Size = New System.Drawing.Size(310, 21)
        Me.cmbKODOP.TabIndex = 8
        '
        'cmbDIRECTION
        '
        Me.cmbDIRECTION.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDIRECTION.Items.AddRange(New Object() {"1 - ЗАЧИСЛЕНИЕ", "2 - СПИСАНИЕ"})
        Me.cmbDIRECTION.Location = New System.Drawing.Point(233, 112)
        Me.cmbDIRECTION.Name = "cmbDIRECTION"
        Me.cmbDIRECTION.Size = New System.Drawing.Size(310, 21)
        Me.cmbDIRECTION.TabIndex = 7
        '
        'tbD_SPR
        '
        Me.tbD_SPR.Location = New System.Drawing.Point(233, 88)
        Me.tbD_SPR.MaxLength = 10
        Me.tbD_SPR.Name = "tbD_SPR"
        Me.tbD_SPR.Size = New System.Drawing.Size(309, 20)
        Me.tbD_SPR.TabIndex = 6
        Me.tbD_SPR.Text = ""
        '
        'cmbNumSchet
        '
        Me.cmbNumSchet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumSchet.Location = New System.Drawing.Point(233, 64)
        Me.cmbNumSchet.MaxLength = 50
        Me.cmbNumSchet.Name = "cmbNumSchet"
        Me.cmbNumSchet.Size = New System.Drawing.Size(310, 21)
        Me.cmbNumSchet.TabIndex = 5
        '
        'tbN_UVED
        '
        Me.tbN_UVED.Location = New System.Drawing.Point(233, 40)
        Me.tbN_UVED.MaxLength = 50
        Me.tbN_UVED.Name = "tbN_UVED"
        Me.tbN_UVED.Size = New System.Drawing.Size(309, 20)
        Me.tbN_UVED.TabIndex = 4
        Me.tbN_UVED.Text = ""
        '
        'tbNPP
        '
        Me.tbNPP.Location = New System.Drawing.Point(233, 16)
        Me.tbNPP.MaxLength = 20
        Me.tbNPP.Name = "tbNPP"
        Me.tbNPP.Size = New System.Drawing.Size(309, 20)
        Me.tbNPP.TabIndex = 3
        Me.tbNPP.Text = ""
        '
        'lblKKURS
        '
        Me.lblKKURS.BackColor = System.Drawing.Color.Silver
        Me.lblKKURS.Location = New System.Drawing.Point(8, 329)
        Me.lblKKURS.Name = "lblKKURS"
        Me.lblKKURS.Size = New System.Drawing.Size(225, 19)
        Me.lblKKURS.TabIndex = 76
        Me.lblKKURS.Text = "Кросс курс"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Silver
        Me.Label15.Location = New System.Drawing.Point(8, 300)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(225, 25)
        Me.Label15.TabIndex = 75
        Me.Label15.Text = "Сумма в валюте цены контракта (кредитного договора)"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Silver
        Me.Label14.Location = New System.Drawing.Point(8, 273)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(225, 26)
        Me.Label14.TabIndex = 74
        Me.Label14.Text = "Валюта цены контракта (кредитного договора)"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Silver
        Me.Label13.Location = New System.Drawing.Point(8, 256)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(225, 19)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "Номер Паспорта сделки"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Silver
        Me.Label12.Location = New System.Drawing.Point(8, 232)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(225, 19)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Номер заявления о резервировании"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Silver
        Me.Label11.Location = New System.Drawing.Point(8, 208)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(225, 20)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Дата заявления о резервировании"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Silver
        Me.Label10.Location = New System.Drawing.Point(8, 183)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(225, 19)
        Me.Label10.TabIndex = 70
        Me.Label10.Text = "Сумма платежа"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Silver
        Me.Label9.Location = New System.Drawing.Point(8, 160)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(225, 19)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "Валюта платежа"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Silver
        Me.Label8.Location = New System.Drawing.Point(8, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(232, 18)
        Me.Label8.TabIndex = 68
        Me.Label8.Text = "Код вида валютной операции"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Silver
        Me.Label7.Location = New System.Drawing.Point(8, 115)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(225, 19)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "Направление платежа"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Silver
        Me.Label6.Location = New System.Drawing.Point(8, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(225, 18)
        Me.Label6.TabIndex = 66
        Me.Label6.Text = "Дата"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Silver
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(225, 19)
        Me.Label5.TabIndex = 65
        Me.Label5.Text = "Номер счета"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Silver
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(225, 32)
        Me.Label4.TabIndex = 64
        Me.Label4.Text = "№ уведомления (зачисление); № расчетного документа (списание)"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Silver
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 19)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "Номер п/п"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Silver
        Me.Label17.Location = New System.Drawing.Point(8, 376)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(225, 19)
        Me.Label17.TabIndex = 91
        Me.Label17.Text = "Особые отметки  Клиента"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(8, 488)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(120, 24)
        Me.cmdAdd.TabIndex = 20
        Me.cmdAdd.Text = "Добавить"
        '
        'cmdExit
        '
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(440, 488)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(120, 24)
        Me.cmdExit.TabIndex = 21
        Me.cmdExit.Text = "Выход"
        '
        'tbNumberSpravki
        '
        Me.tbNumberSpravki.Location = New System.Drawing.Point(368, 8)
        Me.tbNumberSpravki.Name = "tbNumberSpravki"
        Me.tbNumberSpravki.Size = New System.Drawing.Size(192, 20)
        Me.tbNumberSpravki.TabIndex = 0
        Me.tbNumberSpravki.Text = ""
        '
        'cmbNumberSpravki
        '
        Me.cmbNumberSpravki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumberSpravki.Location = New System.Drawing.Point(336, 8)
        Me.cmbNumberSpravki.Name = "cmbNumberSpravki"
        Me.cmbNumberSpravki.Size = New System.Drawing.Size(219, 21)
        Me.cmbNumberSpravki.TabIndex = 0
        Me.cmbNumberSpravki.Visible = False
        '
        'ToolTipKODOP
        '
        Me.ToolTipKODOP.AutoPopDelay = 5000
        Me.ToolTipKODOP.InitialDelay = 500
        Me.ToolTipKODOP.ReshowDelay = 100
        '
        'FrmSPR_VAL_OPRD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.ClientSize = New System.Drawing.Size(563, 519)
        Me.Controls.Add(Me.cmbNumberSpravki)
        Me.Controls.Add(Me.tbNumberSpravki)
        Me.Controls.Add(Me.tbD_PRED)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSPR_VAL_OPRD"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
