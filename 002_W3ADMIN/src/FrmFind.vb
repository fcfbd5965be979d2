Public Class FrmFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Поиск Клиента Банка по части наименования в списке формы FrmUserD (FrmUserD.FBOX)
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        FindNext(0)
    End Sub

    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        FindNext(NextIndex + 1)
    End Sub

    Private Sub FindNext(ByVal StartPos As Integer)
        If Len(Trim(tbFindText.Text)) = 0 Then
            MsgBox("Контекст поиска не указан.", MsgBoxStyle.Information, Me.Text)
            tbFindText.Focus()
        Else
            NextIndex = FindSubStrInCMB(FrmUserD.FBOX, Trim(tbFindText.Text), StartPos)
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
