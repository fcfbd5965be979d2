' Shows, for the deal passport whose id is in Session("PS_ID"), a dropdown of its certificates and
' a paged grid of the confirming documents of the chosen certificate. Page_Load fills the controls
' on the first request by calling GetAllPS, GetListSPD and GetDetailSPD in that order.
' GetDetailSPD reads the value that GetListSPD has just selected in DDListSPD. The session keys
' PS_ID, SprPD_ID and the three FltSPD* filter keys carry state between requests and pages. The
' filter button validates the dates, saves them to the session and reruns the list and detail
' queries.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpUtility
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Public Class SPD
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each query method assigns a new connection and command to con1 and cmd1, and its Finally
    ''' block disposes them, so they only hold a value while that one method runs.
    ''' </summary>
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents ErrTxt As Label
    Protected WithEvents grdPS As System.Web.UI.WebControls.DataGrid
    Protected conn_str As String
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents lbListSPD As System.Web.UI.WebControls.Label
    Protected WithEvents lbListPS As System.Web.UI.WebControls.Label
    Protected WithEvents DDListSPD As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DDListPS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents TblListSPD As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents HLDetailPS As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListPSHide As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Txt As System.Web.UI.WebControls.Label
    Protected WithEvents pTxt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents BtFlt As System.Web.UI.WebControls.Button
    Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
    Protected WithEvents DataS As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataPo As System.Web.UI.WebControls.TextBox
    Protected WithEvents ASC As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DESC As System.Web.UI.WebControls.RadioButton
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HLDetailSPD As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Код, автоматически созданный конструктором Web Form "

    'Вызов, необходимый конструктору Web Form.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'ПРИМЕЧАНИЕ. Следующая процедура является обязательной для конструктора Web Form.
    'Для ее изменения используйте конструктор Web Form. 
    'Не изменяйте ее в редакторе исходного кода. 
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Для поддержки конструктора Web Forms требуется следующий вызов метода
        'Не изменяйте его в редакторе исходного кода.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Expires = 0
        ' Together with the headers below, this makes the browser ask the server again instead of
        ' showing a cached copy.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' Passing True ends the response, so no code below runs for a user without a session.
        If Session("NAMER") Is Nothing Then Response.Redirect("EndSession.aspx", True)
        Session("ActPage") = "SPD.aspx"

        ' With no passport chosen, every query would need PS_ID, so the page shows a link to the
        ' passport list and returns before any database call.
        If Session("PS_ID") Is Nothing Then
            TblListSPD.Visible = False ' Скрываем, данные не пойдут!
            ErrTxt.Text = "Необходимо выбрать Паспорт сделки! " & "&nbsp;&nbsp;&nbsp;" & "<i><a href='PS.aspx'><u>Перейти к списку ПС</u></a></i>"
            ErrTxt.CssClass = "TextRedN"
            pTxt.Visible = False
            pFlt.Visible = False
            Exit Sub
        End If

        ' IsFiltr runs on every request, postbacks included, because it rebuilds the Txt hint and
        ' the "filter on" mark.
        Dim Flt As Boolean
        Flt = IsFiltr()

        HLDetailPS.NavigateUrl = "PSDetail.aspx?PS_ID=" & Session("PS_ID").ToString

        ' Data is loaded only on the first request. On postbacks the controls keep their view
        ' state, and the event handlers reload whatever changed.
        If Not IsPostBack Then
            lbListSPD.Text = "Список справок"
            lbListPS.Text = "Список ПС"

            ' The order matters: GetListSPD selects the certificate that GetDetailSPD then reads
            ' from DDListSPD.
            GetAllPS()
            GetListSPD()
            GetDetailSPD()

            ' The filter keys are read here without a Nothing check, so they must already hold
            ' strings when this page loads.
            DataS.Text = Session("FltSPDDataS").ToString
            DataPo.Text = Session("FltSPDDataPo").ToString

            ' Any stored value other than "ASC" checks DESC.
            If Session("FltSPDSortDir").ToString = "ASC" Then
                ASC.Checked = True
                DESC.Checked = False
            Else
                ASC.Checked = False
                DESC.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the passport dropdown for the user's bank and resident, and shows the number of
    ''' passports in the label.
    ''' </summary>
    Private Sub GetAllPS()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_PS_SPR_CONFIRM"
        cmd1.Connection = con1
        ' The ids come from the late-bound Session("rUser") row and are passed as strings; the
        ' provider converts them to Int when the procedure runs.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").Item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").Item("RESIDENT_ID").ToString))

        Dim da As SqlDataAdapter
        da = New SqlDataAdapter(cmd1)
        Dim dt As DataTable
        dt = New DataTable
        Try
            ' Fill opens and closes the connection itself, so the method never calls Open.
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                lbListPS.Visible = True
                ' The count is appended to the label text set in Page_Load, for example "Список ПС
                ' (3)".
                lbListPS.Text += " (" & dt.Rows.Count.ToString & ")"
                DDListPS.Visible = True
                DDListPS.DataValueField = "PS_ID"
                DDListPS.DataTextField = "PRIZ"
                DDListPS.DataSource = dt
                DDListPS.DataBind()

                ' The hidden dropdown is bound to the same table, so its item indexes line up with
                ' DDListPS. DDListPS_SelectedIndexChanged uses that to look up N_PS for the chosen
                ' PS_ID.
                DDListPSHide.DataValueField = "N_PS"
                DDListPSHide.DataTextField = "N_PS"
                DDListPSHide.DataSource = dt
                DDListPSHide.DataBind()

                If Not Session("PS_ID") Is Nothing Then
                    ' If the session id is not in the list, FindByValue returns Nothing and
                    ' IndexOf gives -1.
                    DDListPS.SelectedIndex = DDListPS.Items.IndexOf(DDListPS.Items.FindByValue(Session("PS_ID").trim().ToString()))
                Else
                    DDListPS.SelectedIndex = 0
                End If
            Else
                lbListPS.Visible = False
                DDListPS.Visible = False
                HLHelp.ToolTip = "При наличии надписи ''Фильтр включен'' отображаются только справки, удовлетворяющие критериям отбора фильтра"
            End If
        Catch ex As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ex.Message.ToString & "<BR>"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the certificates of the current passport, applying the saved date range and sort
    ''' direction, and reselects the certificate stored in SprPD_ID.
    ''' </summary>
    Private Sub GetListSPD()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_CONFIRM"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").Item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").Item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))

        ' A date parameter is sent only when its filter text is not empty. Otherwise the procedure
        ' gets no such parameter. For example, "150323" parses as day 15, month 03, year 23.
        If Not Session("FltSPDDataS").ToString = "" Then
            Dim dS As DateTime
            dS = Date.ParseExact(Session("FltSPDDataS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_PRED_BEG", DataRowVersion.Current, dS))
        End If
        If Not Session("FltSPDDataPo").ToString = "" Then
            Dim dPo As DateTime
            dPo = Date.ParseExact(Session("FltSPDDataPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_PRED_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_PRED_END", DataRowVersion.Current, dPo))
        End If
        ' Size 4 fits "DESC" exactly. "ASC" is the other value SaveFltSPD stores.
        cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION", DataRowVersion.Current, Session("FltSPDSortDir").ToString))

        Dim da As SqlDataAdapter
        da = New SqlDataAdapter(cmd1)
        Dim dt As DataTable
        dt = New DataTable
        Try
            da.Fill(dt)
            lbListSPD.Text = "Список справок (" + dt.Rows.Count.ToString + ")"
            DDListSPD.DataValueField = "SPR_ID"
            DDListSPD.DataTextField = "NAME_SPR"
            DDListSPD.DataSource = dt
            DDListSPD.DataBind()
            ' A new list can be shorter than the old grid's page count, so paging starts again at
            ' the first page.
            grdPS.CurrentPageIndex = 0
            ' An empty list clears SprPD_ID. GetDetailSPD then finds no selected value and takes
            ' its "no data" branch.
            If dt.Rows.Count <= 0 Then
                Session("SprPD_ID") = Nothing
            Else
                If Session("SprPD_ID") = Nothing Then
                    DDListSPD.SelectedIndex = 0
                Else
                    ' Keeps the earlier certificate selected when it is still in the refreshed
                    ' list.
                    DDListSPD.SelectedIndex = DDListSPD.Items.IndexOf(DDListSPD.Items.FindByValue(Session("SprPD_ID").trim().ToString()))
                End If
            End If
        Catch ex As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ex.Message.ToString & "<BR>"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Binds the grid to the documents of the certificate selected in DDListSPD, and stores that id
    ''' in SprPD_ID for the SPDDetail.aspx link and later reselection.
    ''' </summary>
    Private Sub GetDetailSPD()
        ' An empty selected value means GetListSPD bound no rows, so no query is sent.
        If Not DDListSPD.SelectedValue.Trim.ToString = "" Then
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand()
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_CONFIRM_SELECT"
            cmd1.Connection = con1
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").Item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").Item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID", DataRowVersion.Current, DDListSPD.SelectedValue.Trim.ToString))

            Dim da As SqlDataAdapter
            da = New SqlDataAdapter(cmd1)
            Dim dt As DataTable
            dt = New DataTable

            Try
                da.Fill(dt)
                ' Exit Sub inside the Try still runs the Finally block, so the connection is
                ' disposed here too.
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущей справке данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                    grdPS.Visible = False 'не отображаем на экране грид
                    DDListSPD.Enabled = True : HLDetailSPD.Enabled = False
                    Session("SprPD_ID") = Nothing
                    Exit Sub
                Else
                    ErrTxt.Text = "Найдено всего подтверждающих документов по текущей справке: " + dt.Rows.Count.ToString
                    ErrTxt.CssClass = "TextB"

                    ' The full result is rebound on every call. The grid shows the page set in
                    ' CurrentPageIndex by the caller before this call.
                    grdPS.DataSource = dt
                    grdPS.DataBind()

                    grdPS.Visible = True 'отображаем на экране грид
                    DDListSPD.Enabled = True
                    HLDetailSPD.Enabled = True
                    HLDetailSPD.NavigateUrl = "SPDDetail.aspx"
                    Session("SprPD_ID") = DDListSPD.SelectedValue.ToString()
                End If

            Catch ex As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = ex.Message.ToString & "<BR>"
            Finally
                da.Dispose()
                dt.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            DDListSPD.Enabled = False
            HLDetailSPD.Enabled = False
            ErrTxt.Text = "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
            grdPS.DataSource = Nothing
            grdPS.DataBind()
            Session("SprPD_ID") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Switching passports resets both certificate keys and then reloads the list and the details
    ''' in the order the detail query needs.
    ''' </summary>
    Private Sub DDListPS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListPS.SelectedIndexChanged
        ' Copying the index to the hidden dropdown gives the N_PS text for the selected PS_ID.
        DDListPSHide.SelectedIndex = DDListPS.SelectedIndex
        Session("N_PS") = DDListPSHide.SelectedItem.Text.ToString
        Session("PS_ID") = DDListPS.SelectedValue.ToString
        HLDetailPS.NavigateUrl = "PSDetail.aspx?PS_ID=" & Session("PS_ID").ToString
        Session("SprPD_ID") = Nothing
        Session("SprPDPro_ID") = Nothing
        GetListSPD()
        GetDetailSPD()
    End Sub

    ''' <summary>
    ''' Returns True and adds the red "filter on" mark when either date filter is non-empty. The
    ''' sort direction alone does not count as a filter.
    ''' </summary>
    Private Function IsFiltr() As Boolean
        Txt.Text = "Для отбора списка Справок о подтверждающих документах воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"

        If Not Session("FltSPDDataS").trim.ToString = "" Or Not Session("FltSPDDataPo").trim.ToString = "" Then
            Txt.Text += "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            IsFiltr = True
        Else
            IsFiltr = False
        End If
    End Function

    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged
        grdPS.CurrentPageIndex = 0
        GetDetailSPD()
    End Sub

    ''' <summary>
    ''' The grid keeps no data between requests, so after the page index changes it must be refilled
    ''' from the database.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        grdPS.CurrentPageIndex = e.NewPageIndex
        GetDetailSPD()
    End Sub

    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        BtnClick()
    End Sub

    ''' <summary>
    ''' Validates both date fields, collecting every error in ErrFlt. Only when there are none does
    ''' it save the filter and reload from the first page.
    ''' </summary>
    Private Sub BtnClick()
        ErrFlt.text = ""
        ErrTxt.Text = ""

        ' VB's And evaluates both sides, so CheckDate also runs on an empty field. The length test
        ' still makes an empty field valid, and then it means no bound.
        If (Len(DataS.Text.Trim) > 0) And (Not CheckDate(DataS)) Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If

        If (Len(DataPo.Text.Trim) > 0) And (Not CheckDate(DataPo)) Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If

        ' An empty ErrFlt is the only sign that both dates passed validation.
        If ErrFlt.Text.ToString = "" Then
            SaveFltSPD()

            Dim NewFlt As Boolean
            ' IsFiltr is called again so the hint reflects the filter just saved, not the one
            ' Page_Load saw.
            NewFlt = IsFiltr()

            grdPS.CurrentPageIndex = 0

            GetListSPD()
            GetDetailSPD()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра и(или) сортировки!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub

    ''' <summary>
    ''' Saves the trimmed texts, which GetListSPD later parses, so a field holding only spaces is
    ''' stored as empty and sends no date parameter.
    ''' </summary>
    Private Sub SaveFltSPD()
        Session("FltSPDDataS") = DataS.Text.Trim().ToString()
        Session("FltSPDDataPo") = DataPo.Text.Trim().ToString()

        If ASC.Checked Then
            Session("FltSPDSortDir") = "ASC"
        Else
            Session("FltSPDSortDir") = "DESC"
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for text that, trimmed as SaveFltSPD saves it, is in the exact ddMMyy form
    ''' that GetListSPD parses. The argument is late-bound and must expose a text property.
    ''' </summary>
    Function CheckDate(ByVal txt As Object) As Boolean
        Dim stxt As String = Trim(txt.text)     'Получаем значение заданного элемента
        Try
            Dim d As DateTime
            ' A Nothing provider means the current culture is used. Any parse failure is caught
            ' below and turned into False instead of an error on the page.
            d = Date.ParseExact(stxt, "ddMMyy", Nothing)
            CheckDate = True
        Catch ex As Exception
            CheckDate = False
        End Try
    End Function
End Class
