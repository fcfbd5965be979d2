' Handles the end of a session without abandoning it. On each load it marks the response as not
' cacheable, clears the signed-in user and the selected-record IDs, and resets every list filter
' and sort key to the same defaults that Session_Start in Global sets. It then clears ActPage and
' redirects to main.aspx with Aph=1, where the login page shows a "session ended" message. PrintPS
' is left as it is.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.HttpResponse
Public Class EndSession
    Inherits System.Web.UI.Page

#Region " Код, автоматически создаваемый конструктором Web Forms "

    'Данный вызов является обязательным для конструктора Web Form.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    'Примечание: данная процедура является обязательной для конструктора Web Form.
    'Ее можно изменять с помощью конструктора Web Form.  
    'Не изменяйте ее с помощью редактора исходного кода.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Этот вызов процедуры является обязательным для конструктора Web Form
        'и должен оставаться неизменным.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs once per request. There is no postback branch, so every hit on this page logs the user
    ''' out and leaves the page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets expiry to zero, then to an absolute time one day in the past, plus no-cache
        ' headers. This stops the browser from serving a cached copy of a signed-in page after
        ' logout.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, DateTime.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' rUser holds the DataRowView stored by CheckExistUser in main, and NAMER is copied from
        ' it. Setting them to Nothing is what signs the user out, while the session object itself
        ' stays alive.
        Session("rUser") = Nothing
        Session("NAMER") = Nothing
        Session("N_PS") = Nothing
        Session("PS_ID") = Nothing
        Session("SprPD_ID") = Nothing
        Session("SprVO_ID") = Nothing
        Session("SprRF_ID") = Nothing
        Session("SprPDPro_ID") = Nothing
        Session("SprVOPro_ID") = Nothing
        Session("SprRFPro_ID") = Nothing

        ' These values must stay in step with Session_Start in Global, so that a user who logs out
        ' and back in sees the same initial filters and sort order as a fresh session.
        Session("FltPSTipPS") = ""
        Session("FltPSNPSS") = ""
        Session("FltPSNPSPo") = ""
        Session("FltPSDataKonS") = ""
        Session("FltPSDataKonPo") = ""
        Session("FltPSDataObS") = ""
        Session("FltPSDataObPo") = ""
        Session("FltPSKodVal") = ""
        Session("FltPSot") = ""
        Session("FltPSSortName1") = "TYPE"
        Session("FltPSSortName2") = "N_PS"
        Session("FltPSSortDir1") = "ASC"
        Session("FltPSSortDir2") = "DESC"
        Session("FltPlatDataPlS") = ""
        Session("FltPlatDataPlPo") = ""
        Session("FltPlatTipPl") = ""
        Session("FltPlatKodVVO") = ""
        Session("FltPlatKodVal") = ""
        Session("FltPlatKodStr") = ""
        Session("FltPlatPl") = ""
        Session("FltPlatSortName1") = "D_REFER"
        Session("FltPlatSortName2") = "DIRECTION"
        Session("FltPlatSortDir1") = "DESC"
        Session("FltPlatSortDir2") = "ASC"
        Session("FltSPDDataS") = ""
        Session("FltSPDDataPo") = ""
        Session("FltSPDSortDir") = "DESC"
        Session("FltSVODataS") = ""
        Session("FltSVODataPo") = ""
        Session("FltSVOSortDir") = "DESC"
        Session("FltSRFDataS") = ""
        Session("FltSRFDataPo") = ""
        Session("FltSRFSortDir") = "DESC"
        Session("FltSPDProDataS") = ""
        Session("FltSPDProDataPo") = ""
        Session("FltSPDProStatus") = ""
        Session("FltSPDProSortDir") = "DESC"
        Session("FltSVOProDataS") = ""
        Session("FltSVOProDataPo") = ""
        Session("FltSVOProStatus") = ""
        Session("FltSVOProSortDir") = "DESC"
        Session("FltSRFProDataS") = ""
        Session("FltSRFProDataPo") = ""
        Session("FltSRFProStatus") = ""
        Session("FltSRFProSortDir") = "DESC"

        ' Must be cleared before the redirect. Otherwise main's Page_Load would see a stored page
        ' other than main.aspx and send the browser straight back to it.
        Session("ActPage") = Nothing

        ' Passing True ends the response here, so nothing after this call runs.
        Response.Redirect("main.aspx?Aph=1", True)
    End Sub

End Class
