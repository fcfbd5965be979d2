' Shows the detail of one project reference record for the signed-in user on page load. Page_Load
' turns off caching, sends users without a NAMER session value to EndSession.aspx, records this
' page in the session and then calls GetDetailSVO. GetDetailSVO runs a stored procedure with the
' bank and resident ids from the session's rUser row and the project id from the session, fills
' dt, and reports an empty result or an error through ErrTxt.
Imports System.Web.UI.Page
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class SVOProDetail
    Inherits System.Web.UI.Page
    Protected WithEvents cmd1 As SqlClient.SqlCommand
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Filled by GetDetailSVO on each load.
    ''' </summary>
    Protected WithEvents dt As DataTable = New DataTable
    Protected conn_str As String

#Region " Код, автоматически создаваемый конструктором форм Web "

    'Вызов конструктора форм Web.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'ПРИМЕЧАНИЕ. Следующий объявление является обязательным для конструктора форм Web.
    'Не изменяйте его с помощью редактора кода.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Для поддержки конструктора форм Web не следует изменять
        'содержимое данной функции редактором кода.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These headers, together with an expiry date set one day in the past, stop the browser
        ' and proxies from reusing a cached copy.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' Redirect with True ends the response, so nothing below runs for a session without NAMER.
        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If
        Session("ActPage") = "SVOProDetail.aspx"
        ' Cleared first because GetDetailSVO appends to this text with &=.
        ErrTxt.Text = ""
        GetDetailSVO()
    End Sub
    Private Sub GetDetailSVO()
        ' If there is no project id, the page shows a generic message and makes no database call.
        If Not Session("SprVOPro_ID") Is Nothing Then
            conn_str = ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlClient.SqlConnection(conn_str)
            cmd1 = New SqlClient.SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_SELECT"
            cmd1.Connection = con1
            ' The values are passed as strings and are converted to int when the command runs
            ' inside the Try.
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprVOPro_ID").ToString))
            ' Fill opens the closed connection itself and closes it again afterwards.
            Dim DA As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmd1)
            Try
                DA.Fill(dt)
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущему проекту справки данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                End If
            Catch ex As Exception
                ' Each error message is appended, followed by a line break.
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text &= ex.Message.ToString + "<BR>"
            Finally
                ' This cleanup runs whether Fill succeeds or fails.
                DA.Dispose()
                dt.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            ErrTxt.Text &= "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub
End Class
