<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSPR_CONFIRM
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSPR_CONFIRM As System.Windows.Forms.ComboBox
    Friend WithEvents GridSPR_CONFIRM As System.Windows.Forms.DataGrid
    Friend WithEvents LblNOMER_SPR As System.Windows.Forms.Label
    Friend WithEvents lblDATE_SIGN As System.Windows.Forms.Label
    Friend WithEvents lblSTATUS As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSPR_CONFIRM))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbSPR_CONFIRM = New System.Windows.Forms.ComboBox
        Me.GridSPR_CONFIRM = New System.Windows.Forms.DataGrid
        Me.LblNOMER_SPR = New System.Windows.Forms.Label
        Me.lblDATE_SIGN = New System.Windows.Forms.Label
        Me.lblSTATUS = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridSPR_CONFIRM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbSPR_CONFIRM)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(523, 48)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Список проектов справок о подтверждающих документах"
        '
        'cmbSPR_CONFIRM
        '
        Me.cmbSPR_CONFIRM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSPR_CONFIRM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSPR_CONFIRM.Location = New System.Drawing.Point(8, 16)
        Me.cmbSPR_CONFIRM.Name = "cmbSPR_CONFIRM"
        Me.cmbSPR_CONFIRM.Size = New System.Drawing.Size(511, 21)
        Me.cmbSPR_CONFIRM.TabIndex = 1
        '
        'GridSPR_CONFIRM
        '
        Me.GridSPR_CONFIRM.AlternatingBackColor = System.Drawing.Color.Silver
        Me.GridSPR_CONFIRM.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridSPR_CONFIRM.BackColor = System.Drawing.Color.White
        Me.GridSPR_CONFIRM.CaptionForeColor = System.Drawing.Color.White
        Me.GridSPR_CONFIRM.CaptionText = "Информация из текущего проекта справки"
        Me.GridSPR_CONFIRM.DataMember = ""
        Me.GridSPR_CONFIRM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_CONFIRM.ForeColor = System.Drawing.Color.Black
        Me.GridSPR_CONFIRM.GridLineColor = System.Drawing.Color.Silver
        Me.GridSPR_CONFIRM.HeaderBackColor = System.Drawing.Color.Silver
        Me.GridSPR_CONFIRM.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.GridSPR_CONFIRM.HeaderForeColor = System.Drawing.Color.Black
        Me.GridSPR_CONFIRM.LinkColor = System.Drawing.Color.Maroon
        Me.GridSPR_CONFIRM.Location = New System.Drawing.Point(0, 128)
        Me.GridSPR_CONFIRM.Name = "GridSPR_CONFIRM"
        Me.GridSPR_CONFIRM.ParentRowsBackColor = System.Drawing.Color.Silver
        Me.GridSPR_CONFIRM.ParentRowsForeColor = System.Drawing.Color.Black
        Me.GridSPR_CONFIRM.ReadOnly = True
        Me.GridSPR_CONFIRM.SelectionBackColor = System.Drawing.Color.Maroon
        Me.GridSPR_CONFIRM.SelectionForeColor = System.Drawing.Color.White
        Me.GridSPR_CONFIRM.Size = New System.Drawing.Size(524, 208)
        Me.GridSPR_CONFIRM.TabIndex = 3
        '
        'LblNOMER_SPR
        '
        Me.LblNOMER_SPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LblNOMER_SPR.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LblNOMER_SPR.Location = New System.Drawing.Point(201, 104)
        Me.LblNOMER_SPR.Name = "LblNOMER_SPR"
        Me.LblNOMER_SPR.Size = New System.Drawing.Size(312, 16)
        Me.LblNOMER_SPR.TabIndex = 14
        '
        'lblDATE_SIGN
        '
        Me.lblDATE_SIGN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDATE_SIGN.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDATE_SIGN.Location = New System.Drawing.Point(201, 80)
        Me.lblDATE_SIGN.Name = "lblDATE_SIGN"
        Me.lblDATE_SIGN.Size = New System.Drawing.Size(312, 16)
        Me.lblDATE_SIGN.TabIndex = 13
        '
        'lblSTATUS
        '
        Me.lblSTATUS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSTATUS.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblSTATUS.Location = New System.Drawing.Point(201, 56)
        Me.lblSTATUS.Name = "lblSTATUS"
        Me.lblSTATUS.Size = New System.Drawing.Size(312, 16)
        Me.lblSTATUS.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "По проекту создана справка :"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Дата принятия решения :"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Статус проекта справки :"
        '
        'FrmSPR_CONFIRM
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(523, 342)
        Me.Controls.Add(Me.LblNOMER_SPR)
        Me.Controls.Add(Me.lblDATE_SIGN)
        Me.Controls.Add(Me.lblSTATUS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GridSPR_CONFIRM)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmSPR_CONFIRM"
        Me.Tag = "FrmSPR_CONFIRM"
        Me.Text = "Проекты справок  о подтверждающих документах"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridSPR_CONFIRM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
