Public Class SRF_H
        Inherits System.Web.UI.Page
        'REVIEW: Designer place holder for designer support - PLEASE DO NOT DELETE
        Private designerPlaceholderDeclaration As System.Object

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

#End Region

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Same no-cache headers as the main page, so the help text is not shown from cache
            ' after the session ends.
            Response.Expires = 0
            Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
            Response.AddHeader("pragma", "no-cache")
            Response.AddHeader("cache-control", "private")
            Response.CacheControl = "no-cache"
            If Session("NAMER") Is Nothing Then
                Response.Redirect("EndSession.aspx", True)
            End If

            ' Records the help page as the current page for this session.
            Session("ActPage") = "SRF_H.aspx"
        End Sub

End Class
