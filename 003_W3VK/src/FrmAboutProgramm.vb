Option Strict Off
Option Explicit On

''' <summary>
''' About box (Справка → О программе): the program's name; OK closes it.
''' </summary>
Public Class FrmAboutProgramm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.LblName = New System.Windows.Forms.Label
        Me.BtnOK = New System.Windows.Forms.Button
        Me.LblName.Location = New System.Drawing.Point(8, 8)
        Me.LblName.Size = New System.Drawing.Size(280, 48)
        Me.LblName.Text = "Операционист Клиент-Банк"
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Location = New System.Drawing.Point(108, 64)
        Me.BtnOK.Text = "OK"
        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnOK
        Me.ClientSize = New System.Drawing.Size(296, 96)
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.BtnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "О программе"
    End Sub
End Class
