Partial Public Class FrmSPR_RUB
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSPR_RUB As System.Windows.Forms.ComboBox
    Friend WithEvents GridSPR_RUB As System.Windows.Forms.DataGrid
    Friend WithEvents CntMnuSPR_RUB As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuToOPLATA As System.Windows.Forms.MenuItem
    Friend WithEvents LblNOMER_SPR As System.Windows.Forms.Label
    Friend WithEvents lblDATE_SIGN As System.Windows.Forms.Label
    Friend WithEvents lblSTATUS As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_RUB))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbSPR_RUB = New System.Windows.Forms.ComboBox
        Me.GridSPR_RUB = New System.Windows.Forms.DataGrid
        Me.CntMnuSPR_RUB = New System.Windows.Forms.ContextMenu
        Me.MnuAdd = New System.Windows.Forms.MenuItem
        Me.MnuEdit = New System.Windows.Forms.MenuItem
        Me.MnuDel = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuToOPLATA = New System.Windows.Forms.MenuItem
        Me.LblNOMER_SPR = New System.Windows.Forms.Label
        Me.lblDATE_SIGN = New System.Windows.Forms.Label
        Me.lblSTATUS = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridSPR_RUB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbSPR_RUB)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(523, 48)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Список проектов справок о поступлении валюты РФ"
        '
        'cmbSPR_RUB
        '
        Me.cmbSPR_RUB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSPR_RUB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSPR_RUB.Location = New System.Drawing.Point(8, 16)
        Me.cmbSPR_RUB.Name = "cmbSPR_RUB"
        Me.cmbSPR_RUB.Size = New System.Drawing.Size(511, 21)
        Me.cmbSPR_RUB.TabIndex = 1
        '
        'GridSPR_RUB
        '
        Me.GridSPR_RUB.AlternatingBackColor = System.Drawing.Color.Silver
        Me.GridSPR_RUB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridSPR_RUB.BackColor = System.Drawing.Color.White
        Me.GridSPR_RUB.CaptionForeColor = System.Drawing.Color.White
        Me.GridSPR_RUB.CaptionText = "Информация из текущего проекта справки"
        Me.GridSPR_RUB.DataMember = ""
        Me.GridSPR_RUB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_RUB.ForeColor = System.Drawing.Color.Black
        Me.GridSPR_RUB.GridLineColor = System.Drawing.Color.Silver
        Me.GridSPR_RUB.HeaderBackColor = System.Drawing.Color.Silver
        Me.GridSPR_RUB.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_RUB.HeaderForeColor = System.Drawing.Color.Black
        Me.GridSPR_RUB.LinkColor = System.Drawing.Color.Maroon
        Me.GridSPR_RUB.Location = New System.Drawing.Point(0, 128)
        Me.GridSPR_RUB.Name = "GridSPR_RUB"
        Me.GridSPR_RUB.ParentRowsBackColor = System.Drawing.Color.Silver
        Me.GridSPR_RUB.ParentRowsForeColor = System.Drawing.Color.Black
        Me.GridSPR_RUB.ReadOnly = True
        Me.GridSPR_RUB.SelectionBackColor = System.Drawing.Color.Maroon
        Me.GridSPR_RUB.SelectionForeColor = System.Drawing.Color.White
        Me.GridSPR_RUB.Size = New System.Drawing.Size(524, 200)
        Me.GridSPR_RUB.TabIndex = 4
        Me.GridSPR_RUB.Tag = "Информация о проектах поступлении валюты РФ по текущей справке"
        '
        'CntMnuSPR_RUB
        '
        Me.CntMnuSPR_RUB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAdd, Me.MnuEdit, Me.MnuDel, Me.MenuItem1, Me.MnuToOPLATA})
        '
        'MnuAdd
        '
        Me.MnuAdd.Index = 0
        Me.MnuAdd.Text = "Добавить"
        '
        'MnuEdit
        '
        Me.MnuEdit.Index = 1
        Me.MnuEdit.Text = "Изменить"
        '
        'MnuDel
        '
        Me.MnuDel.Index = 2
        Me.MnuDel.Text = "Удалить"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'MnuToOPLATA
        '
        Me.MnuToOPLATA.Index = 4
        Me.MnuToOPLATA.Text = "Перенос информации в платеж"
        '
        'LblNOMER_SPR
        '
        Me.LblNOMER_SPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LblNOMER_SPR.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LblNOMER_SPR.Location = New System.Drawing.Point(200, 104)
        Me.LblNOMER_SPR.Name = "LblNOMER_SPR"
        Me.LblNOMER_SPR.Size = New System.Drawing.Size(312, 16)
        Me.LblNOMER_SPR.TabIndex = 14
        '
        'lblDATE_SIGN
        '
        Me.lblDATE_SIGN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDATE_SIGN.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDATE_SIGN.Location = New System.Drawing.Point(200, 80)
        Me.lblDATE_SIGN.Name = "lblDATE_SIGN"
        Me.lblDATE_SIGN.Size = New System.Drawing.Size(312, 16)
        Me.lblDATE_SIGN.TabIndex = 13
        '
        'lblSTATUS
        '
        Me.lblSTATUS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSTATUS.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblSTATUS.Location = New System.Drawing.Point(200, 56)
        Me.lblSTATUS.Name = "lblSTATUS"
        Me.lblSTATUS.Size = New System.Drawing.Size(312, 16)
        Me.lblSTATUS.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "По проекту создана справка :"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Дата принятия решения :"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Статус проекта справки :"
        '
        'FrmSPR_RUB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(523, 334)
        Me.Controls.Add(Me.LblNOMER_SPR)
        Me.Controls.Add(Me.lblDATE_SIGN)
        Me.Controls.Add(Me.lblSTATUS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GridSPR_RUB)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmSPR_RUB"
        Me.Tag = "FrmSPR_RUB"
        Me.Text = "Проекты справок о поступлении валюты РФ"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridSPR_RUB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
