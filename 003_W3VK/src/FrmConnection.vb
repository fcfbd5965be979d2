' Lets the user edit the SQL Server connection settings and write them to the INI file named by
' gBCCASINIFileName. Pressing Enter in a text box moves focus through server, database, user and
' password, then back to the server, and the Save button writes all four values in one pass.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Public Class FrmConnection

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' Disposing closes the form without saving, so any edits not yet saved are lost.
	''' </summary>
	Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
		Me.Dispose()
	End Sub
	
	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
		SaveConnectionParms()
	End Sub
	
	''' <summary>
	''' Each value is trimmed and written under the CONNECTION section, one key at a time and in
	''' order. If one write fails, control jumps to ErrHand, so the keys written before it stay
	''' changed and the later ones are not written. An empty box is written as an empty string.
	''' </summary>
	Private Sub SaveConnectionParms()
		On Error GoTo ErrHand
		Call INIFILES.SetPrivateIni("CONNECTION", "SQLServerName", Trim(tbSQLServerName.Text), gBCCASINIFileName)
		Call INIFILES.SetPrivateIni("CONNECTION", "DataBaseName", Trim(tbDataBaseName.Text), gBCCASINIFileName)
		Call INIFILES.SetPrivateIni("CONNECTION", "UserTmp_ID", Trim(tbUserTmp_ID.Text), gBCCASINIFileName)
		Call INIFILES.SetPrivateIni("CONNECTION", "UserTmp_PW", Trim(tbUserTmp_PW.Text), gBCCASINIFileName)
		
		' The error handler is turned off before the success message so that any later error is
		' not reported as a file write failure.
		On Error GoTo 0
		MsgBox("Информация сохранена.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Cообщение")
		Exit Sub
' After a beep, the message shows the INI path and Err.Description, and no values are written
' again.
ErrHand: 
		Beep()
        MsgBox("Ошибка записи информации в файл " & vbCrLf & gBCCASINIFileName & vbCrLf & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
	End Sub
	
	Private Sub tbSQLServerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSQLServerName.TextChanged
		
	End Sub
	
	Private Sub tbSQLServerName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSQLServerName.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Enter Then
			tbDataBaseName.Focus()
		End If
	End Sub
	
	Private Sub tbDataBaseName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDataBaseName.TextChanged
		
	End Sub
	
	Private Sub tbDataBaseName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDataBaseName.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Enter Then
			tbUserTmp_ID.Focus()
		End If
	End Sub
	
	Private Sub tbUserTmp_ID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserTmp_ID.TextChanged
		
	End Sub
	
	Private Sub tbUserTmp_ID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbUserTmp_ID.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Enter Then
			tbUserTmp_PW.Focus()
		End If
	End Sub
	
	Private Sub tbUserTmp_PW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserTmp_PW.TextChanged
		
	End Sub
	
	''' <summary>
	''' Enter in the last field wraps focus back to the first field, closing the cycle.
	''' </summary>
	Private Sub tbUserTmp_PW_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbUserTmp_PW.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Enter Then
			tbSQLServerName.Focus()
		End If
	End Sub
	
	''' <summary>
	''' The KeyDown handlers have already moved focus by this point, and marking the carriage return
	''' as handled stops it from being processed further.
	''' </summary>
	Private Sub FrmConnection_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
		If e.KeyChar = vbCr Then
			e.Handled = True 'блокируем нажатие ENTER
		End If
	End Sub
End Class
