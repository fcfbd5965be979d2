Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.Common

Public Class VBK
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Expiry in the past plus no-cache headers keep the browser from reusing this page.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, System.DateTime.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)

        End If


        ' If either session value is missing, the page shows a link back to PS.aspx instead of
        ' redirecting.
        If Session("PS_ID") Is Nothing Or Session("N_PS") Is Nothing Then
            ErrTxt.Text = "Необходимо выбрать Паспорт сделки! &nbsp;&nbsp;&nbsp;<i><a href='PS.aspx'><u>Перейти к списку ПС</u></a></i>"
            ErrTxt.CssClass = "TextRedN"
        Else
            ' Mid is 1-based, so this tests the 20th character of the passport number. Types 5 and
            ' 6 only get a message; a shorter number yields an empty string and falls through to
            ' the redirect.
            If Mid(Session("N_PS").ToString, 20, 1) = "5" Or Mid(Session("N_PS").ToString, 20, 1) = "6" Then
                ErrTxt.Text = "Для данного типа Паспорта сделки <br>''Ведомость банковского контроля'' в процессе разработки. &nbsp;&nbsp;&nbsp;<i><a href='PS.aspx'><u>Перейти к списку ПС</u></a></i>"
                ErrTxt.CssClass = "TextN"
            Else
                ' Passing True ends the response here, so ActPage below is set only when an error
                ' message is shown.
                Response.Redirect("VBKDetail.aspx", True)
            End If

        End If


        Session("ActPage") = "VBK.aspx"

    End Sub

End Class
