''' <summary>
''' A search dialog passes its text to W3_VK.REFRESH.FindInCol, with the down button sending True,
''' the up button False, and the ChkRegistr checkbox state as the third argument. Either button
''' first rejects text that is blank after trimming and returns focus to the text box. A message box
''' appears when FindInCol returns False.
''' </summary>
Public Class FrmFindInCol

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmFindInCol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnFindDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindDown.Click
        ' Trim makes whitespace-only input count as empty (three spaces give length 0), so
        ' FindInCol is not called with it.
        If Len(Trim(tbFindText.Text)) = 0 Then
            MsgBox("Контекст поиска не указан.", MsgBoxStyle.Information, Me.Text)
            tbFindText.Focus()
        Else
            ' The text is passed as typed, not the trimmed copy, so any leading or trailing spaces
            ' go to FindInCol unchanged.
            If Not W3_VK.REFRESH.FindInCol(tbFindText.Text, True, ChkRegistr.Checked) Then
                MsgBox("Информация не найдена." & Chr(13) & Chr(10) & "Проверьте контекст поиска.", MsgBoxStyle.Information, Me.Text)
            End If
        End If
    End Sub

    Private Sub btnFindUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindUp.Click
        If Len(Trim(tbFindText.Text)) = 0 Then
            MsgBox("Контекст поиска не указан.", MsgBoxStyle.Information, Me.Text)
            tbFindText.Focus()
        Else
            ' This is the same check and call as the down button, differing only in the False
            ' direction argument.
            If Not W3_VK.REFRESH.FindInCol(tbFindText.Text, False, ChkRegistr.Checked) Then
                MsgBox("Информация не найдена." & Chr(13) & Chr(10) & "Проверьте контекст поиска.", MsgBoxStyle.Information, Me.Text)
            End If
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
