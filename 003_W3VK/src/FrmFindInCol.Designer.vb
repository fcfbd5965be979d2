Partial Class FrmFindInCol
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbFindText As System.Windows.Forms.TextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents ChkRegistr As System.Windows.Forms.CheckBox
    Friend WithEvents btnFindDown As System.Windows.Forms.Button
    Friend WithEvents btnFindUp As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmFindInCol))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbFindText = New System.Windows.Forms.TextBox
        Me.btnFindDown = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnFindUp = New System.Windows.Forms.Button
        Me.ChkRegistr = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbFindText)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Контекст для поиска"
        '
        'tbFindText
        '
        Me.tbFindText.Location = New System.Drawing.Point(8, 16)
        Me.tbFindText.Name = "tbFindText"
        Me.tbFindText.Size = New System.Drawing.Size(240, 20)
        Me.tbFindText.TabIndex = 0
        Me.tbFindText.Text = ""
        '
        'btnFindDown
        '
        Me.btnFindDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnFindDown.Image = CType(resources.GetObject("btnFindDown.Image"), System.Drawing.Image)
        Me.btnFindDown.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFindDown.Location = New System.Drawing.Point(272, 8)
        Me.btnFindDown.Name = "btnFindDown"
        Me.btnFindDown.Size = New System.Drawing.Size(120, 24)
        Me.btnFindDown.TabIndex = 2
        Me.btnFindDown.Text = "Найти ниже"
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnExit.Location = New System.Drawing.Point(272, 72)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(120, 24)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Закрыть"
        '
        'btnFindUp
        '
        Me.btnFindUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnFindUp.Image = CType(resources.GetObject("btnFindUp.Image"), System.Drawing.Image)
        Me.btnFindUp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnFindUp.Location = New System.Drawing.Point(272, 40)
        Me.btnFindUp.Name = "btnFindUp"
        Me.btnFindUp.Size = New System.Drawing.Size(120, 24)
        Me.btnFindUp.TabIndex = 4
        Me.btnFindUp.Text = "Найти выше"
        '
        'ChkRegistr
        '
        Me.ChkRegistr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ChkRegistr.Location = New System.Drawing.Point(8, 56)
        Me.ChkRegistr.Name = "ChkRegistr"
        Me.ChkRegistr.Size = New System.Drawing.Size(256, 24)
        Me.ChkRegistr.TabIndex = 9
        Me.ChkRegistr.TabStop = False
        Me.ChkRegistr.Text = "Учитывать регистр"
        '
        'FrmFindInCol
        '
        Me.AcceptButton = Me.btnFindDown
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(400, 101)
        Me.Controls.Add(Me.ChkRegistr)
        Me.Controls.Add(Me.btnFindUp)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnFindDown)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFindInCol"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Поиск по контексту в текущей колонке"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
