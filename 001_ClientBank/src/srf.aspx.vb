' Shows a filtered list of records from stored procedure W3_LIST_SPR_RUB in a drop-down. For the
' selected entry it shows that entry's rows from W3_SPR_RUB in a paged grid. The filter dates
' (ddMMyy text) and the sort direction live in session keys FltSRFDataS, FltSRFDataPo and
' FltSRFSortDir; GetListSRF and IsFiltr read them, and only SaveFltSRF writes them, after BtnClick
' has validated the input. Session("SprRF_ID") keeps the selected entry's id so GetListSRF can
' reselect it after rebinding, and GetDetailSRF sets or clears it. GetListSRF must run before
' GetDetailSRF, because the detail query takes the drop-down's selected value.
Imports System.Configuration
Imports System.Data.SqlClient

Public Class SRF
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the "DBconn" connection string from app settings and is read again on every query
    ''' call.
    ''' </summary>
    Protected conn_str As String

    'REVIEW: Designer place holder for designer support - PLEASE DO NOT DELETE
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' GetListSRF and GetDetailSRF create con1 and cmd1 anew for each query and dispose them in
    ''' their Finally blocks, so these fields carry no state between calls.
    ''' </summary>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Txt As System.Web.UI.WebControls.Label
    Protected WithEvents lbListSPD As System.Web.UI.WebControls.Label
    Protected WithEvents HLDetailSPD As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListSPD As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    Protected WithEvents grdPS As System.Web.UI.WebControls.DataGrid

    ''' <summary>
    ''' Choosing another entry resets the grid to its first page before the details reload, since
    ''' the old page index may be past the new entry's last page.
    ''' </summary>
    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As Object, _
                   ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged
        grdPS.CurrentPageIndex = 0
        Call GetDetailSRF()
    End Sub

    ''' <summary>
    ''' Each page change runs the whole detail query again, because the DataGrid needs its data
    ''' source supplied again before it can bind the new page.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        grdPS.CurrentPageIndex = e.NewPageIndex
        Call GetDetailSRF()
    End Sub

    Protected WithEvents BtFlt As System.Web.UI.WebControls.Button
    Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
    Protected WithEvents DataS As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataPo As System.Web.UI.WebControls.TextBox
    Protected WithEvents ASC As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DESC As System.Web.UI.WebControls.RadioButton
    Protected WithEvents pTxt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents TblListSPD As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Expires = 0
        ' The past expiry date and no-cache headers keep browsers and proxies from serving stale
        ' per-user data on back navigation.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        ' A missing NAMER value counts as an ended session; Redirect with True ends the response,
        ' so nothing below runs.
        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If

        Session("ActPage") = "SRF.aspx"
        Dim FlgFlt As Boolean
        ' IsFiltr runs on every request, postback or not, because it rebuilds the Txt hint text,
        ' including the "filter on" marker.
        FlgFlt = IsFiltr()
        ' On first load the list is bound first so the drop-down has a selection for GetDetailSRF,
        ' and then the filter controls are refilled from session. ASC is checked only when the
        ' stored direction is exactly "ASC"; any other value, empty included, selects DESC.
        If Not Page.IsPostBack Then
            lbListSPD.Text = "Список справок"
            Call GetListSRF()
            Call GetDetailSRF()
            DataS.Text = Session("FltSRFDataS").ToString
            DataPo.Text = Session("FltSRFDataPo").ToString
            If Session("FltSRFSortDir").ToString = "ASC" Then
                ASC.Checked = True
                DESC.Checked = False
            Else
                ASC.Checked = False
                DESC.Checked = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Binds SPR_ID values and NAME_SPR texts to the drop-down and puts the row count into the
    ''' label, so 3 rows give "Список справок (3)".
    ''' </summary>
    Private Sub GetListSRF()
        Dim dtSPR As DataTable
        Dim dpSPR As SqlDataAdapter

        conn_str = ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)

        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_RUB"
        cmd1.Connection = con1
        ' BANK_ID and RESIDENT_ID come from the DataRow stored in Session("rUser") and are passed
        ' as strings to Int parameters.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        ' A date bound is sent only when its stored text is non-empty; an empty filter omits the
        ' parameter entirely. The text is parsed as exactly six digits DDMMYY outside the Try, and
        ' BtnClick only saves text that CheckDate accepts.
        If Session("FltSRFDataS").ToString() <> "" Then
            ' Если фильтр не пустой
            Dim dDate As Date = Date.ParseExact(Session("FltSRFDataS").ToString(), "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_PRED_BEG", DataRowVersion.Current, dDate))
        End If
        If Session("FltSRFDataPo").ToString() <> "" Then
            ' Если фильтр не пустой
            Dim dDate As Date = Date.ParseExact(Session("FltSRFDataPo").ToString(), "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_PRED_END", DataRowVersion.Current, dDate))
        End If
        ' SORT_DIRECTION is sent as Char(4) holding whatever SaveFltSRF stored, "ASC" or "DESC".
        cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SORT_DIRECTION", DataRowVersion.Current, Session("FltSRFSortDir").ToString()))

        dpSPR = New SqlDataAdapter(cmd1)
        dtSPR = New DataTable()

        Try
            dpSPR.Fill(dtSPR)
            lbListSPD.Text = "Список справок (" & dtSPR.Rows.Count.ToString & ")"
            DDListSPD.DataValueField = "SPR_ID"
            DDListSPD.DataTextField = "NAME_SPR"
            DDListSPD.DataSource = dtSPR
            DDListSPD.DataBind()
            ' The list was just rebuilt, so the grid restarts at page 0.
            grdPS.CurrentPageIndex = 0
            ' An empty result clears the stored id; GetDetailSRF then sees an empty SelectedValue
            ' and shows its "no data" state.
            If dtSPR.Rows.Count <= 0 Then
                Session("SprRF_ID") = Nothing
            Else
                ' With no stored id the first item is chosen. Otherwise the stored id is looked
                ' up; if it is no longer in the list, FindByValue returns Nothing and IndexOf
                ' yields -1.
                If Session("SprRF_ID") Is Nothing Then
                    DDListSPD.SelectedIndex = 0
                Else
                    DDListSPD.SelectedIndex = _
                        DDListSPD.Items.IndexOf _
                       (DDListSPD.Items.FindByValue(Session("SprRF_ID").trim.ToString))
                End If
            End If
        Catch exc As Exception
            ' Errors are appended with a <BR>, so several failures in one request pile up in
            ' ErrTxt.
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ErrTxt.Text & exc.Message.ToString & "<BR>"

        Finally
            ' Cleanup runs whether Fill succeeded or threw.
            dpSPR.Dispose()
            dtSPR.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the rows of the entry currently selected in the drop-down and binds them to grdPS at
    ''' its current page index, so callers set CurrentPageIndex before calling.
    ''' </summary>
    Private Sub GetDetailSRF()
        Dim dpVD As SqlDataAdapter
        Dim dtVD As DataTable
        ' An empty SelectedValue means the list had no rows. The Else branch then disables the
        ' list and the detail link, unbinds the grid and clears SprRF_ID.
        If DDListSPD.SelectedValue.Trim().ToString() <> "" Then

            conn_str = ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)

            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_RUB"
            cmd1.Connection = con1

            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID", DataRowVersion.Current, DDListSPD.SelectedValue.Trim().ToString()))

            dpVD = New SqlDataAdapter(cmd1)
            dtVD = New DataTable()
            Try
                dpVD.Fill(dtVD)
                ' With zero rows the grid is hidden and the detail link disabled, but the
                ' drop-down stays enabled so another entry can be picked. Clearing SprRF_ID makes
                ' the next GetListSRF fall back to the first item.
                If dtVD.Rows.Count <= 0 Then
                    ErrTxt.Text = ErrTxt.Text & "По текущей справке данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                    grdPS.Visible = False : DDListSPD.Enabled = True : HLDetailSPD.Enabled = False
                    Session("SprRF_ID") = Nothing
                Else
                    ' This message replaces ErrTxt instead of appending to it; 12 rows give "...:
                    ' 12". The selected id is saved as the selection for GetListSRF to restore.
                    ErrTxt.Text = "Найдено всего поступлений валюты РФ по текущей справке: " & dtVD.Rows.Count.ToString
                    ErrTxt.CssClass = "TextB"
                    grdPS.DataSource = dtVD
                    grdPS.DataBind()
                    grdPS.Visible = True
                    DDListSPD.Enabled = True
                    HLDetailSPD.Enabled = True
                    HLDetailSPD.NavigateUrl = "SRFDetail.aspx"
                    Session("SprRF_ID") = DDListSPD.SelectedValue.ToString
                End If

            Catch exc As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = ErrTxt.Text & exc.Message.ToString & "<BR>"

            Finally
                dpVD.Dispose()
                dtVD.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            DDListSPD.Enabled = False
            HLDetailSPD.Enabled = False
            ErrTxt.Text = ErrTxt.Text & "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
            grdPS.DataSource = Nothing
            grdPS.DataBind()
            Session("SprRF_ID") = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds Txt from scratch on each call and returns True when either date bound is non-blank
    ''' after trimming. A sort direction on its own does not count as a filter.
    ''' </summary>
    Private Function IsFiltr() As Boolean
        Txt.Text = "Для отбора списка Справок о поступлении валюты РФ воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"
        If Not (Session("FltSRFDataS").trim.ToString() = "") Or Not (Session("FltSRFDataPo").trim.ToString() = "") Then
            Txt.Text = Txt.Text & "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Stores the trimmed date boxes; any state other than ASC checked stores "DESC".
    ''' </summary>
    Private Sub SaveFltSRF()
        Session("FltSRFDataS") = DataS.Text.Trim.ToString
        Session("FltSRFDataPo") = DataPo.Text.Trim.ToString
        If ASC.Checked = True Then
            Session("FltSRFSortDir") = "ASC"
        Else

            Session("FltSRFSortDir") = "DESC"
        End If
    End Sub

    ''' <summary>
    ''' Takes any object with a text member through late binding and returns True only when the
    ''' trimmed text parses exactly as ddMMyy with the current culture. Eight digits, four digits or
    ''' month 13 all fail.
    ''' </summary>
    Public Function CheckDate(ByVal txt As Object) As Boolean
        Dim dDate As Date
        Dim str As String = Trim(CStr(txt.text))

        Try
            dDate = Date.ParseExact(str, "ddMMyy", Nothing)
            Return True
        Catch exc As Exception
            Return False
        End Try
    End Function


    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        Call BtnClick()
    End Sub

    ''' <summary>
    ''' Clears both messages first so only this click's errors show. Blank date boxes are allowed
    ''' and mean no bound; only non-blank, invalid ones add an error.
    ''' </summary>
    Private Sub BtnClick()
        ErrFlt.Text = ""
        ErrTxt.Text = ""

        If (Len(DataS.Text.Trim) > 0) And CheckDate(DataS) = False Then
            ErrFlt.Text = ErrFlt.Text & "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If (Len(DataPo.Text.Trim) > 0) And CheckDate(DataPo) = False Then
            ErrFlt.Text = ErrFlt.Text & "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If

        Dim FlgFlt As Boolean
        ' Only when both dates pass are they saved and the list and details reloaded. Otherwise
        ' session keeps the previous filter and the grid is not rebound.
        If ErrFlt.Text.ToString = "" Then
            Call SaveFltSRF()
            FlgFlt = IsFiltr()
            grdPS.CurrentPageIndex = 0
            Call GetListSRF()
            Call GetDetailSRF()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра и(или) сортировки!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub

End Class
