' Shows a user's projects in a dropdown and the selected project's rows in a paged grid, with a
' status panel. The user can filter by date range and status, sort the list, delete the project or
' submit it. Page_Load checks the session and, on the first request, runs GetListSRF and then
' GetDetailSRF. GetDetailSRF reads the dropdown selection that GetListSRF binds, so that order is
' required. The session holds the shared state: the user row "rUser", the filter values under the
' "FltSRFPro" keys, and the selected project id "SprRFPro_ID". Each handler refreshes the same two
' methods after changing that state.
Imports System.Data
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for the project list page. All database work goes through stored procedures named in
''' each method, with bank and resident ids taken from the session user row.
''' </summary>
Public Class SRFPro
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Reloaded from the "DBconn" app setting at the start of every data method.
    ''' </summary>
    Protected conn_str As String
    ''' <summary>
    ''' Shared by every data method: each one overwrites con1 and cmd1 with new objects and disposes
    ''' them in its Finally block. A method that calls GetListSRF or GetDetailSRF therefore loses
    ''' its own command after that call.
    ''' </summary>
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Txt As System.Web.UI.WebControls.Label
    Protected WithEvents lbListSPD As System.Web.UI.WebControls.Label

    Protected WithEvents HLDetailSPD As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListSPD As System.Web.UI.WebControls.DropDownList

    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label

    Protected WithEvents grdPS As System.Web.UI.WebControls.DataGrid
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
    Protected WithEvents BtAddPro As System.Web.UI.WebControls.Button
    Protected WithEvents BtAddSpr As System.Web.UI.WebControls.Button
    Protected WithEvents BtDelete As System.Web.UI.WebControls.Button

    Protected WithEvents BtEndVvod As System.Web.UI.WebControls.Button
    Protected WithEvents LblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents LblZamech As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusOper As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusOperDol As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusDate As System.Web.UI.WebControls.Label
    Protected WithEvents LblNewNSpr As System.Web.UI.WebControls.Label
    Protected WithEvents tblStatusPro As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtHit As System.Web.UI.WebControls.Label
    Protected WithEvents DDStatusPro As System.Web.UI.WebControls.DropDownList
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

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Runs on every request. The cache headers and the session check apply to postbacks too, while
    ''' list loading and filter restoring happen only on the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Expires = 0
        ' Puts the absolute expiry one day in the past so the browser treats the page as already
        ' stale and does not serve it from cache.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        ' Without "NAMER" in the session, the user goes to EndSession.aspx; passing True ends the
        ' response, so nothing below runs.
        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If
        ' Records this page as the active one in the session.
        Session("ActPage") = "SRFPro.aspx"
        Dim FltPrArm As Boolean
        ' Called on every request so the filter prompt in Txt is rebuilt each time; the returned
        ' flag is only stored locally.
        FltPrArm = IsFiltr()
        ' Requires the session keys FltSRFProDataS, FltSRFProDataPo, FltSRFProStatus and
        ' FltSRFProSortDir to hold strings, because each is read with late-bound ToString or Trim.
        If Not IsPostBack Then
            lbListSPD.Text = "Список проектов справок"
            GetListSRF()
            GetDetailSRF()
            ' The date boxes are refilled from the session so the form shows the filter GetListSRF
            ' just applied.
            DataS.Text = Session("FltSRFProDataS").ToString
            DataPo.Text = Session("FltSRFProDataPo").ToString
            ' An empty stored status selects the first dropdown item; otherwise the item whose
            ' value matches the trimmed stored status is selected.
            If (Session("FltSRFProStatus").trim()).ToString = "" Then
                DDStatusPro.SelectedIndex = 0
            Else
                DDStatusPro.SelectedIndex = DDStatusPro.Items.IndexOf(DDStatusPro.Items.FindByValue( _
                                                (Session("FltSRFProStatus").Trim()).ToString()))
            End If
            ' Only the exact text "ASC" checks the ascending button; any other stored value,
            ' including an empty one, checks descending.
            If Session("FltSRFProSortDir").ToString = "ASC" Then
                ASC.Checked = True
                DESC.Checked = False
            Else
                ASC.Checked = False
                DESC.Checked = True
            End If
        End If
        ' Adds a client-side handler to the delete button; BtDelete_Click deletes only when the
        ' posted request carries Priz_Delete equal to "1".
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"

    End Sub
    ''' <summary>
    ''' Loads the project list for the dropdown from W3_LIST_SPR_RUB_PROJECT, applying the session
    ''' filter, and picks the current project. Afterwards Session("SprRFPro_ID") holds either the
    ''' dropdown's selected value or Nothing when the list is empty. GetDetailSRF depends on that.
    ''' </summary>
    Private Sub GetListSRF()

        ' Get conn string from config
        conn_str = ConfigurationSettings.AppSettings("DBconn")

        ' Create con object
        con1 = New SqlConnection(conn_str)

        '*** Create and build the cmd object and adp object
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_RUB_PROJECT"
        ' set connection
        cmd1.Connection = con1

        ' Add the parameters for SP
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, _
                            ParameterDirection.Input, True, _
                            0, 0, "BANK_ID", _
                            DataRowVersion.Current, _
                            Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, _
                          ParameterDirection.Input, True, _
                           0, 0, "RESIDENT_ID", _
                           DataRowVersion.Current, _
                           Session("rUser").item("RESIDENT_ID").ToString))

        ' The date bounds are optional: a parameter is added only when the session value is
        ' non-empty. ParseExact with "ddMMyy" needs exactly six digits (day, month, two-digit
        ' year). BtnClick validates the same format before saving.
        If Session("FltSRFProDataS").ToString <> "" Then
            Dim dt As DateTime
            dt = DateTime.ParseExact(Session("FltSRFProDataS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_INSERT_BEG", SqlDbType.SmallDateTime, 4, _
                                                ParameterDirection.Input, True, _
                                                0, 0, "D_INSERT_BEG", _
                                                DataRowVersion.Current, _
                                                dt))
        End If
        If Session("FltSRFProDataPo").ToString <> "" Then
            Dim dt As DateTime
            dt = DateTime.ParseExact(Session("FltSRFProDataPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_INSERT_END", SqlDbType.SmallDateTime, 4, _
                                                ParameterDirection.Input, True, _
                                                0, 0, "D_INSERT_END", _
                                                DataRowVersion.Current, _
                                                dt))
        End If
        ' The check trims the status but the untrimmed session value is sent, as a two-character
        ' fixed-length parameter.
        If (Session("FltSRFProStatus").trim()).ToString <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@STATUS", SqlDbType.Char, 2, _
                                                ParameterDirection.Input, True, _
                                                0, 0, "STATUS", _
                                                DataRowVersion.Current, _
                                                Session("FltSRFProStatus").ToString))
        End If
        ' The size of 4 fits the two values SaveFltSRF stores: "ASC" and "DESC", which is exactly
        ' four characters.
        cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, _
                                            ParameterDirection.Input, True, _
                                            0, 0, "SORT_DIRECTION", _
                                            DataRowVersion.Current, _
                                            Session("FltSRFProSortDir").ToString))

        ' The adapter opens and closes the connection itself during Fill, so no explicit Open is
        ' needed here.
        Dim sdprArm As SqlDataAdapter
        ' Create the adp object
        sdprArm = New SqlDataAdapter(cmd1)

        '*** Create the dt object
        Dim dtprArm As DataTable
        dtprArm = New DataTable()

        Try
            ' Fill the dt
            sdprArm.Fill(dtprArm)
            ' The heading shows the row count; for example, three returned projects give the base
            ' text followed by "(3)".
            lbListSPD.Text = "Список проектов справок (" & dtprArm.Rows.Count.ToString & ")"
            ' Dropdown values are the project ids (SPR_ID_PROJECT) and the visible text is
            ' NAME_SPR.
            DDListSPD.DataValueField = "SPR_ID_PROJECT"
            DDListSPD.DataTextField = "NAME_SPR"
            DDListSPD.DataSource = dtprArm
            DDListSPD.DataBind()

            ' The grid goes back to its first page because the rebuilt list may select a different
            ' project.
            grdPS.CurrentPageIndex = 0
            If dtprArm.Rows.Count > 0 Then
                ' Under late binding, comparing with Nothing is also true for an empty string. A
                ' missing or empty stored id therefore selects the first project, and any other
                ' value is looked up by its trimmed value.
                If Session("SprRFPro_ID") = Nothing Then
                    DDListSPD.SelectedIndex = 0
                Else
                    DDListSPD.SelectedIndex = DDListSPD.Items.IndexOf(DDListSPD.Items.FindByValue( _
                                                    (Session("SprRFPro_ID").trim()).ToString()))
                End If
                ' Writes the effective selection back so the session and dropdown agree for the
                ' delete and submit handlers.
                Session("SprRFPro_ID") = DDListSPD.SelectedValue.ToString
            Else
                ' An empty list clears the selection, which makes DeletePro and BtEndVvod_Click
                ' skip their database calls.
                Session("SprRFPro_ID") = Nothing
            End If
        Catch SQLexc As Exception
            ' Any failure, including a bad connection string or procedure error, replaces ErrTxt
            ' with the exception message instead of propagating.
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = SQLexc.Message.ToString & "<BR>"
        Finally
            ' Runs whether Fill succeeded or not.
            sdprArm.Dispose()
            dtprArm.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Loads the rows of the project selected in the dropdown from W3_SPR_RUB_PROJECT_SELECT into
    ''' grdPS. It also fills the status panel from the first returned row: status, remark flag, the
    ''' responsible person's name, position and date, and the real name. Button visibility follows
    ''' the status code, so after this call the buttons reflect the project's current state.
    ''' </summary>
    Private Sub GetDetailSRF()

        ' With no selected value the else branch hides the panel and buttons and clears the grid,
        ' with no database call.
        If DDListSPD.SelectedValue.Trim.ToString <> "" Then
            ' Get conn string from config
            conn_str = ConfigurationSettings.AppSettings("DBconn")

            ' Create con object
            con1 = New SqlConnection(conn_str)

            '*** Create and build the cmd object and adp object
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_RUB_PROJECT_SELECT"
            ' set connection
            cmd1.Connection = con1

            ' Add the parameters for SP
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, _
                                                ParameterDirection.Input, True, _
                                                0, 0, "BANK_ID", _
                                                DataRowVersion.Current, _
                                                Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, _
                                              ParameterDirection.Input, True, _
                                               0, 0, "RESIDENT_ID", _
                                               DataRowVersion.Current, _
                                               Session("rUser").item("RESIDENT_ID").ToString))
            ' The project id comes from the dropdown rather than the session, so a new dropdown
            ' selection takes effect before the session is updated.
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, _
                                                    ParameterDirection.Input, True, _
                                                    0, 0, "SPR_ID_PROJECT", _
                                                    DataRowVersion.Current, _
                                                    DDListSPD.SelectedValue.Trim.ToString))

            Dim sdprArm As SqlDataAdapter
            ' Create the adp object
            sdprArm = New SqlDataAdapter(cmd1)

            '*** Create the dt object
            Dim dtprArm As DataTable
            dtprArm = New DataTable()

            Try
                ' Fill the dt
                sdprArm.Fill(dtprArm)

                ' With no rows the message is appended with &=, which keeps any text already in
                ' ErrTxt, and every action on the project is hidden. The session selection is also
                ' cleared.
                If dtprArm.Rows.Count <= 0 Then
                    ErrTxt.Text &= "По текущему проекту справки данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"

                    grdPS.Visible = False
                    txtHit.Visible = False
                    tblStatusPro.Visible = False
                    Session("SprRFPro_ID") = Nothing
                    BtAddSpr.Visible = False
                    BtEndVvod.Visible = False
                    HLDetailSPD.Enabled = False
                    DDListSPD.Enabled = True
                Else
                    ' With rows present, ErrTxt is overwritten with the row count. Callers that
                    ' want to keep their own message must save it first or prepend it afterwards.
                    ErrTxt.Text = "Найдено всего поступлений валюты РФ по текущему проекту справки: " & dtprArm.Rows.Count.ToString
                    ErrTxt.CssClass = "TextB"

                    txtHit.Text = "*Документы, имеющие особые отметки операциониста, выделены жирным шрифтом"
                    txtHit.CssClass = "TextN"

                    grdPS.DataSource = dtprArm
                    grdPS.DataBind()
                    grdPS.Visible = True
                    txtHit.Visible = True

                    DDListSPD.Enabled = True
                    HLDetailSPD.Enabled = True
                    tblStatusPro.Visible = True
                    ' Only now, after rows are found, is the dropdown selection confirmed into the
                    ' session.
                    Session("SprRFPro_ID") = DDListSPD.SelectedValue.ToString
                    Dim stat As String
                    ' The red error label is the default and stays only if STATUS matches none of
                    ' the six codes below. In that case the button visibility left from earlier in
                    ' the request is not changed.
                    LblStatus.Text = "Ошибка статуса!"
                    LblStatus.CssClass = "TextRed"

                    ' The project-level fields are read from row 0 only, so the first row stands
                    ' for the whole project.
                    stat = dtprArm.Rows(0).Item("STATUS").ToString.Trim
                    ' Button rules by status: WF and WS show add, submit and delete. F, S and N
                    ' show add and delete but hide submit. A hides all three. Submitting is
                    ' therefore offered only for WF and WS.
                    If stat = "WF" Then
                        LblStatus.Text = "В РАБОТЕ (первичный)"
                        LblStatus.CssClass = "TextGray"
                        BtAddSpr.Visible = True
                        BtEndVvod.Visible = True
                        BtDelete.Visible = True
                        tblStatusPro.Attributes.Add("title", "Проект НЕ ДОСТУПЕН операционисту банка")
                    ElseIf stat = "WS" Then
                        LblStatus.Text = "В РАБОТЕ (повторный)"
                        LblStatus.CssClass = "TextGray"
                        BtAddSpr.Visible = True
                        BtEndVvod.Visible = True
                        BtDelete.Visible = True
                        tblStatusPro.Attributes.Add("title", "Проект НЕ ДОСТУПЕН операционисту банка")
                    ElseIf stat = "F" Then
                        LblStatus.Text = "ПЕРВИЧНЫЙ"
                        LblStatus.CssClass = "TextB"
                        BtAddSpr.Visible = True
                        BtEndVvod.Visible = False
                        BtDelete.Visible = True
                        tblStatusPro.Attributes.Add("title", "Проект доступен операционисту банка")
                    ElseIf stat = "S" Then
                        LblStatus.Text = "ПОВТОРНЫЙ"
                        LblStatus.CssClass = "TextB"
                        BtAddSpr.Visible = True
                        BtEndVvod.Visible = False
                        BtDelete.Visible = True
                        tblStatusPro.Attributes.Add("title", "Проект доступен операционисту банка")
                    ElseIf stat = "N" Then
                        LblStatus.Text = "ОТКЛОНЁН"
                        LblStatus.CssClass = "TextRed"
                        BtAddSpr.Visible = True
                        BtEndVvod.Visible = False
                        BtDelete.Visible = True
                        tblStatusPro.Attributes.Add("title", "Проект был рассмотрен операционистом банка")
                    ElseIf stat = "A" Then
                        LblStatus.Text = "ПРИНЯТ"
                        LblStatus.CssClass = "TextGreen"
                        BtAddSpr.Visible = False
                        BtEndVvod.Visible = False
                        BtDelete.Visible = False
                        tblStatusPro.Attributes.Add("title", "Проект был рассмотрен операционистом банка")
                    End If
                    ' Only the exact value "N" means no remarks and hides the bold-row hint; any
                    ' other value, including an empty one, shows it.
                    If dtprArm.Rows(0).Item("PRIZ_ZAMECH").ToString = "N" Then
                        LblZamech.Text = "нет"
                        txtHit.Visible = False
                    Else
                        LblZamech.Text = "<b>есть</b>"
                        txtHit.Visible = True
                    End If

                    LblStatusOper.Text = dtprArm.Rows(0).Item("UPOLNOMB_FIO").ToString
                    LblStatusOperDol.Text = dtprArm.Rows(0).Item("UPOLNOMB_DOL").ToString

                    ' The date is checked against DBNull before conversion, since converting a
                    ' null would throw. A present value is converted through its string form and
                    ' shown as day.month.year with hours, minutes and seconds.
                    If dtprArm.Rows(0).Item("UPOLNOMB_DATE") IsNot System.DBNull.Value Then
                        LblStatusDate.Text = Convert.ToDateTime(dtprArm.Rows(0).Item("UPOLNOMB_DATE").ToString).ToString("dd.MM.yyyy H:mm:ss")
                    Else
                        LblStatusDate.Text = ""
                    End If
                    LblNewNSpr.Text = dtprArm.Rows(0).Item("NAME_SPR_REAL").ToString
                End If
            Catch SQLexc As Exception
                ' An exception during fill or panel setup replaces ErrTxt with its message;
                ' controls already changed earlier in the Try keep their new state.
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = SQLexc.Message.ToString & "<BR>"
            Finally
                sdprArm.Dispose()
                dtprArm.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            ' With no selected project, everything that acts on a project is disabled or hidden.
            ' Binding the grid to Nothing clears any rows from view state.
            DDListSPD.Enabled = False
            HLDetailSPD.Enabled = False
            tblStatusPro.Visible = False
            BtAddSpr.Visible = False
            BtEndVvod.Visible = False
            BtDelete.Visible = False
            txtHit.Visible = False
            ErrTxt.Text = "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"

            grdPS.DataSource = Nothing
            grdPS.DataBind()

            Session("SprRFPro_ID") = Nothing
        End If

    End Sub
    Private Sub DeletePro()
        ' With no selected project there is nothing to delete, so the list and detail are simply
        ' reloaded.
        If Session("SprRFPro_ID") Is Nothing Then
            GetListSRF()
            GetDetailSRF()
            Exit Sub
        End If
        ' Get conn string from config
        conn_str = ConfigurationSettings.AppSettings("DBconn")

        ' Create con object
        con1 = New SqlConnection(conn_str)

        '*** Create and build the cmd object and adp object
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_DELETE"
        ' set connection
        cmd1.Connection = con1

        ' Add the parameters for SP
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, _
                                            ParameterDirection.Input, True, _
                                            0, 0, "BANK_ID", _
                                            DataRowVersion.Current, _
                                            Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, _
                                              ParameterDirection.Input, True, _
                                               0, 0, "RESIDENT_ID", _
                                               DataRowVersion.Current, _
                                               Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, _
                                            ParameterDirection.Input, True, _
                                            0, 0, "SPR_ID_PROJECT", _
                                            DataRowVersion.Current, _
                                            Session("SprRFPro_ID").ToString))

        ' Add the output parameter
        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, _
                                             ParameterDirection.Output, False, _
                                             0, 0, "RC", _
                                             DataRowVersion.Current, _
                                             Nothing))
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
            ' @RC is read before GetListSRF and GetDetailSRF run, because those calls replace cmd1
            ' with their own disposed commands.
            If cmd1.Parameters("@RC").Value = 0 Then
                ' On success the selection is cleared first, so GetListSRF falls back to the first
                ' remaining project.
                Session("SprRFPro_ID") = Nothing
                GetListSRF()
                GetDetailSRF()
                ' The result message is prepended so it appears above whatever text GetDetailSRF
                ' has just written.
                ErrTxt.Text = "<SPAN class=TextRedB>Проект справки был успешно удалён из базы данных.</SPAN><br>" & ErrTxt.Text.ToString
                ErrTxt.CssClass = "TextB"
            Else
                GetListSRF()
                GetDetailSRF()
                ErrTxt.Text = "<SPAN class=TextRedB>Ошибка! Невозможно удалить проект.</SPAN><br>" & ErrTxt.Text.ToString
                ErrTxt.CssClass = "TextB"
            End If
        Catch EX As Exception
            ' An exception here is appended, so text already in ErrTxt is kept.
            ErrTxt.Text &= EX.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Submits the selected project through W3_SPR_RUB_PROJECT_TO_BANK. No return value is read, so
    ''' only an exception signals failure, by replacing ErrTxt with its message. The caller must
    ''' check Session("SprRFPro_ID") first, since this method uses it directly.
    ''' </summary>
    Private Sub ProjectToBank()

        ' Get conn string from config
        conn_str = ConfigurationSettings.AppSettings("DBconn")

        ' Create con object
        con1 = New SqlConnection(conn_str)

        '*** Create and build the cmd object and adp object
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_TO_BANK"
        ' set connection
        cmd1.Connection = con1

        '1) W3_SPR_RUB_PROJECT_TO_BANK
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, _
                                            ParameterDirection.Input, True, _
                                            0, 0, "BANK_ID", _
                                            DataRowVersion.Current, _
                                            Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, _
                                          ParameterDirection.Input, True, _
                                           0, 0, "RESIDENT_ID", _
                                           DataRowVersion.Current, _
                                           Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, _
                                            ParameterDirection.Input, True, _
                                            0, 0, "SPR_ID_PROJECT", _
                                            DataRowVersion.Current, _
                                            Session("SprRFPro_ID").ToString))

        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
        Catch EX As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = EX.Message.ToString & "<BR>"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Styles each grid data row from fixed column positions. Cell 9 holds the operator's note,
    ''' cell 8 the status, cell 1 the document number passed as NPP, and cell 0 the HLDetail link
    ''' template. Changing the grid's column order breaks these indexes.
    ''' </summary>
    Private Sub grdPS_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdPS.ItemDataBound
        Select Case e.Item.ItemType
            ' Pager, header and footer rows carry no data and are left unchanged.
            Case ListItemType.Pager, ListItemType.Header, ListItemType.Footer
            Case Else
                'Status_oper
                If e.Item.Cells(9).Text = "&nbsp;" Then
                    e.Item.Font.Bold = False
                Else
                    e.Item.ToolTip = "Отметка операциониста: '' " & e.Item.Cells(9).Text.Trim.ToString & " ''"
                    e.Item.Font.Bold = True
                End If
                'status
                If e.Item.Cells(8).Text.Trim.ToString = "A" Then
                    e.Item.Cells(0).ToolTip = "Просмотр документа проекта справки"
                    CType(e.Item.Cells(0).FindControl("HLDetail"), System.Web.UI.WebControls.HyperLink).ImageUrl = "IMG/Detail2.gif"
                    CType(e.Item.Cells(0).FindControl("HLDetail"), System.Web.UI.WebControls.HyperLink).NavigateUrl = _
                                "SRFProEdit.aspx?NPP=" & e.Item.Cells(1).Text.ToString
                Else
                    e.Item.Cells(0).ToolTip = "Редактирование документа проекта справки"
                    CType(e.Item.Cells(0).FindControl("HLDetail"), System.Web.UI.WebControls.HyperLink).ImageUrl = "IMG/Edit3.gif"
                    CType(e.Item.Cells(0).FindControl("HLDetail"), System.Web.UI.WebControls.HyperLink).NavigateUrl = _
                                "SRFProEdit.aspx?NPP=" & e.Item.Cells(1).Text.ToString
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the filter prompt in Txt and returns True when any of the three filter values is
    ''' non-empty. In that case it also appends an "on" notice. Sort direction alone does not count
    ''' as an active filter.
    ''' </summary>
    Private Function IsFiltr() As Boolean

        Txt.Text = "Для отбора списка Проектов справок о поступлении валюты РФ воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"
        If ((Not ((Session("FltSRFProDataS").trim()).ToString = "")) Or (Not ((Session("FltSRFProDataPo").trim()).ToString = "")) Or _
                (Not ((Session("FltSRFProStatus").trim()).ToString = ""))) Then
            Txt.Text &= "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            IsFiltr = True
        Else
            IsFiltr = False
        End If

    End Function
    ''' <summary>
    ''' Copies the filter controls into the session keys that GetListSRF sends to the database and
    ''' that Page_Load restores on the first load. The dates are stored trimmed, and an unchecked
    ''' ascending button stores "DESC".
    ''' </summary>
    Private Sub SaveFltSRF()

        Session("FltSRFProDataS") = DataS.Text.Trim.ToString
        Session("FltSRFProDataPo") = DataPo.Text.Trim.ToString
        Session("FltSRFProStatus") = DDStatusPro.SelectedValue.ToString
        If ASC.Checked Then
            Session("FltSRFProSortDir") = "ASC"
        Else
            Session("FltSRFProSortDir") = "DESC"
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the control's trimmed text parses exactly as "ddMMyy". For example, a
    ''' five-digit entry fails because exactly six digits are required. The control is late bound,
    ''' so any object with a text property works.
    ''' </summary>
    Function CheckDate(ByVal txtCtl As Object) As Boolean
        Dim strngDate As String = Trim(txtCtl.text)
        Try
            Dim dt As DateTime
            dt = DateTime.ParseExact(strngDate, "ddMMyy", Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The filter button delegates all work to BtnClick.
    ''' </summary>
    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click

        BtnClick()

    End Sub
    ''' <summary>
    ''' Validates the filter dates, and only when both pass saves the filter and reloads the list
    ''' and detail. An empty date box is allowed and means no bound on that side.
    ''' </summary>
    Private Sub BtnClick()

        ErrFlt.Text = ""
        ErrTxt.Text = ""

        Dim FltPrArm As Boolean

        If Len(DataS.Text.Trim) > 0 And Not CheckDate(DataS) Then
            ErrFlt.Text &= "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If Len(DataPo.Text.Trim) > 0 And Not CheckDate(DataPo) Then
            ErrFlt.Text &= "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If

        ' Any validation message blocks the save, so the session keeps the last valid filter.
        If ErrFlt.Text.Trim.ToString = "" Then
            SaveFltSRF()
            FltPrArm = IsFiltr()
            ' The grid goes back to its first page because the filtered data may have fewer pages.
            grdPS.CurrentPageIndex = 0
            GetListSRF()
            GetDetailSRF()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра! "
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub
    ''' <summary>
    ''' Only the detail is reloaded on paging; the dropdown keeps its selection from view state.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged

        grdPS.CurrentPageIndex = e.NewPageIndex
        GetDetailSRF()

    End Sub

    ''' <summary>
    ''' A different project always opens on the first grid page.
    ''' </summary>
    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged

        grdPS.CurrentPageIndex = 0
        GetDetailSRF()

    End Sub

    Private Sub BtAddPro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddPro.Click

        ' Opens the edit page in new-project mode; passing True ends the response here.
        Response.Redirect("SRFProEdit.aspx?NewProject=1", True)

    End Sub

    Private Sub BtAddSpr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddSpr.Click

        ' Opens the edit page without a document number or new-project flag.
        Response.Redirect("SRFProEdit.aspx", True)

    End Sub

    ''' <summary>
    ''' ErrTxt is cleared first, so the messages DeletePro builds start from empty.
    ''' </summary>
    Private Sub BtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDelete.Click

        ErrTxt.Text = ""
        ' Deletion needs the posted Priz_Delete value to be "1"; otherwise the click only clears
        ' the message.
        If Request("Priz_Delete") = "1" Then
            DeletePro()
        End If

    End Sub

    ''' <summary>
    ''' Submits the selected project and then refreshes. GetDetailSRF overwrites ErrTxt on success,
    ''' so ProjectToBank's error text is saved first and put back in front afterwards.
    ''' </summary>
    Private Sub BtEndVvod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtEndVvod.Click

        ' Under late binding this also skips an empty-string id, not only a missing one.
        If Not Session("SprRFPro_ID") = Nothing Then
            ErrTxt.Text = ""
            ProjectToBank()
            Dim ErrToBank As String = ErrTxt.Text
            GetListSRF()
            GetDetailSRF()
            ' Both statements after Then belong to the single-line If, so the red style is applied
            ' only when the submission raised an error.
            If ErrToBank <> "" Then ErrTxt.Text = ErrToBank & ErrTxt.Text : ErrTxt.CssClass = "TextRed"
        End If

    End Sub
End Class
