Public Class SRFPro_H
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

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
        'Put user code to initialize the page here
        'Код для Защиты от кеширования (for Netscape)
        Response.Expires = 0
        ' Setting the absolute expiry to a day before now marks the response as already expired,
        ' so browsers fetch it again instead of showing a stored copy.
        Response.ExpiresAbsolute = DateAdd("d", -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        'Резерв Защита
        If Session("NAMER") Is Nothing Then
            ' Passing True ends the response here, so ActPage is never set when no user is logged
            ' in.
            Response.Redirect("EndSession.aspx", True)
        End If
        'End Защита
        Session("ActPage") = "SRFPro_H.aspx"
    End Sub


End Class
