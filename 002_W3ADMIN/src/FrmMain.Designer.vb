<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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

    Friend WithEvents GridUsers As System.Windows.Forms.DataGrid
    Friend WithEvents BtnINS As System.Windows.Forms.Button
    Friend WithEvents BtnEDIT As System.Windows.Forms.Button
    Friend WithEvents BtnDEL As System.Windows.Forms.Button
    Friend WithEvents BtnVIEW As System.Windows.Forms.Button
    Friend WithEvents BtnExit As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GridUsers = New System.Windows.Forms.DataGrid
        Me.BtnINS = New System.Windows.Forms.Button
        Me.BtnEDIT = New System.Windows.Forms.Button
        Me.BtnDEL = New System.Windows.Forms.Button
        Me.BtnVIEW = New System.Windows.Forms.Button
        Me.BtnExit = New System.Windows.Forms.Button
        CType(Me.GridUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridUsers
        '
        Me.GridUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridUsers.CaptionVisible = False
        Me.GridUsers.DataMember = ""
        Me.GridUsers.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.GridUsers.Location = New System.Drawing.Point(8, 8)
        Me.GridUsers.Name = "GridUsers"
        Me.GridUsers.ReadOnly = True
        Me.GridUsers.Size = New System.Drawing.Size(800, 360)
        Me.GridUsers.TabIndex = 5
        '
        'BtnINS
        '
        Me.BtnINS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnINS.Location = New System.Drawing.Point(8, 376)
        Me.BtnINS.Name = "BtnINS"
        Me.BtnINS.Size = New System.Drawing.Size(144, 24)
        Me.BtnINS.TabIndex = 0
        Me.BtnINS.Text = "Ввод"
        '
        'BtnEDIT
        '
        Me.BtnEDIT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEDIT.Location = New System.Drawing.Point(160, 376)
        Me.BtnEDIT.Name = "BtnEDIT"
        Me.BtnEDIT.Size = New System.Drawing.Size(144, 24)
        Me.BtnEDIT.TabIndex = 1
        Me.BtnEDIT.Text = "Коррекция"
        '
        'BtnDEL
        '
        Me.BtnDEL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDEL.Location = New System.Drawing.Point(312, 376)
        Me.BtnDEL.Name = "BtnDEL"
        Me.BtnDEL.Size = New System.Drawing.Size(144, 24)
        Me.BtnDEL.TabIndex = 2
        Me.BtnDEL.Text = "Удаление"
        '
        'BtnVIEW
        '
        Me.BtnVIEW.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnVIEW.Location = New System.Drawing.Point(464, 376)
        Me.BtnVIEW.Name = "BtnVIEW"
        Me.BtnVIEW.Size = New System.Drawing.Size(144, 24)
        Me.BtnVIEW.TabIndex = 3
        Me.BtnVIEW.Text = "Просмотр"
        '
        'BtnExit
        '
        Me.BtnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExit.Location = New System.Drawing.Point(664, 376)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(144, 24)
        Me.BtnExit.TabIndex = 4
        Me.BtnExit.Text = "Выход"
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(816, 408)
        Me.Controls.Add(Me.GridUsers)
        Me.Controls.Add(Me.BtnINS)
        Me.Controls.Add(Me.BtnEDIT)
        Me.Controls.Add(Me.BtnDEL)
        Me.Controls.Add(Me.BtnVIEW)
        Me.Controls.Add(Me.BtnExit)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Администратор пользователей Клиент-Банк"
        CType(Me.GridUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
