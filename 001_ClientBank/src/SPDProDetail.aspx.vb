Imports System.Data.SqlClient

''' <summary>
''' Shows the rows returned by stored procedure W3_SPR_CONFIRM_PROJECT_SELECT for the project ID
''' held in session, and reports an empty result or a database error through ErrTxt.
''' </summary>
Public Class SPDProDetail
    Inherits System.Web.UI.Page
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Created when the page object is built, so each request starts with an empty table that
    ''' GetDetailSPD fills.
    ''' </summary>
    Protected WithEvents dt As System.Data.DataTable = New DataTable
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label

    Protected conn_str As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Expires 0 plus an absolute expiry one day in the past make the browser treat the
        ' response as already stale, so back and forward navigation fetches it again.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        If Session("NAMER") Is Nothing Then
            ' Passing True ends the response here, so nothing below runs when the session has no
            ' NAMER entry.
            Response.Redirect("EndSession.aspx", True)
        End If
        Session.Item("ActPage") = "SPDProDetail.aspx"
        ' Cleared first so any message shown comes only from this request.
        ErrTxt.Text = ""
        GetDetailSPD()

    End Sub

#Region " Получить данные по проекту справки "

    ''' <summary>
    ''' Needs session entries rUser (with BANK_ID and RESIDENT_ID items), PS_ID and SprPDPro_ID;
    ''' without SprPDPro_ID it shows a generic not-found message and makes no query.
    ''' </summary>
    Private Sub GetDetailSPD()
        If Not Session("SprPDPro_ID") Is Nothing Then
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_SELECT"
            cmd1.Connection = con1
            ' The value is passed as a string and converted to Int when the command runs; the
            ' source column and row version arguments matter only to adapter updates.
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString))

            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session.Item("SprPDPro_ID").ToString))

            Dim adapter As New SqlDataAdapter(cmd1)
            Try
                ' Fill opens the closed connection itself and closes it again afterwards.
                adapter.Fill(dt)
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущему проекту справки данных не найдено!"
                    ' TextRedN marks an empty result, while TextRed below marks a thrown
                    ' exception.
                    ErrTxt.CssClass = "TextRedN"
                End If

            Catch ex As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = ex.Message.ToString & "<BR>"
            Finally
                adapter.Dispose()
                dt.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            ErrTxt.Text = "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub

#End Region

End Class
