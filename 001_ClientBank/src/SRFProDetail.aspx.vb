Imports System.Data.SqlClient

Public Class SRFProDetail
    Inherits System.Web.UI.Page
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
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents dt As New DataTable
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        'Код для Защиты от кеширования (for Netscape)
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd("d", -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        If Session("NAMER") Is Nothing Then
            ' The redirect ends the response, so the query below runs only when a user is logged
            ' in.
            Response.Redirect("EndSession.aspx", True)
        End If
        'End Защита
        Session("ActPage") = "SRFProDetail.aspx"
        ' Cleared on every load so that only messages from this request are shown.
        ErrTxt.Text = ""

        GetDetailSRF()
    End Sub

    Private Sub GetDetailSRF()
        Dim da As SqlDataAdapter

        ' With no project chosen, the message is shown and the database is not queried.
        If (Session("SprRFPro_ID") Is Nothing) Then
            ErrTxt.Text = "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
            Exit Sub
        End If

        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_SELECT"
        cmd1.Connection = con1

        ' The values are passed as strings and converted to Int when the command runs, so a
        ' non-numeric value fails inside Fill and is reported by the Catch block.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))

        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprRFPro_ID").ToString))

        da = New SqlDataAdapter(cmd1)
        Try

            ' Fill opens the closed connection itself and closes it again afterwards.
            da.Fill(dt)
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "По текущему проекту справки данных не найдено!"
                ErrTxt.CssClass = "TextRedN"
            End If
        Catch exc As Exception
            ' Failures show the exception text with the TextRed class, unlike the TextRedN class
            ' used for the no-data messages.
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = exc.Message.ToString & "<BR>"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
End Class
