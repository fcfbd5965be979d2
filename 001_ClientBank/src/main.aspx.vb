' Implements the login page. On a first load it returns the browser to the last page recorded in
' ActPage, if that page is not this one. It shows a session-ended notice for Aph=1 and disables
' login when the user agent lacks "MSIE" or the DBconn connection string has blank fields.
' BtLogin_Click checks that both boxes are filled, then CheckExistUser runs the W3_LOGIN stored
' procedure. On success the first returned row is stored in the session as rUser, NAMER is copied
' from it, and the user is sent to Welcome.aspx.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.HttpResponse
Imports System.Data.SqlClient
Imports System.Configuration

Public Class main
    Inherits System.Web.UI.Page
    Protected WithEvents FormMain As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents BtLogin As System.Web.UI.WebControls.Button
    Protected WithEvents TxLoginName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxLoginPsw As System.Web.UI.WebControls.TextBox
    Protected WithEvents ErrLogin As System.Web.UI.WebControls.Label
    Protected WithEvents hideFIO As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Created anew inside each CheckExistUser call and disposed in its Finally block, so no open
    ''' connection outlives one login attempt.
    ''' </summary>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Read from the DBconn entry in AppSettings, both in Page_Load for the blank-field check and
    ''' again in CheckExistUser.
    ''' </summary>
    Protected conn_str As String
    Protected WithEvents pShell As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tShell As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents TxtShell As System.Web.UI.WebControls.Label

#Region " Код, автоматически создаваемый конструктором Web Forms "

    'Данный вызов является обязательным для конструктора Web Form.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    'Примечание: данная процедура является обязательной для конструктора Web Form.
    'Ее можно изменять с помощью конструктора Web Form.  
    'Не изменяйте ее с помощью редактора исходного кода.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Этот вызов процедуры является обязательным для конструктора Web Form
        'и должен оставаться неизменным.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, DateTime.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' Only plain GETs are redirected. A postback from the login button skips this block so
        ' BtLogin_Click can run. For example, ActPage "Welcome.aspx" redirects there, while
        ' "main.aspx" or Nothing stays on this page.
        If (Not (Page.IsPostBack)) Then

            If (Not (Session("ActPage")) Is Nothing) Then
                If (Session("ActPage").ToString() = "main.aspx") Then

                Else
                    Response.Redirect(Session("ActPage").ToString(), True)
                End If
            End If
        End If

        ' An absent Aph value compares as 0, so the message appears only for the Aph=1 that
        ' EndSession sends.
        If (Request("Aph") = 1) Then
            ErrLogin.Text = "Ваш сеанс завершён"
        End If
        BtLogin.Visible = True
        TxLoginName.Visible = True
        TxLoginPsw.Visible = True
        TxtShell.Text = "Пожалуйста, введите Ваше имя и пароль"
        ' Any user agent without the substring "MSIE" gets the warning and a disabled login
        ' button. This overrides the prompt text set just above.
        If (InStr(Request.UserAgent.ToString, "MSIE") > 0) Then

        Else
            ErrLogin.Text = "Внимание! Для корректной работы данного web-приложения используйте MS Internet Explorer <br> версии 4.0 и выше"
            TxtShell.Text = ""
            BtLogin.Enabled = False
        End If
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")

        ' Matches only lower-case keys written exactly as "key=" followed by one to three spaces
        ' and a semicolon. An empty value, or four or more spaces, is not matched, and InStr
        ' compares case-sensitively here.
        If InStr(conn_str, "data source= ;") > 0 Or InStr(conn_str, "data source=  ;") > 0 Or InStr(conn_str, "data source=   ;") > 0 Or InStr(conn_str, "initial catalog= ;") > 0 Or InStr(conn_str, "initial catalog=  ;") > 0 Or InStr(conn_str, "initial catalog=   ;") > 0 Or InStr(conn_str, "user id= ;") > 0 Or InStr(conn_str, "user id=  ;") > 0 Or InStr(conn_str, "user id=   ;") > 0 Or InStr(conn_str, "password= ;") > 0 Or InStr(conn_str, "password=  ;") > 0 Or InStr(conn_str, "password=   ;") > 0 Then
            ErrLogin.Text = "Внимание! Неправильно настроен файл Web.Config! Обратитесь к администратору"
            TxtShell.Text = ""
            BtLogin.Enabled = False
        End If
        ' Recorded after the checks, so the next first-load visit of this page stays here instead
        ' of redirecting.
        Session("ActPage") = "main.aspx"
    End Sub

    Private Sub BtLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtLogin.Click
        ErrLogin.Text = ""
        ' Both fields are tested after trimming, and the user name is checked first.
        ' CheckExistUser still receives the untrimmed text.
        If (TxLoginName.Text.Trim().Length = 0) Then
            ErrLogin.Text = ("Ошибка! Необходимо заполнить имя пользователя !")
        ElseIf (TxLoginPsw.Text.Trim().Length = 0) Then
            ErrLogin.Text = ("Ошибка! Необходимо заполнить пароль !")
        Else
            If CheckExistUser() Then
                Response.Redirect("Welcome.aspx", True)
            Else
                ' Appended with +=, so it follows any database error text that CheckExistUser
                ' already wrote into ErrLogin, separated by vbCr.
                ErrLogin.Text += (vbCr & "Ошибка! Неверное имя пользователя или пароль!")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when W3_LOGIN returns at least one row. If an exception is thrown, its
    ''' message is appended to ErrLogin and the function falls through to its default return value
    ''' of False.
    ''' </summary>
    Private Function CheckExistUser() As Boolean
        Dim sUserID As String = TxLoginName.Text.ToString
        Dim sUserPW As String = TxLoginPsw.Text.ToString
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")

        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()

        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LOGIN"
        cmd1.Connection = con1
        ' Both parameters are VarChar of size 20, so input longer than 20 characters is cut to 20
        ' when sent to the server.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@USER_ID", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "USER_ID", DataRowVersion.Current, sUserID))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@USER_PW", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "USER_PW", DataRowVersion.Current, sUserPW))

        Dim da As New SqlDataAdapter(cmd1)
        Dim dt As New DataTable

        Try
            ' Fill opens the closed connection itself and closes it again when it finishes.
            da.Fill(dt)
            Dim lCount As Int32 = dt.Rows.Count
            If lCount = 0 Then
                Return False
            End If
            ' Only the first row is used, even when the procedure returns several.
            Dim drv As DataRowView = dt.DefaultView(0)
            Session("rUser") = drv
            ' Late-bound lookup of the NAMER column. If the column is missing, the exception is
            ' caught and the function returns False, even though rUser has already been stored.
            Session("NAMER") = Session("rUser").Item("NAMER").ToString()
            Return True
        Catch excData As Exception
            ErrLogin.Text += excData.Message.ToString + "<BR>"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Function

End Class
