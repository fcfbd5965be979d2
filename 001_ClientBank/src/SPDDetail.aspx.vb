' Each load of this page sets no-cache headers and sends visitors without a NAMER session value to
' EndSession.aspx. It then runs the W3_SPR_CONFIRM_SELECT stored procedure into a DataTable,
' filtered by bank and resident IDs from the session user row and by the PS_ID and SprPD_ID
' session values. Outcomes are reported only through the ErrTxt label.
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class SPDDetail
    Inherits System.Web.UI.Page
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents dt As New DataTable
    Protected WithEvents ErrTxt As Label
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
        '-- создаем заголовок страниц
        Response.Expires = 0
        ' The expiry is set one day in the past so browsers treat the response as already stale
        ' and fetch it again.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        '-- если не задана переменная сессии
        If Not Session("NAMER") Is Nothing Then
            ' продолжаем
        Else
            ' Passing True ends the response here, so the rest of Page_Load runs only when NAMER
            ' is set.
            Response.Redirect("EndSession.aspx", True)
        End If
        Session("ActPage") = "SPDDetail.aspx"
        ' Labels keep their text in view state across postbacks, so clearing it here stops an
        ' earlier message from lingering.
        ErrTxt.Text = ""
        Call GetDetailSPD()

    End Sub

    Private Sub GetDetailSPD()
        ' With no selected SprPD_ID, no query runs and only a generic not-found message is shown.
        If Not Session("SprPD_ID") Is Nothing Then
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_CONFIRM_SELECT"
            cmd1.Connection = con1
            ' These parameters are built before the Try, so a missing rUser, PS_ID or SprPD_ID
            ' session value throws here instead of reaching the handler that writes ErrTxt.
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID", DataRowVersion.Current, Session("SprPD_ID").ToString))

            Dim da As SqlDataAdapter
            ' Fill opens the closed connection itself and closes it again when finished.
            da = New SqlDataAdapter(cmd1)
            Try
                '-- заполняем таблицу dt выбранными записями
                da.Fill(dt)
                '-- Если в таблице dt нет записей
                If dt.Rows.Count <= 0 Then
                    ' An empty result gets the TextRedN style, while exceptions get TextRed.
                    ErrTxt.Text = "По текущей справке данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                End If
            Catch ex As Exception
                ErrTxt.CssClass = "TextRed"
                ' The raw exception text is shown to the user, followed by an HTML line break.
                ErrTxt.Text = ex.Message.ToString & "<BR>"
            Finally
                '-- закрываем соединение
                da.Dispose()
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

End Class
