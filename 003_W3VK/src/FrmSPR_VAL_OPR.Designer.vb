Partial Public Class FrmSPR_VAL_OPR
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSPR_VAL_OPR As System.Windows.Forms.ComboBox
    Friend WithEvents GridSPR_VAL_OPR As System.Windows.Forms.DataGrid
    Friend WithEvents CntMnuSPR_VAL_OPR As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuToOPLATA As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSTATUS As System.Windows.Forms.Label
    Friend WithEvents lblDATE_SIGN As System.Windows.Forms.Label
    Friend WithEvents LblNOMER_SPR As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_VAL_OPR))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbSPR_VAL_OPR = New System.Windows.Forms.ComboBox
        Me.GridSPR_VAL_OPR = New System.Windows.Forms.DataGrid
        Me.CntMnuSPR_VAL_OPR = New System.Windows.Forms.ContextMenu
        Me.MnuAdd = New System.Windows.Forms.MenuItem
        Me.MnuEdit = New System.Windows.Forms.MenuItem
        Me.MnuDel = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuToOPLATA = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblSTATUS = New System.Windows.Forms.Label
        Me.lblDATE_SIGN = New System.Windows.Forms.Label
        Me.LblNOMER_SPR = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridSPR_VAL_OPR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbSPR_VAL_OPR)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(523, 48)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Список проектов справок о валютных операциях"
        '
        'cmbSPR_VAL_OPR
        '
        Me.cmbSPR_VAL_OPR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSPR_VAL_OPR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSPR_VAL_OPR.Location = New System.Drawing.Point(8, 16)
        Me.cmbSPR_VAL_OPR.Name = "cmbSPR_VAL_OPR"
        Me.cmbSPR_VAL_OPR.Size = New System.Drawing.Size(511, 21)
        Me.cmbSPR_VAL_OPR.TabIndex = 1
        '
        'GridSPR_VAL_OPR
        '
        Me.GridSPR_VAL_OPR.AlternatingBackColor = System.Drawing.Color.Silver
        Me.GridSPR_VAL_OPR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridSPR_VAL_OPR.BackColor = System.Drawing.Color.White
        Me.GridSPR_VAL_OPR.CaptionForeColor = System.Drawing.Color.White
        Me.GridSPR_VAL_OPR.CaptionText = "Информация из текущего проекта справки"
        Me.GridSPR_VAL_OPR.DataMember = ""
        Me.GridSPR_VAL_OPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_VAL_OPR.ForeColor = System.Drawing.Color.Black
        Me.GridSPR_VAL_OPR.GridLineColor = System.Drawing.Color.Silver
        Me.GridSPR_VAL_OPR.HeaderBackColor = System.Drawing.Color.Silver
        Me.GridSPR_VAL_OPR.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_VAL_OPR.HeaderForeColor = System.Drawing.Color.Black
        Me.GridSPR_VAL_OPR.LinkColor = System.Drawing.Color.Maroon
        Me.GridSPR_VAL_OPR.Location = New System.Drawing.Point(0, 128)
        Me.GridSPR_VAL_OPR.Name = "GridSPR_VAL_OPR"
        Me.GridSPR_VAL_OPR.ParentRowsBackColor = System.Drawing.Color.Silver
        Me.GridSPR_VAL_OPR.ParentRowsForeColor = System.Drawing.Color.Black
        Me.GridSPR_VAL_OPR.ReadOnly = True
        Me.GridSPR_VAL_OPR.SelectionBackColor = System.Drawing.Color.Maroon
        Me.GridSPR_VAL_OPR.SelectionForeColor = System.Drawing.Color.White
        Me.GridSPR_VAL_OPR.Size = New System.Drawing.Size(524, 216)
        Me.GridSPR_VAL_OPR.TabIndex = 2
        '
        'CntMnuSPR_VAL_OPR
        '
        Me.CntMnuSPR_VAL_OPR.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAdd, Me.MnuEdit, Me.MnuDel, Me.MenuItem1, Me.MnuToOPLATA})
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
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Статус проекта справки :"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Дата принятия решения :"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "По проекту создана справка :"
        '
        'lblSTATUS
        '
        Me.lblSTATUS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSTATUS.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblSTATUS.Location = New System.Drawing.Point(200, 56)
        Me.lblSTATUS.Name = "lblSTATUS"
        Me.lblSTATUS.Size = New System.Drawing.Size(312, 16)
        Me.lblSTATUS.TabIndex = 6
        '
        'lblDATE_SIGN
        '
        Me.lblDATE_SIGN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDATE_SIGN.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDATE_SIGN.Location = New System.Drawing.Point(200, 80)
        Me.lblDATE_SIGN.Name = "lblDATE_SIGN"
        Me.lblDATE_SIGN.Size = New System.Drawing.Size(312, 16)
        Me.lblDATE_SIGN.TabIndex = 7
        '
        'LblNOMER_SPR
        '
        Me.LblNOMER_SPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LblNOMER_SPR.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LblNOMER_SPR.Location = New System.Drawing.Point(200, 104)
        Me.LblNOMER_SPR.Name = "LblNOMER_SPR"
        Me.LblNOMER_SPR.Size = New System.Drawing.Size(312, 16)
        Me.LblNOMER_SPR.TabIndex = 8
        '
        'FrmSPR_VAL_OPR
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(523, 350)
        Me.Controls.Add(Me.LblNOMER_SPR)
        Me.Controls.Add(Me.lblDATE_SIGN)
        Me.Controls.Add(Me.lblSTATUS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GridSPR_VAL_OPR)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmSPR_VAL_OPR"
        Me.Tag = "FrmSPR_VAL_OPR"
        Me.Text = "Проекты справок о валютных операциях"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridSPR_VAL_OPR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
