Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Грид пользователей: W3_ADMIN и FrmUserD читают его через имя формы (FrmMain.FGRID)
    Public Shared FGRID As DataGrid

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FGRID = GridUsers
        Me.Text = "Администратор пользователей Клиент-Банк - " & gBankName
        FillUsersKlientBank()
    End Sub

    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        End
    End Sub

    ' Mono's DataGrid fails when an empty read-only grid gets the focus: an empty list takes no clicks
    Private Sub GridUsers_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridUsers.DataSourceChanged
        GridUsers.Enabled = TypeOf GridUsers.DataSource Is DataSet AndAlso DirectCast(GridUsers.DataSource, DataSet).Tables(0).Rows.Count > 0
    End Sub

    ' открыть карточку пользователя в режиме Mode; кроме ввода нужна текущая строка грида
    Private Sub OpenUser(ByVal Mode As String)
        If Mode <> "INS" And (FGRID.DataSource Is Nothing OrElse FGRID.BindingContext(FGRID.DataSource, FGRID.DataMember).Count = 0) Then Exit Sub
        StateWork = Mode
        Dim frm As New FrmUserD
        frm.ShowDialog()
    End Sub

    Private Sub BtnINS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnINS.Click
        OpenUser("INS")
    End Sub

    Private Sub BtnEDIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEDIT.Click
        OpenUser("EDIT")
    End Sub

    Private Sub BtnDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDEL.Click
        OpenUser("DEL")
    End Sub

    Private Sub BtnVIEW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVIEW.Click
        OpenUser("VIEW")
    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub
End Class
