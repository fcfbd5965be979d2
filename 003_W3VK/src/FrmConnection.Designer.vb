Option Strict Off
Option Explicit On 

Partial Class FrmConnection
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbSQLServerName As System.Windows.Forms.TextBox
    Friend WithEvents tbDataBaseName As System.Windows.Forms.TextBox
    Friend WithEvents tbUserTmp_ID As System.Windows.Forms.TextBox
    Friend WithEvents tbUserTmp_PW As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmConnection))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbUserTmp_PW = New System.Windows.Forms.TextBox
        Me.tbUserTmp_ID = New System.Windows.Forms.TextBox
        Me.tbDataBaseName = New System.Windows.Forms.TextBox
        Me.tbSQLServerName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbUserTmp_PW)
        Me.GroupBox1.Controls.Add(Me.tbUserTmp_ID)
        Me.GroupBox1.Controls.Add(Me.tbDataBaseName)
        Me.GroupBox1.Controls.Add(Me.tbSQLServerName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 216)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Параметры для соединения с базой данных"
        '
        'tbUserTmp_PW
        '
        Me.tbUserTmp_PW.Location = New System.Drawing.Point(168, 152)
        Me.tbUserTmp_PW.Name = "tbUserTmp_PW"
        Me.tbUserTmp_PW.Size = New System.Drawing.Size(144, 20)
        Me.tbUserTmp_PW.TabIndex = 7
        Me.tbUserTmp_PW.Text = ""
        '
        'tbUserTmp_ID
        '
        Me.tbUserTmp_ID.Location = New System.Drawing.Point(168, 88)
        Me.tbUserTmp_ID.Name = "tbUserTmp_ID"
        Me.tbUserTmp_ID.Size = New System.Drawing.Size(144, 20)
        Me.tbUserTmp_ID.TabIndex = 6
        Me.tbUserTmp_ID.Text = ""
        '
        'tbDataBaseName
        '
        Me.tbDataBaseName.Location = New System.Drawing.Point(168, 56)
        Me.tbDataBaseName.Name = "tbDataBaseName"
        Me.tbDataBaseName.Size = New System.Drawing.Size(144, 20)
        Me.tbDataBaseName.TabIndex = 5
        Me.tbDataBaseName.Text = ""
        '
        'tbSQLServerName
        '
        Me.tbSQLServerName.Location = New System.Drawing.Point(168, 24)
        Me.tbSQLServerName.Name = "tbSQLServerName"
        Me.tbSQLServerName.Size = New System.Drawing.Size(144, 20)
        Me.tbSQLServerName.TabIndex = 4
        Me.tbSQLServerName.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Silver
        Me.Label4.Location = New System.Drawing.Point(16, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 40)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Password SQL Server для вызова хранимой процедуры LOGIN"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Silver
        Me.Label3.Location = New System.Drawing.Point(16, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 40)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Login SQL Server для вызова хранимой процедуры LOGIN"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Silver
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Имя базы данных"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Silver
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Имя SQL Server"
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnSave.Location = New System.Drawing.Point(8, 232)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(104, 24)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Сохранить"
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnExit.Location = New System.Drawing.Point(224, 232)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(104, 24)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Закрыть"
        '
        'FrmConnection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(334, 267)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConnection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Параметры для соединения с базой данных"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
