' Shows two values held in globals in a pair of text boxes when the form loads. Save copies
' non-blank entries back into those globals and writes them to BCCAS.INI under the gAppName
' section using SetPrivateIni.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class FrmUpolnomb
    Inherits System.Windows.Forms.Form

    Private Sub TbUpolnombFIO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbUpolnombFIO.TextChanged

    End Sub
    Private Sub FrmUpolnomb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TbUpolnombFIO.Text = ""
        TbUpolnombDOL.Text = ""
        ' A global that is empty or only whitespace leaves its box empty; otherwise the untrimmed
        ' value is shown.
        If Len(VB.Trim(gUPOLNOMB_FIO)) = 0 Then
            TbUpolnombFIO.Text = ""
        Else
            TbUpolnombFIO.Text = gUPOLNOMB_FIO
        End If

        If Len(VB.Trim(gUPOLNOMB_DOL)) = 0 Then
            TbUpolnombDOL.Text = ""
        Else
            TbUpolnombDOL.Text = gUPOLNOMB_DOL
        End If

    End Sub
   Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click

        ' Keeps at most 78 characters of the Windows directory, so "C:\WINDOWS" gives
        ' "C:\WINDOWS\BCCAS.INI".
        gBCCASINIFileName = VB.Left(INIFILES.WindowsDirectory, 78) & "\BCCAS.INI"

        ' Nothing is saved unless both boxes hold non-blank text.
        If (Len(Trim(TbUpolnombFIO.Text)) <> 0) And (Len(Trim(TbUpolnombDOL.Text)) <> 0) Then
            If Len(VB.Trim(TbUpolnombFIO.Text)) = 0 Then
                MsgBox("Введите информацию об Уполномоченном лице Банка", MsgBoxStyle.Information, Me.Text)
                TbUpolnombFIO.Focus()
            Else
                ' The global is updated before the write, so it keeps the new text even if writing
                ' the file fails.
                gUPOLNOMB_FIO = TbUpolnombFIO.Text
                ' A failed write jumps to ErrorHandler, and the second key is then not written.
                On Error GoTo ErrorHandler
                SetPrivateIni(gAppName, "UPOLNOMB_FIO", gUPOLNOMB_FIO, gBCCASINIFileName)
                On Error GoTo 0
            End If

            If Len(VB.Trim(TbUpolnombDOL.Text)) = 0 Then
                MsgBox("Введите информацию об Уполномоченном лице Банка", MsgBoxStyle.Information, Me.Text)
                TbUpolnombDOL.Focus()
            Else
                gUPOLNOMB_DOL = TbUpolnombDOL.Text
                On Error GoTo ErrorHandler
                SetPrivateIni(gAppName, "UPOLNOMB_DOL", gUPOLNOMB_DOL, gBCCASINIFileName)
                On Error GoTo 0
            End If

            MsgBox("Информацию об Уполномоченном лице Банка сохранена", MsgBoxStyle.Information, Me.Text)
            TbUpolnombFIO.Focus()

        Else
            MsgBox("Введите информацию об Уполномоченном лице Банка", MsgBoxStyle.Information, Me.Text)
        End If

        ' Stops the normal path from running into the error handler.
        Exit Sub

' Reports the file path and the error text; nothing is retried.
ErrorHandler: 
        Beep()
        MsgBox("Ошибка записи информации в файл" & vbCrLf & gBCCASINIFileName & vbCrLf & Err.Description, MsgBoxStyle.Critical, "Сообщение об ошибке")

    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

End Class
