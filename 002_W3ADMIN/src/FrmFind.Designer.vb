<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFind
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

    Friend WithEvents tbFindText As System.Windows.Forms.TextBox
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnFindNext As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tbFindText = New System.Windows.Forms.TextBox
        Me.btnFind = New System.Windows.Forms.Button
        Me.btnFindNext = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tbFindText
        '
        Me.tbFindText.Location = New System.Drawing.Point(8, 16)
        Me.tbFindText.Name = "tbFindText"
        Me.tbFindText.Size = New System.Drawing.Size(256, 20)
        Me.tbFindText.TabIndex = 0
        Me.tbFindText.Text = ""
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(272, 8)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(120, 24)
        Me.btnFind.TabIndex = 1
        Me.btnFind.Text = "Найти"
        '
        'btnFindNext
        '
        Me.btnFindNext.Location = New System.Drawing.Point(272, 40)
        Me.btnFindNext.Name = "btnFindNext"
        Me.btnFindNext.Size = New System.Drawing.Size(120, 24)
        Me.btnFindNext.TabIndex = 2
        Me.btnFindNext.Text = "Найти далее"
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(272, 72)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(120, 24)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Закрыть"
        '
        'FrmFind
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(400, 101)
        Me.Controls.Add(Me.tbFindText)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.btnFindNext)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Поиск по наименованию Клиента Банка"
        Me.ResumeLayout(False)

    End Sub

End Class
