' Shows, for the PS chosen in the session, a list of certificate projects and the supporting
' documents of the selected project in a grid, with that project's status, remarks and operator
' details. Each data method builds its own connection and stored-procedure command in the shared
' con1/cmd1 fields and disposes them in its Finally block. GetAllPS fills the PS lists, GetListSPD
' fills the project list, and GetDetailSPD then reads that list's selected value, so they must run
' in that order. Filter values, the selected PS and the selected project are kept in session keys,
' and every handler reloads from them.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Public Class SPDPro
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' con1 and cmd1 are replaced by every data method. DeletePro reads its output parameter before
    ''' calling the loaders, because the loaders overwrite these fields.
    ''' </summary>
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Txt As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Reloaded from the "DBconn" application setting at the start of each data method, so no
    ''' method depends on another having set it.
    ''' </summary>
    Protected conn_str As String
    Protected WithEvents lbListSPD As System.Web.UI.WebControls.Label
    Protected WithEvents lbListPS As System.Web.UI.WebControls.Label
    Protected WithEvents HLDetailSPD As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListSPD As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HLDetailPS As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListPS As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Bound to the same table as DDListPS but showing N_PS, so item positions match row for row.
    ''' DDListPS_SelectedIndexChanged copies the index across to read the N_PS text.
    ''' </summary>
    Protected WithEvents DDListPSHide As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' grdPS_ItemDataBound reads cells 1, 10 and 11 by position, so reordering the grid's columns
    ''' in markup changes what those reads see.
    ''' </summary>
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
    Protected WithEvents DDStatusPro As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents LblZamech As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusOper As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusDate As System.Web.UI.WebControls.Label
    Protected WithEvents LblNewNSpr As System.Web.UI.WebControls.Label
    Protected WithEvents tblStatusPro As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents LblStatusOperDol As System.Web.UI.WebControls.Label
    Protected WithEvents BtAddPro As System.Web.UI.WebControls.Button
    Protected WithEvents BtAddSpr As System.Web.UI.WebControls.Button
    Protected WithEvents BtEndVvod As System.Web.UI.WebControls.Button
    Protected WithEvents txtHit As System.Web.UI.WebControls.Label
    Protected WithEvents BtDelete As System.Web.UI.WebControls.Button
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Код, автоматически создаваемый конструктором форм Web Forms "

    'Вызов, требуемый конструктору форм Web Forms.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Объявление заполнителя, требуемое конструктору форм Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Для поддержки конструктора форм Web необходим следующий метод
        'Не изменяйте его содержимое в редакторе кода.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Runs on every request: it blocks caching, checks the session, and only on the first load
    ''' fills the lists and restores the filter controls from session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These headers together make the browser re-request the page rather than show a cached
        ' copy after a delete or status change.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        ' Passing True ends the response, so nothing below runs for an expired session.
        If Session("NAMER") Is Nothing Then Response.Redirect("EndSession.aspx", True)
        Session("ActPage") = "SPDPro.aspx"

        ' Without a selected PS nothing can be queried, because every procedure here takes @PS_ID,
        ' so the lists and the filter are hidden and a link to the PS page is shown instead.
        If Session("PS_ID") Is Nothing Then
            TblListSPD.Visible = False
            ErrTxt.Text = "Необходимо выбрать Паспорт сделки! &nbsp;&nbsp;&nbsp;<i><a href='PS.aspx'><u>Перейти к списку ПС</u></a></i>"
            ErrTxt.CssClass = "TextRedN"
            pTxt.Visible = False
            pFlt.Visible = False
        Else
            ' Called on every load, postbacks included, because it rewrites the Txt label and adds
            ' the "filter on" note when a filter value is set.
            Dim fltr As Boolean = IsFiltr()
            ' On postbacks the controls keep their posted state, and the event handlers do their
            ' own reloading.
            If Not IsPostBack Then
                lbListPS.Text = "Список ПС"
                lbListSPD.Text = "Список проектов справок"
                ' Order matters: GetDetailSPD uses DDListSPD.SelectedValue, which GetListSPD has
                ' just bound.
                GetAllPS()
                GetListSPD()
                GetDetailSPD()
                ' The four FltSPDPro* session keys are read with ToString and Trim, so they must
                ' hold strings before this page loads. SaveFltSPD writes all four.
                DataS.Text = Session("FltSPDProDataS").ToString()
                DataPo.Text = Session("FltSPDProDataPo").ToString()
                If Session("FltSPDProStatus").trim.ToString = "" Then
                    DDStatusPro.SelectedIndex = 0
                Else
                    ' Selects the status item whose value equals the stored code.
                    DDStatusPro.SelectedIndex = DDStatusPro.Items.IndexOf(DDStatusPro.Items.FindByValue(Session("FltSPDProStatus").trim.ToString))
                End If
                ' Any stored value other than exactly "ASC" checks DESC, so descending is the
                ' fallback.
                If Session("FltSPDProSortDir").ToString = "ASC" Then
                    ASC.Checked = True
                    DESC.Checked = False
                Else
                    ASC.Checked = False
                    DESC.Checked = True
                End If
            End If
        End If
        ' The server handler BtDelete_Click deletes only when the posted Priz_Delete value is "1".
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"

    End Sub
    ''' <summary>
    ''' Loads the PS list for the user's bank and resident (from the session row rUser), binds both
    ''' PS dropdowns from one table, and reselects the session's PS.
    ''' </summary>
    Private Sub GetAllPS()
        Dim mytable_cl As DataTable
        Dim myAdapter_cl As SqlDataAdapter
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_PS_SPR_CONFIRM_PROJECT" ' Имя хранимой процедуры
        cmd1.Connection = con1
        ' The id is passed as a string. The Int parameter type makes the provider convert it when
        ' the command runs.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        myAdapter_cl = New SqlDataAdapter(cmd1)
        mytable_cl = New DataTable
        Try
            ' Fill opens and closes the connection itself, so no explicit Open is needed here.
            myAdapter_cl.Fill(mytable_cl)
            ' With no PS rows, both the label and the dropdown are hidden, and the error label
            ' explains why.
            If mytable_cl.Rows.Count <= 0 Then
                ErrTxt.Text = "Не найдено Паспортов сделок!"
                ErrTxt.CssClass = "TextRed"
                lbListPS.Visible = False
                DDListPS.Visible = False
            Else
                lbListPS.Visible = True
                ' The label is set whole, so a reload after a delete does not add a second count.
                lbListPS.Text = "Список ПС (" + mytable_cl.Rows.Count.ToString + ")"
                DDListPS.Visible = True
                Me.DDListPS.DataValueField = "PS_ID"
                Me.DDListPS.DataTextField = "PRIZ"
                Me.DDListPS.DataSource = mytable_cl
                Me.DDListPS.DataBind()
                Me.DDListPSHide.DataValueField = "N_PS"
                Me.DDListPSHide.DataTextField = "N_PS"
                Me.DDListPSHide.DataSource = mytable_cl
                Me.DDListPSHide.DataBind()
                If Not Session("PS_ID") Is Nothing Then
                    ' Keeps the dropdown on the PS already chosen in the session, so a reload (for
                    ' example after a delete) does not jump to the first PS.
                    DDListPS.SelectedIndex = DDListPS.Items.IndexOf(DDListPS.Items.FindByValue(Session("PS_ID").trim.ToString))
                Else
                    DDListPS.SelectedIndex = 0
                End If
            End If
        Catch myException As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = myException.Message.ToString + "<BR>"
        Finally
            ' Runs on success and on failure alike. An exception only sets ErrTxt, so the page
            ' still renders.
            myAdapter_cl.Dispose()
            mytable_cl.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the projects of the session's PS, applying the saved filter, and keeps
    ''' Session("SprPDPro_ID") equal to the dropdown's selection.
    ''' </summary>
    Private Sub GetListSPD()
        Dim myAdapter_cl As SqlDataAdapter
        Dim mytable_cl As DataTable
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_CONFIRM_PROJECT"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))

        ' Filter dates are stored as six-digit day-month-year text (ddMMyy). BtnClick validates
        ' them with CheckDate before saving, so ParseExact is expected to succeed here.
        Dim dt As Date
        ' An empty date bound is left out of the parameter list entirely rather than sent as null.
        If Not Session("FltSPDProDataS").ToString = "" Then
            dt = Date.ParseExact(Session("FltSPDProDataS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_INSERT_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_INSERT_BEG", DataRowVersion.Current, dt))
        End If
        If Not Session("FltSPDProDataPo").ToString = "" Then
            dt = Date.ParseExact(Session("FltSPDProDataPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlParameter("@D_INSERT_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_INSERT_END", DataRowVersion.Current, dt))
        End If
        ' The status is tested trimmed but sent as stored. The parameter is Char(2), which fits
        ' the two-letter codes.
        If Not Session("FltSPDProStatus").trim.ToString = "" Then
            cmd1.Parameters.Add(New SqlParameter("@STATUS", SqlDbType.Char, 2, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "STATUS", DataRowVersion.Current, Session("FltSPDProStatus").ToString))
        End If
        ' Always sent, as "ASC" or "DESC" from SaveFltSPD.
        cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SORT_DIRECTION", DataRowVersion.Current, Session("FltSPDProSortDir").ToString))

        myAdapter_cl = New SqlDataAdapter(cmd1)
        mytable_cl = New DataTable
        Try
            myAdapter_cl.Fill(mytable_cl)
            lbListSPD.Text = "Список проектов справок (" + mytable_cl.Rows.Count.ToString + ")"
            Me.DDListSPD.DataValueField = "SPR_ID_PROJECT"
            Me.DDListSPD.DataTextField = "NAME_SPR"
            Me.DDListSPD.DataSource = mytable_cl
            Me.DDListSPD.DataBind()
            ' A new project list can have fewer documents, so the grid goes back to its first
            ' page.
            grdPS.CurrentPageIndex = 0
            If mytable_cl.Rows.Count <= 0 Then
                ' Clearing the id here, together with the now-empty dropdown, makes GetDetailSPD
                ' take its "no data" branch.
                Session("SprPDPro_ID") = Nothing
            Else
                ' With no remembered project, the first one in the list is selected.
                If Session("SprPDPro_ID") = Nothing Then
                    DDListSPD.SelectedIndex = 0
                Else
                    DDListSPD.SelectedIndex = DDListSPD.Items.IndexOf(DDListSPD.Items.FindByValue(Session("SprPDPro_ID").trim.ToString))
                End If
                ' Writes back what the dropdown actually selected, so the session and the control
                ' agree even when the remembered id is no longer in the list.
                Session("SprPDPro_ID") = DDListSPD.SelectedValue.ToString
            End If

        Catch myException As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = myException.Message.ToString + "<BR>"
        Finally
            myAdapter_cl.Dispose()
            mytable_cl.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the documents of the selected project, fills the grid, and sets the status panel and
    ''' the add, end-entry and delete buttons from the first row.
    ''' </summary>
    Private Sub GetDetailSPD()
        Dim mytable_cl As DataTable
        Dim myAdapter_cl As SqlDataAdapter
        ' A blank selection (empty project list) skips the query and goes to the Else branch,
        ' which hides and disables everything.
        If DDListSPD.SelectedValue.Trim.ToString <> "" Then
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_SELECT"
            cmd1.Connection = con1
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", DataRowVersion.Current, DDListSPD.SelectedValue.Trim.ToString))
            myAdapter_cl = New SqlDataAdapter(cmd1)
            mytable_cl = New DataTable
            Try
                myAdapter_cl.Fill(mytable_cl)
                ' The project exists in the list but returns no documents, so the grid and status
                ' panel are hidden and the session id is cleared.
                If mytable_cl.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущему проекту справки данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                    grdPS.Visible = False
                    txtHit.Visible = False
                    tblStatusPro.Visible = False
                    Session("SprPDPro_ID") = Nothing
                    BtAddSpr.Visible = False
                    BtEndVvod.Visible = False
                    HLDetailSPD.Enabled = False
                    DDListSPD.Enabled = True
                Else
                    ErrTxt.Text = "Найдено всего подтверждающих документов по текущему проекту справки: " + mytable_cl.Rows.Count.ToString
                    ErrTxt.CssClass = "TextB"
                    txtHit.Text = "*Документы, имеющие особые отметки операциониста, выделены жирным шрифтом"
                    txtHit.CssClass = "TextN"
                    grdPS.DataSource = mytable_cl
                    grdPS.DataBind()
                    grdPS.Visible = True
                    ' May be switched off again below when the project has no remarks.
                    txtHit.Visible = True
                    DDListSPD.Enabled = True
                    HLDetailSPD.Enabled = True
                    tblStatusPro.Visible = True
                    Session("SprPDPro_ID") = DDListSPD.SelectedValue.ToString
                    ' Set before the Select Case so that a status code matching no Case keeps this
                    ' error text and class.
                    LblStatus.Text = "Ошибка статуса!"
                    LblStatus.CssClass = "TextRed"
                    ' Only the first row's status is read. WF and WS are the only codes that show
                    ' BtEndVvod. F, S and N show add and delete without it. A hides all three
                    ' buttons.
                    Select Case mytable_cl.Rows(0)("STATUS").ToString.Trim
                        Case "WF"
                            LblStatus.Text = "В РАБОТЕ (первичный)"
                            LblStatus.CssClass = "TextGray"
                            BtAddSpr.Visible = True
                            BtEndVvod.Visible = True
                            BtDelete.Visible = True
                            tblStatusPro.Attributes.Add("title", "Проект НЕ ДОСТУПЕН операционисту банка")
                        Case "WS"
                            LblStatus.Text = "В РАБОТЕ (повторный)"
                            LblStatus.CssClass = "TextGray"
                            BtAddSpr.Visible = True
                            BtEndVvod.Visible = True
                            BtDelete.Visible = True
                            tblStatusPro.Attributes.Add("title", "Проект НЕ ДОСТУПЕН операционисту банка")
                        Case "F"
                            LblStatus.Text = "ПЕРВИЧНЫЙ"
                            LblStatus.CssClass = "TextB"
                            BtAddSpr.Visible = True
                            BtEndVvod.Visible = False
                            BtDelete.Visible = True
                            tblStatusPro.Attributes.Add("title", "Проект доступен операционисту банка")
                        Case "S"
                            LblStatus.Text = "ПОВТОРНЫЙ"
                            LblStatus.CssClass = "TextB"
                            BtAddSpr.Visible = True
                            BtEndVvod.Visible = False
                            BtDelete.Visible = True
                            tblStatusPro.Attributes.Add("title", "Проект доступен операционисту банка")
                        Case "N"
                            LblStatus.Text = "ОТКЛОНЁН"
                            LblStatus.CssClass = "TextRed"
                            BtAddSpr.Visible = True
                            BtEndVvod.Visible = False
                            BtDelete.Visible = True
                            tblStatusPro.Attributes.Add("title", "Проект был рассмотрен операционистом банка")
                        Case "A"
                            LblStatus.Text = "ПРИНЯТ"
                            LblStatus.CssClass = "TextGreen"
                            BtAddSpr.Visible = False
                            BtEndVvod.Visible = False
                            BtDelete.Visible = False
                            tblStatusPro.Attributes.Add("title", "Проект был рассмотрен операционистом банка")
                    End Select

                    ' "N" means no remarks, so the hint about bold rows is hidden. Any other value
                    ' shows it.
                    If mytable_cl.Rows(0)("PRIZ_ZAMECH").ToString = "N" Then
                        LblZamech.Text = "нет"
                        txtHit.Visible = False
                    Else
                        LblZamech.Text = "<b>есть</b>"
                        txtHit.Visible = True
                    End If
                    LblStatusOper.Text = mytable_cl.Rows(0)("UPOLNOMB_FIO").ToString
                    LblStatusOperDol.Text = mytable_cl.Rows(0)("UPOLNOMB_DOL").ToString
                    ' A DBNull date is shown as empty. Converting it would throw.
                    If Not mytable_cl.Rows(0)("UPOLNOMB_DATE") Is System.DBNull.Value Then
                        ' Goes through the value's string form, then is formatted as
                        ' day.month.year with a 24-hour time.
                        LblStatusDate.Text = Convert.ToDateTime(mytable_cl.Rows(0)("UPOLNOMB_DATE").ToString).ToString("dd.MM.yyyy H:mm:ss")
                    Else
                        LblStatusDate.Text = ""
                    End If
                    LblNewNSpr.Text = mytable_cl.Rows(0)("NAME_SPR_REAL").ToString
                End If

            Catch myException As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = myException.Message.ToString + "<BR>"
            Finally
                myAdapter_cl.Dispose()
                mytable_cl.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else
            ' Nothing is selectable, so the dropdown and detail link are disabled and every action
            ' button is hidden.
            DDListSPD.Enabled = False
            HLDetailSPD.Enabled = False
            tblStatusPro.Visible = False
            BtAddSpr.Visible = False
            BtEndVvod.Visible = False
            BtDelete.Visible = False
            txtHit.Visible = False
            ErrTxt.Text = "Данных не найдено!"
            ErrTxt.CssClass = "TextRedN"
            ' Binding Nothing empties the grid that was left from a previous selection.
            grdPS.DataSource = Nothing
            grdPS.DataBind()
            Session("SprPDPro_ID") = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Deletes the project in Session("SprPDPro_ID") and reloads all three lists. With no project
    ''' in session, it only reloads.
    ''' </summary>
    Private Sub DeletePro()
        If Session("SprPDPro_ID") Is Nothing Then
            GetListSPD()
            GetDetailSPD()
        Else
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlConnection(conn_str)
            cmd1 = New SqlCommand
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_DELETE" ' Имя хранимой процедуры
            cmd1.Connection = con1
            cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString)) 'Код банка-респондента
            cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString)) 'Код резидента
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString)) ' Код паспорта сделки
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprPDPro_ID").ToString)) ' Код проекта справки на заданном ПС
            cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, CType(0, Byte), CType(0, Byte), "RC", DataRowVersion.Current, Nothing)) ' - возвращаемый параметр, если = 0 - проект был удалён в БД
            Try
                ' ExecuteNonQuery needs an open connection. Unlike Fill, it does not open one
                ' itself.
                con1.Open()
                cmd1.ExecuteNonQuery()
                con1.Close()
                ' @RC is read right away, because GetAllPS, GetListSPD and GetDetailSPD each
                ' replace cmd1.
                If cmd1.Parameters("@RC").Value = 0 Then
                    ' Clearing the id makes GetListSPD fall back to the first remaining project.
                    Session("SprPDPro_ID") = Nothing
                    ' GetAllPS is run again so the PS list and its count reflect the change.
                    GetAllPS()
                    GetListSPD()
                    GetDetailSPD()
                    ' The outcome message is put in front of whatever the reloads wrote to ErrTxt,
                    ' so both are shown.
                    ErrTxt.Text = "<SPAN class=TextRedB>Проект справки был успешно удалён из базы данных.</SPAN><br>" + ErrTxt.Text.ToString
                    ErrTxt.CssClass = "TextB"
                Else
                    GetAllPS()
                    GetListSPD()
                    GetDetailSPD()
                    ErrTxt.Text = "<SPAN class=TextRedB>Ошибка! Невозможно удалить проект.</SPAN><br>" + ErrTxt.Text.ToString
                    ErrTxt.CssClass = "TextB"
                End If
            Catch myException As Exception
                ' Appended rather than assigned, so messages already in ErrTxt stay visible.
                ErrTxt.Text += myException.Message.ToString + "<BR>"
                ErrTxt.CssClass = "TextRed"
            Finally
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs W3_SPR_CONFIRM_PROJECT_TO_BANK for the session's PS and project. It returns nothing,
    ''' and on failure it leaves the exception text in ErrTxt for BtEndVvod_Click to pick up.
    ''' </summary>
    Private Sub ProjectToBank()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_TO_BANK" ' Имя хранимой процедуры
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString)) 'Код банка-респондента
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString)) 'Код резидента
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString)) ' Код паспорта сделки
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprPDPro_ID").ToString)) ' Код проекта справки на заданном ПС
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
        Catch myException As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = myException.Message.ToString + "<BR>"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the filter prompt in Txt on each call and returns True when any date or status
    ''' filter is set. Sort direction alone does not count.
    ''' </summary>
    Private Function IsFiltr() As Boolean
        Txt.Text = "Для отбора списка Проектов справок о подтверждающих документах воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"
        ' Or, not OrElse, so all three session values are read. Each must therefore be a string.
        If Not Session("FltSPDProDataS").trim.ToString = "" Or _
            Not Session("FltSPDProDataPo").trim.ToString = "" Or _
            Not Session("FltSPDProStatus").trim.ToString = "" Then
            Txt.Text += "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' GetListSPD reads the filter from session, not from the controls, so this must run before it
    ''' for new values to take effect.
    ''' </summary>
    Private Sub SaveFltSPD()
        Session("FltSPDProDataS") = DataS.Text.Trim.ToString
        Session("FltSPDProDataPo") = DataPo.Text.Trim.ToString
        Session("FltSPDProStatus") = DDStatusPro.SelectedValue.ToString
        If ASC.Checked = True Then
            Session("FltSPDProSortDir") = "ASC"
        Else
            Session("FltSPDProSortDir") = "DESC"
        End If
    End Sub

    ''' <summary>
    ''' Reads Text late-bound, so it accepts any control with a Text property. A Nothing provider
    ''' means the current culture, and any parse failure returns False.
    ''' </summary>
    Public Function CheckDate(ByVal txt As Object) As Boolean
        Dim s As String = Trim(txt.text)
        Try
            Dim dt As Date = Date.ParseExact(s, "ddMMyy", Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the index into the hidden list to get the PS number, stores the new PS, and clears
    ''' both project ids so the new PS opens on its first project.
    ''' </summary>
    Private Sub DDListPS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListPS.SelectedIndexChanged
        DDListPSHide.SelectedIndex = DDListPS.SelectedIndex
        Session("N_PS") = DDListPSHide.SelectedItem.Text.ToString
        Session("PS_ID") = DDListPS.SelectedValue.ToString
        Session("SprPD_ID") = Nothing
        Session("SprPDPro_ID") = Nothing
        GetListSPD()
        GetDetailSPD()
    End Sub
    ''' <summary>
    ''' Only the details are reloaded, and GetDetailSPD stores the newly selected id in the session.
    ''' </summary>
    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged
        grdPS.CurrentPageIndex = 0
        GetDetailSPD()
    End Sub

    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        BtnClick()
    End Sub
    ''' <summary>
    ''' Checks both dates and collects every message before deciding. Only input with no errors is
    ''' saved to session and used to reload.
    ''' </summary>
    Private Sub BtnClick()
        ErrFlt.Text = ""
        ErrTxt.Text = ""
        ' An empty field is allowed and means "no bound". Only non-empty text must parse as
        ' ddMMyy.
        If (Len(DataS.Text.Trim) > 0) And (Not CheckDate(DataS)) Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If (Len(DataPo.Text.Trim) > 0) And (Not CheckDate(DataPo)) Then
            ErrFlt.Text += "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If
        If ErrFlt.Text.Trim.ToString = "" Then
            SaveFltSPD()
            ' Refreshes Txt so the "filter on" note matches the newly saved values.
            Dim fltr As Boolean = IsFiltr()
            grdPS.CurrentPageIndex = 0
            GetListSPD()
            GetDetailSPD()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub
    ''' <summary>
    ''' A DataGrid needs its data source rebound after the page index changes, so GetDetailSPD
    ''' re-queries.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        grdPS.CurrentPageIndex = e.NewPageIndex
        GetDetailSPD()
    End Sub
    ''' <summary>
    ''' For each data row, cell 11 holds the operator remark (bold row plus tooltip), cell 10 a
    ''' status, and cell 1 the NPP passed to the editor.
    ''' </summary>
    Private Sub grdPS_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdPS.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
            Case ListItemType.Header
            Case ListItemType.Pager
            Case Else
                ' An empty bound cell renders as "&nbsp;", not "", so that is the value that means
                ' no remark.
                If e.Item.Cells.Item(11).Text = "&nbsp;" Then
                    e.Item.Font.Bold = False
                Else
                    e.Item.ToolTip = "Отметка операциониста: '' " + e.Item.Cells.Item(11).Text.Trim.ToString + " ''"
                    e.Item.Font.Bold = True
                End If

                ' Status "A" shows a view icon and tooltip, and every other value shows an edit
                ' icon. Both branches link to the same SPDProEdit URL.
                If e.Item.Cells.Item(10).Text.Trim.ToString = "A" Then
                    e.Item.Cells.Item(0).ToolTip = "Просмотр документа проекта справки"
                    CType(e.Item.Cells.Item(0).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/Detail2.gif"
                    CType(e.Item.Cells.Item(0).FindControl("HLDetail"), HyperLink).NavigateUrl = "SPDProEdit.aspx?NPP=" + e.Item.Cells.Item(1).Text.ToString
                Else
                    e.Item.Cells.Item(0).ToolTip = "Редактирование документа проекта справки"
                    CType(e.Item.Cells.Item(0).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/Edit3.gif"
                    CType(e.Item.Cells.Item(0).FindControl("HLDetail"), HyperLink).NavigateUrl = "SPDProEdit.aspx?NPP=" + e.Item.Cells.Item(1).Text.ToString
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sends the selected project, then reloads. With no project in session it does nothing.
    ''' </summary>
    Private Sub BtEndVvod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtEndVvod.Click
        If Not Session("SprPDPro_ID") = Nothing Then
            ' Cleared first so that ErrToBank captures only what ProjectToBank wrote.
            ErrTxt.Text = ""
            ProjectToBank()
            ' Saved because GetListSPD and GetDetailSPD overwrite ErrTxt.
            Dim ErrToBank As String = ErrTxt.Text
            GetListSPD()
            GetDetailSPD()
            ' In a single-line If, both statements after Then run only when there was an error,
            ' which is then put in front of the reload messages.
            If ErrToBank <> "" Then ErrTxt.Text = ErrToBank & ErrTxt.Text : ErrTxt.CssClass = "TextRed"
        End If
    End Sub
    Private Sub BtAddPro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddPro.Click
        ' The NewProject=1 query value separates this from BtAddSpr_Click, which opens the same
        ' editor without it.
        Response.Redirect("SPDProEdit.aspx?NewProject=1", True)
    End Sub
    Private Sub BtAddSpr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddSpr.Click
        Response.Redirect("SPDProEdit.aspx", True)
    End Sub
    Private Sub BtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        ErrTxt.Text = ""
        ' A delete happens only when the posted Priz_Delete field is "1". Any other value leaves
        ' the page unchanged apart from the cleared message.
        If Request("Priz_Delete") = "1" Then
            DeletePro()
        End If
    End Sub
End Class
