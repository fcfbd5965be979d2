Public Class Welcome
    Inherits System.Web.UI.Page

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
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, System.DateTime.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        If Session("NAMER") Is Nothing Then
            ' Passing True ends the request before any session values below are read.
            Response.Redirect("EndSession.aspx", True)
        End If

        Session("ActPage") = "Welcome.aspx"

        '''''''''''''''''''''''''''' info of user '''''''''''''''''''''''''''''''

        Name_Org.Text = Session("NAMER").ToString

        OGRN_Ogr.Text = Session("rUser").item("OGRN").ToString

        INN_Ogr.Text = Session("rUser").item("INN").ToString

        ' D_LAST_LOGIN can be DBNull, and then the label keeps its markup default.
        If Not Session("rUser").item("D_LAST_LOGIN") Is DBNull.Value Then
            ' Going through ToString means the date is parsed back with the current culture.
            Dim DateVar As DateTime = Convert.ToDateTime(Session("rUser").item("D_LAST_LOGIN").ToString)
            ' H gives an unpadded 24-hour hour, so a time shows as 9:07:05 or 21:07:05.
            LastDate.Text = DateVar.ToString("dd.MM.yyyy H:mm:ss")
        End If

    End Sub


End Class
