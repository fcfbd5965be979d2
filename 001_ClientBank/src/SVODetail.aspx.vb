''' <summary>
''' Shows the detail for one reference record to a logged-in user. On each load it blocks caching
''' and sends users with no NAMER session value to EndSession.aspx. It then runs the W3_SPR_VAL_OPR
''' stored procedure into a DataTable for the record whose ID is in SprVO_ID. The bank and resident
''' come from the rUser session object. Empty results and errors are reported only through the
''' ErrTxt label.
''' </summary>
Public Class SVODetail
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents dt As New DataTable
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    Protected conn_str As String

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
        ' A zero expiry, an absolute expiry a day in the past and the no-cache headers together
        ' stop browsers and proxies from reusing a stored copy.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        If Session.Item("NAMER") Is Nothing Then
            ' Passing True ends the response here, so nothing below runs for an expired session.
            Response.Redirect("EndSession.aspx", True)
        End If
        Session("ActPage") = "SVODetail.aspx"
        ' The label is cleared on every load because later steps append to it with &=.
        ErrTxt.Text = ""
        GetDetailSVO()
    End Sub
    Private Sub GetDetailSVO()
        ' Without SprVO_ID no query is made and only the not-found message is shown.
        If Not Session.Item("SprVO_ID") Is Nothing Then
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlClient.SqlConnection(conn_str)
            cmd1 = New SqlClient.SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_VAL_OPR"
            cmd1.Connection = con1
            ' Values are passed as text and converted to the Int type when the command executes.
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Proposed, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Proposed, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID", DataRowVersion.Proposed, Session("SprVO_ID").ToString))
            Dim ad As New SqlClient.SqlDataAdapter(cmd1)
            Try
                ' Fill opens the closed connection itself and closes it again when done.
                ad.Fill(dt)
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущей справке данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                End If
            Catch myerr As Exception
                ErrTxt.CssClass = "TextRed"
                ' Messages get a line break so several can stack in the label.
                ErrTxt.Text &= myerr.Message.ToString & "<BR>"
            Finally
                ad.Dispose()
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
