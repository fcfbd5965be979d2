' Sets up per-session state for the application; the application-level events are empty.
' Session_Start seeds every key that pages read: user and record IDs start as Nothing, PrintPS as
' "OLD", filters as empty strings, and sort keys with column names and directions. EndSession
' repeats this seeding for logout. Session_End sets all these keys except PrintPS to Nothing and
' then abandons the session.
Imports System.Web
Imports System.Web.SessionState
Imports System.ComponentModel

Public Class [Global]
    Inherits System.Web.HttpApplication
    ''' <summary>
    ''' Container created by InitializeComponent. No component is added to it here.
    ''' </summary>
    Private components As System.ComponentModel.IContainer


#Region " Код, автоматически создаваемый конструктором компонентов "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

	'Примечание: следующая процедура является обязательной для конструктора компонентов
	'Для ее изменения используйте конструктор компонентов.  
	'Не изменяйте ее в редакторе исходного кода.
	<System.Diagnostics.DebuggerStepThrough()>Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
    End Sub

#End Region

    ''' <summary>
    ''' Empty. All state in this class is held per session, not per application.
    ''' </summary>
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает при запуске приложения
    End Sub

    ''' <summary>
    ''' Assigning Nothing gives the same result as an absent key, because the session indexer
    ''' returns Nothing for missing keys. Listing the keys here documents which ones later pages
    ''' rely on.
    ''' </summary>
    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает при запуске сеанса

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

        ' Set only here. EndSession and Session_End never touch it, so its value survives a logout
        ' within the same session.
        Session("PrintPS") = "OLD"

        ' Filter keys start as empty strings, not Nothing. Sort keys are paired by their number,
        ' so here TYPE goes with ASC and N_PS goes with DESC.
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
        ' The second list pairs D_REFER with DESC and DIRECTION with ASC.
        Session("FltPlatSortName1") = "D_REFER"
        Session("FltPlatSortName2") = "DIRECTION"
        Session("FltPlatSortDir1") = "DESC"
        Session("FltPlatSortDir2") = "ASC"
        ' The lists with a single sort key all default to DESC.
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

        ' Nothing here means main.aspx does not redirect on the first visit of a session.
        Session("ActPage") = Nothing

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает в начале каждого запроса
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает при попытке использования системы безопасности
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает при возникновении ошибки
    End Sub

    ''' <summary>
    ''' Clears the same keys as Session_Start, except PrintPS. It uses Nothing for filters and sort
    ''' keys as well, unlike the empty strings and column names set at start and on logout.
    ''' </summary>
    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)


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

        Session("FltPSTipPS") = Nothing
        Session("FltPSNPSS") = Nothing
        Session("FltPSNPSPo") = Nothing
        Session("FltPSDataKonS") = Nothing
        Session("FltPSDataKonPo") = Nothing
        Session("FltPSDataObS") = Nothing
        Session("FltPSDataObPo") = Nothing
        Session("FltPSKodVal") = Nothing
        Session("FltPSot") = Nothing
        Session("FltPSSortName1") = Nothing
        Session("FltPSSortName2") = Nothing
        Session("FltPSSortDir1") = Nothing
        Session("FltPSSortDir2") = Nothing
        Session("FltPlatDataPlS") = Nothing
        Session("FltPlatDataPlPo") = Nothing
        Session("FltPlatTipPl") = Nothing
        Session("FltPlatKodVVO") = Nothing
        Session("FltPlatKodVal") = Nothing
        Session("FltPlatKodStr") = Nothing
        Session("FltPlatPl") = Nothing
        Session("FltPlatSortName1") = Nothing
        Session("FltPlatSortName2") = Nothing
        Session("FltPlatSortDir1") = Nothing
        Session("FltPlatSortDir2") = Nothing
        Session("FltSPDDataS") = Nothing
        Session("FltSPDDataPo") = Nothing
        Session("FltSPDSortDir") = Nothing
        Session("FltSVODataS") = Nothing
        Session("FltSVODataPo") = Nothing
        Session("FltSVOSortDir") = Nothing
        Session("FltSRFDataS") = Nothing
        Session("FltSRFDataPo") = Nothing
        Session("FltSRFSortDir") = Nothing
        Session("FltSPDProDataS") = Nothing
        Session("FltSPDProDataPo") = Nothing
        Session("FltSPDProStatus") = Nothing
        Session("FltSPDProSortDir") = Nothing
        Session("FltSVOProDataS") = Nothing
        Session("FltSVOProDataPo") = Nothing
        Session("FltSVOProStatus") = Nothing
        Session("FltSVOProSortDir") = Nothing
        Session("FltSRFProDataS") = Nothing
        Session("FltSRFProDataPo") = Nothing
        Session("FltSRFProStatus") = Nothing
        Session("FltSRFProSortDir") = Nothing
        Session("ActPage") = Nothing

        ' Called after the keys are cleared, as the last step of the handler.
        Session.Abandon()

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Срабатывает при остановке приложения
    End Sub

End Class
