' Shows the detail data for one selection on each page load. Page_Load first stops browsers and
' proxies from caching the page and sends users without a "NAMER" session value to
' EndSession.aspx. It then calls GetDetailSRF, which runs the W3_SPR_RUB stored procedure into the
' shared dt table and reports any outcome through the ErrTxt label.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.DBNull
Imports System.Web.UI.WebControls


Public Class SRFDetail
		Inherits System.Web.UI.Page


#Region " Код, создаваемый конструктором Web Form "

	'Вызов конструктора Web Form.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
   Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
   Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand

   ''' <summary>
   ''' GetDetailSRF fills this table and counts its rows to decide whether anything was found.
   ''' </summary>
   Protected WithEvents dt As New DataTable
   Protected WithEvents ErrTxt As Label

   Protected conn_str As String

   Private designerPlaceholderDeclaration As System.Object

   Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
           'CODEGEN: Конструктор Web Form требует данного вызова метода.
           InitializeComponent()
       End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
           ' An expiry of zero plus an absolute expiry one day in the past makes the response
           ' count as already stale.
           Response.Expires = 0
           Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
           Response.AddHeader("pragma", "no-cache")
           Response.AddHeader("cache-control", "private")
           Response.CacheControl = "no-cache"
           ' Passing True to Redirect ends the response, so GetDetailSRF never runs for a user
           ' without a session.
           If Session("NAMER") Is Nothing Then
               Response.Redirect("EndSession.aspx", True)
           End If
           Session("ActPage") = "SRFDetail.aspx"
           ' Cleared on every load so that only this request's messages are shown.
           ErrTxt.Text = ""
           GetDetailSRF()
       End Sub

       Private Sub GetDetailSRF()
           If Not Session("SprRF_ID") Is Nothing Then
               conn_str = ConfigurationSettings.AppSettings("DBconn")
               con1 = New SqlClient.SqlConnection(conn_str)
               cmd1 = New SqlCommand
               cmd1.CommandType = CommandType.StoredProcedure
               cmd1.CommandText = "W3_SPR_RUB"
               cmd1.Connection = con1
               ' The bank and resident IDs are read as text from the session's "rUser" row and
               ' sent as Int parameters.
               cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Default, Session("rUser").item("BANK_ID").ToString))
               cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Default, Session("rUser").item("RESIDENT_ID").ToString))
               cmd1.Parameters.Add(New SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID", DataRowVersion.Default, Session("SprRF_ID").ToString))
               ' Fill opens the closed connection itself and closes it again afterwards.
               Dim da As New SqlDataAdapter(cmd1)
               Try
                   da.Fill(dt)
                   ' An empty result shows a not-found message in style TextRedN, while an
                   ' exception shows its message in style TextRed.
                   If dt.Rows.Count <= 0 Then
                       ErrTxt.Text = "По текущей справке данных не найдено!"
                       ErrTxt.CssClass = "TextRedN"
                   End If
               Catch ex As Exception
                   ErrTxt.CssClass = "TextRed"
                   ErrTxt.Text = ex.Message.ToString & "<BR>"
               Finally
                   da.Dispose()
                   dt.Dispose()
                   con1.Close()
                   cmd1.Dispose()
                   con1.Dispose()
               End Try
           Else
               ' Without a selected ID in the session, no query runs.
               ErrTxt.Text = "Данных не найдено!"
               ErrTxt.CssClass = "TextRedN"
           End If
       End Sub

   End Class
