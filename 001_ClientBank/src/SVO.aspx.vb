' Shows the signed-in user a dropdown of certificates fetched by stored procedure for the user's
' bank and resident, and a paged grid with the operations of the selected certificate. Filter
' dates and sort direction live in session keys FltSVODataS, FltSVODataPo and FltSVOSortDir, and
' the chosen certificate id lives in SprVO_ID, so they survive postbacks and later visits.
' GetListSVO must run before GetDetailSVO, because the detail query reads whatever the dropdown
' ended up selecting. The filter button, a dropdown change and a grid page change each re-query
' the database rather than reusing earlier results.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Net.Mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class SVO
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Reread from the DBconn app setting on every query.
    ''' </summary>
    Protected conn_str As String
    ''' <summary>
    ''' Shared by both query methods; each call builds a new connection and command and disposes
    ''' them in its Finally block.
    ''' </summary>
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents Txt As Label
    Protected WithEvents lbListSPD As Label
    Protected WithEvents lbListPS As Label
    Protected WithEvents HLDetailSPD As HyperLink
    Protected WithEvents DDListSPD As DropDownList
    Protected WithEvents ErrTxt As Label
    Protected WithEvents grdPS As DataGrid
    Protected WithEvents BtFlt As Button
    Protected WithEvents ErrFlt As Label
    ''' <summary>
    ''' Filter date text boxes; values are expected in ddMMyy form, for example 150324.
    ''' </summary>
    Protected WithEvents DataS As TextBox
    Protected WithEvents DataPo As TextBox
    ''' <summary>
    ''' ASC and DESC act as a pair; SaveFltSVO treats any state other than ASC checked as DESC.
    ''' </summary>
    Protected WithEvents ASC As RadioButton
    Protected WithEvents DESC As RadioButton
    Protected WithEvents pTxt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents TblListSPD As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        ' A missing NAMER key sends the user away, and passing True ends the response so nothing
        ' below runs.
        If Session.Item("NAMER") Is Nothing Then Response.Redirect("EndSession.aspx", True)
        Session("ActPage") = "SVO.aspx"
        Dim FlgFltG As Boolean
        ' Runs on every request, including postbacks, so the filter notice always matches the
        ' saved session state.
        FlgFltG = IsFiltr()
        ' On postbacks the list and grid are left to the event handlers; only the first load
        ' queries here and copies the saved filter back into the inputs.
        If Not IsPostBack Then
            lbListSPD.Text = "Список справок"
            GetListSVO()
            GetDetailSVO()
            DataS.Text = Session("FltSVODataS").ToString()
            DataPo.Text = Session("FltSVODataPo").ToString()
            If Session("FltSVOSortDir").ToString() = "ASC" Then
                ASC.Checked = True : DESC.Checked = False
            Else
                ASC.Checked = False : DESC.Checked = True
            End If
        End If
    End Sub
    Private Sub GetListSVO()
        conn_str = ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_VAL_OPR"
        cmd1.Connection = con1
        ' Limits the list to the BANK_ID and RESIDENT_ID of the session's rUser record; the string
        ' values are sent to Int parameters.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Proposed, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Proposed, Session("rUser").item("RESIDENT_ID").ToString()))
        ' An empty session date means the parameter is left off entirely, not sent as null.
        If Session("FltSVODataS").ToString() <> "" Then
            Dim DSS As Date
            ' ParseExact with a null provider uses the current culture, so "150324" becomes 15
            ' March 2024.
            DSS = DateTime.ParseExact(Session("FltSVODataS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_PRED_BEG", DataRowVersion.Proposed, DSS))
        End If
        If Session("FltSVODataPo").ToString() <> "" Then
            Dim DSPo As Date
            DSPo = DateTime.ParseExact(Session("FltSVODataPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_PRED_END", DataRowVersion.Proposed, DSPo))
        End If
        ' A size of 4 holds either "ASC" or "DESC".
        cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SORT_DIRECTION", DataRowVersion.Proposed, Session("FltSVOSortDir").ToString()))
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dt As DataTable = New DataTable
        Try
            da.Fill(dt)
            lbListSPD.Text = "Список справок (" & dt.Rows.Count.ToString & ")"
            DDListSPD.DataValueField = "SPR_ID"
            DDListSPD.DataTextField = "NAME_SPR"
            DDListSPD.DataSource = dt
            DDListSPD.DataBind()
            ' A reloaded list may change the selected certificate, so the grid returns to its
            ' first page.
            grdPS.CurrentPageIndex = 0
            If dt.Rows.Count <= 0 Then
                ' Clearing the saved id with an empty list means GetDetailSVO finds no selected
                ' value and shows its no-data state.
                Session("SprVO_ID") = Nothing
            Else
                If Session("SprVO_ID") = Nothing Then
                    DDListSPD.SelectedIndex = 0
                Else
                    ' Reselects the previously chosen certificate by value. If that id is no
                    ' longer in the list, FindByValue gives Nothing and IndexOf gives -1, which
                    ' clears the selection.
                    DDListSPD.SelectedIndex = DDListSPD.Items.IndexOf(DDListSPD.Items.FindByValue(Session("SprVO_ID").trim.ToString))
                End If
            End If
        Catch ex As Exception
            ErrTxt.CssClass = "TextRed"
            ' Errors are appended, so messages from the list query and the detail query can pile
            ' up in one request.
            ErrTxt.Text += ex.Message.ToString + "<BR>"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Queries the operations of the certificate currently selected in the dropdown and binds them
    ''' to the grid. It also sets whether the detail link and dropdown are enabled, and keeps
    ''' SprVO_ID in step with the result.
    ''' </summary>
    Private Sub GetDetailSVO()
        If DDListSPD.SelectedValue.Trim.ToString <> "" Then
            conn_str = ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_VAL_OPR"
            cmd1.Connection = con1
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Proposed, Session("rUser").item("BANK_ID").ToString()))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Proposed, Session("rUser").item("RESIDENT_ID").ToString()))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID", DataRowVersion.Proposed, DDListSPD.SelectedValue.Trim.ToString))
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd1)
            Dim dt As DataTable = New DataTable
            Try
                da.Fill(dt)
                ' A certificate with no operations hides the grid and forgets the saved id, so the
                ' next list load falls back to the first item.
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text += "По текущей справке данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                    grdPS.Visible = False : DDListSPD.Enabled = True : HLDetailSPD.Enabled = False
                    Session("SprVO_ID") = Nothing
                Else
                    ' Assigning here, not appending, replaces any text written earlier in the
                    ' request on success.
                    ErrTxt.Text = "Найдено всего валютных операций по текущей справке: " & dt.Rows.Count.ToString
                    ErrTxt.CssClass = "TextB"
                    grdPS.DataSource = dt
                    ' The grid shows the page set in CurrentPageIndex, so callers set that index
                    ' before calling here.
                    grdPS.DataBind()
                    grdPS.Visible = True : DDListSPD.Enabled = True : HLDetailSPD.Enabled = True
                    HLDetailSPD.NavigateUrl = "SVODetail.aspx"
                    ' Saved so that GetListSVO can reselect this certificate after a later reload.
                    Session("SprVO_ID") = DDListSPD.SelectedValue.ToString
                End If
            Catch ex As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text += ex.Message.ToString + "<BR>"
            Finally
                da.Dispose()
                dt.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            ' Reached when the dropdown is empty; the grid is bound to Nothing so stale rows from
            ' an earlier request are not shown.
            DDListSPD.Enabled = False : HLDetailSPD.Enabled = False
            ErrTxt.Text += "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
            grdPS.DataSource = Nothing
            grdPS.DataBind()
            Session("SprVO_ID") = Nothing
        End If
    End Sub
    Private Function IsFiltr() As Boolean
        Txt.Text = "Для отбора списка Справок о валютных операциях воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"
        ' Either date being non-empty counts as an active filter; sort direction alone does not.
        If Not (Session("FltSVODataS").trim.ToString() = "") Or Not (Session("FltSVODataPo").trim.ToString() = "") Then
            Txt.Text += "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>" : IsFiltr = True
        Else : IsFiltr = False
        End If
    End Function
    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        BtnClick()
    End Sub
    Private Sub BtnClick()
        ErrFlt.Text = "" : ErrTxt.Text = ""
        ' And does not short-circuit, so CheckDate runs even on an empty box, but the length test
        ' alone already makes the condition false.
        If (Len(DataS.Text.Trim()) > 0) And (CheckDate(DataS) = False) Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If Len(DataPo.Text.Trim()) > 0 And CheckDate(DataPo) = False Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If
        ' The filter is saved and the data reloaded only when both dates passed; otherwise the
        ' session keeps its previous filter.
        If ErrFlt.Text.ToString() = "" Then
            SaveFltSVO()
            Dim FltG As Boolean
            ' Called again after saving so the notice reflects the new filter in this same
            ' response.
            FltG = IsFiltr()
            grdPS.CurrentPageIndex = 0 : GetListSVO() : GetDetailSVO()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра и(или) сортировки!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub
    Private Sub SaveFltSVO()
        Session("FltSVODataS") = DataS.Text.Trim.ToString
        Session("FltSVODataPo") = DataPo.Text.Trim.ToString
        If ASC.Checked = True Then
            Session("FltSVOSortDir") = "ASC"
        Else
            Session("FltSVOSortDir") = "DESC"
        End If
    End Sub
    ''' <summary>
    ''' The parameter is untyped, so txt.text is resolved at run time and any object with a Text
    ''' property is accepted. The result is True only for an exact ddMMyy date: "310224" fails
    ''' because February has no 31st, and "1503" fails on length.
    ''' </summary>
    Public Function CheckDate(ByVal txt) As Boolean
        Dim stxt As String
        Dim CheckDV As Date
        stxt = Trim(txt.text)
        Try
            CheckDV = DateTime.ParseExact(stxt, "ddMMyy", Nothing)
            CheckDate = True
        Catch ex As Exception
            CheckDate = False
        End Try
    End Function

    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged
        ' A different certificate may have fewer pages, so paging starts over.
        grdPS.CurrentPageIndex = 0
        GetDetailSVO()
    End Sub

    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        ' DataGrid does not rebind itself, so the new page index is set and the data is queried
        ' again.
        grdPS.CurrentPageIndex = e.NewPageIndex
        GetDetailSVO()
    End Sub
End Class
