' Lists a resident's currency-operation certificate projects and shows the operations of the
' selected one, with a date, status and sort-direction filter kept in session. Page_Load checks
' the session, then calls GetListSVO to fill the project dropdown, then GetDetailSVO to fill the
' grid and status panel. GetListSVO must come first because GetDetailSVO reads the dropdown's
' selected value. The filter, delete and send-to-bank actions rerun both methods in that order,
' while page and selection changes rerun only GetDetailSVO. The FltSVOPro* session keys carry the
' filter between requests, and SprVOPro_ID carries the chosen project id that DeletePro and
' ProjectToBank pass to their stored procedures.
Imports System.Web.UI.WebControls

Public Class SVOPro
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Rebuilt from the DBconn app setting at the start of each database method, so it holds
    ''' nothing between requests.
    ''' </summary>
    Protected conn_str As String

    ''' <summary>
    ''' Shared by every database method on the page. Each method replaces these with new objects and
    ''' disposes them in its Finally block, so they are only usable inside the call that created
    ''' them.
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
    Protected WithEvents BtAddPro As System.Web.UI.WebControls.Button
    Protected WithEvents BtAddSpr As System.Web.UI.WebControls.Button
    Protected WithEvents BtDelete As System.Web.UI.WebControls.Button
    Protected WithEvents BtEndVvod As System.Web.UI.WebControls.Button
    Protected WithEvents lbListPS As System.Web.UI.WebControls.Label
    Protected WithEvents HLDetailPS As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DDListPS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents LblZamech As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusOper As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusOperDol As System.Web.UI.WebControls.Label
    Protected WithEvents LblStatusDate As System.Web.UI.WebControls.Label
    Protected WithEvents LblNewNSpr As System.Web.UI.WebControls.Label
    Protected WithEvents tblStatusPro As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtHit As System.Web.UI.WebControls.Label
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Код, созданный конструктором Web-форм "

    'Этот вызов является обязательным для конструктора Web-форм.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    'ПРИМЕЧАНИЕ. Следующая процедура является обязательной для конструктора Web-форм.
    'Ее можно изменять с помощью конструктора Web-форм. Не изменяйте ее с помощью редактора кода.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'КОДИРОВАТЬ: Пользовательский код инициализации страницы
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Expiry in the past and no-cache headers make browsers and proxies fetch the page again,
        ' so a back or refresh shows current project state instead of a cached copy.
        Response.Expires = 0 '// Prevent caching at the proxy server
        Response.ExpiresAbsolute = DateAdd("d", -1, Now())
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' Without the NAMER key the session is treated as ended. Redirect with True ends the
        ' response, so nothing below runs.
        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If
        Session("ActPage") = "SVOPro.aspx"
        Dim IsF As Boolean
        ' Runs on every request, postbacks included, because it rewrites the Txt hint. The
        ' returned flag is not used here.
        IsF = IsFiltr() '// Активация Фильтра (или нет)

        ' Only the first load fills data here; on postbacks the event handlers do their own
        ' reloads, and control state comes back from view state.
        If Not IsPostBack Then
            '// Первоначальная загрузка страницы

            lbListSPD.Text = "Список проектов справок"

            ' GetListSVO binds DDListSPD and selects the remembered project; GetDetailSVO then
            ' loads that selection, so swapping these calls would show the wrong or no project.
            GetListSVO()
            GetDetailSVO()


            ' These filter keys must already be in session; ToString on a missing key throws. They
            ' hold the last values saved by SaveFltSVO.
            DataS.Text = Session("FltSVOProDataS").ToString()
            DataPo.Text = Session("FltSVOProDataPo").ToString()

            ' An empty status filter picks the first item. Otherwise the item with the matching
            ' value is chosen; if none matches, FindByValue gives Nothing and IndexOf returns -1.
            If Session("FltSVOProStatus").trim.ToString = "" Then
                DDStatusPro.SelectedIndex = 0
            Else
                DDStatusPro.SelectedIndex = DDStatusPro.Items.IndexOf(DDStatusPro.Items.FindByValue(Session("FltSVOProStatus").trim.ToString))
            End If
            ' Any stored value other than exactly "ASC" checks DESC, which matches SaveFltSVO
            ' storing only "ASC" or "DESC".
            If Session("FltSVOProSortDir").ToString = "ASC" Then
                ASC.Checked = True
                DESC.Checked = False
            Else
                ASC.Checked = False
                DESC.Checked = True
            End If
        End If
        ' Attached on every request, postbacks included, so the button always runs the page script
        ' Delete_Click before it posts back.
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"
    End Sub

    ''' <summary>
    ''' Calls W3_LIST_SPR_VAL_OPR_PROJECT for the user's bank and resident, adds the date and status
    ''' parameters only when the filter holds them, binds the result to DDListSPD, and picks the
    ''' selected item. Session("rUser") must expose BANK_ID and RESIDENT_ID items.
    ''' </summary>
    Private Sub GetListSVO() '// Грузим список проектов справок
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlClient.SqlConnection(conn_str)
        cmd1 = New SqlClient.SqlCommand()
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_SPR_VAL_OPR_PROJECT"
        cmd1.Connection = con1
        ' The ids arrive as strings from the session user record, and the Int parameter type makes
        ' ADO.NET convert them when the command runs.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        '// Новый параметр, касающийся  фильтра (период представления)
        If Session("FltSVOProDataS").ToString <> "" Then
            '//текущая настройка фильра
            Dim dDate As Date = Date.ParseExact(Session("FltSVOProDataS").ToString(), "ddMMyy", Nothing)
            ' The date arrives as ddMMyy text, two digits each for day, month and year with no
            ' separators, parsed with the current culture. When a bound is blank the parameter is
            ' left out entirely.
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_INSERT_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_INSERT_BEG", DataRowVersion.Current, dDate))
        End If

        If Session("FltSVOProDataPo").ToString <> "" Then
            Dim dDate As Date = Date.ParseExact(Session("FltSVOProDataPo").ToString(), "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_INSERT_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_INSERT_END", DataRowVersion.Current, dDate))
        End If
        ' The status goes as Char(2), which fits the two-letter codes such as WF and WS that
        ' GetDetailSVO decodes.
        If Session("FltSVOProStatus").trim.ToString <> "" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@STATUS", SqlDbType.Char, 2, ParameterDirection.Input, True, 0, 0, "STATUS", DataRowVersion.Current, Session("FltSVOProStatus").ToString))
        End If

        ' Sort direction is always sent. Char(4) holds both "ASC" and "DESC".
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SORT_DIRECTION", SqlDbType.Char, 4, ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION", DataRowVersion.Current, Session("FltSVOProSortDir").ToString))

        Dim da As New SqlClient.SqlDataAdapter(cmd1)
        Dim dt As New DataTable
        Try
            ' Fill opens and closes a closed connection by itself, so no explicit Open is needed
            ' here.
            da.Fill(dt)
            lbListSPD.Text = "Список проектов справок (" + dt.Rows.Count.ToString() + ")"

            DDListSPD.DataValueField = "SPR_ID_PROJECT"
            DDListSPD.DataTextField = "NAME_SPR"
            DDListSPD.DataSource = dt
            DDListSPD.DataBind()
            ' A new project list resets the grid to its first page, so a page index left over from
            ' an earlier project is not reused.
            grdPS.CurrentPageIndex = 0


            ' With no rows the remembered project is cleared and the method leaves. The Finally
            ' block still runs, and with DDListSPD empty, GetDetailSVO takes its no-data branch.
            If dt.Rows.Count <= 0 Then
                Session("SprVOPro_ID") = Nothing
                Exit Sub
            End If
            '//проверяем наличие значения в сессии. если его нету, то запоминаем первое значение в списке

            If Session("SprVOPro_ID") = Nothing Then
                DDListSPD.SelectedIndex = 0
            Else
                ' If the remembered id is not in the newly filtered list, IndexOf gives -1 and no
                ' matching item is selected.
                DDListSPD.SelectedIndex = DDListSPD.Items.IndexOf(DDListSPD.Items.FindByValue(Session("SprVOPro_ID").trim.ToString))
            End If
            ' The effective selection is written back so that the session and the dropdown agree
            ' for DeletePro and ProjectToBank.
            Session("SprVOPro_ID") = DDListSPD.SelectedValue.ToString()

            Exit Sub
        Catch ex As Exception
            ' A failure shows the exception message in ErrTxt instead of propagating, so the page
            ' still renders.
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ex.Message.ToString + "<BR>"
        Finally
            ' The con1 and cmd1 fields are disposed here as well, so they must not be reused after
            ' this method returns.
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the operations of the project selected in DDListSPD through
    ''' W3_SPR_VAL_OPR_PROJECT_SELECT and binds them to grdPS. The project-level fields (STATUS,
    ''' PRIZ_ZAMECH, UPOLNOMB_*, NAME_SPR_REAL) are read only from the first row.
    ''' </summary>
    Private Sub GetDetailSVO() '// загрузка грида валютных операций (для справок ППВО)
        ' SelectedValue is empty when the list has no items, and then the Else branch hides every
        ' action instead of querying.
        If DDListSPD.SelectedValue.Trim.ToString <> "" Then '//если список СПД вернул значение, запускаем поиск
            conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
            con1 = New SqlClient.SqlConnection(conn_str)
            cmd1 = New SqlClient.SqlCommand()
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_SELECT"
            cmd1.Connection = con1
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, DDListSPD.SelectedValue.Trim.ToString))
            Dim da As New SqlClient.SqlDataAdapter(cmd1)
            Dim dt As New DataTable
            Try
                da.Fill(dt)
                ' A project without operations hides the grid, status panel and add and send
                ' buttons, and drops the remembered id.
                If dt.Rows.Count <= 0 Then
                    ErrTxt.Text = "По текущему проекту справки данных не найдено!"
                    ErrTxt.CssClass = "TextRedN"
                    grdPS.Visible = False
                    txtHit.Visible = False
                    tblStatusPro.Visible = False
                    Session("SprVOPro_ID") = Nothing
                    BtAddSpr.Visible = False
                    BtEndVvod.Visible = False
                    HLDetailSPD.Enabled = False
                    DDListSPD.Enabled = True
                Else
                    ErrTxt.Text = "Найдено всего валютных операций по текущему проекту справки: " + dt.Rows.Count.ToString()
                    ErrTxt.CssClass = "TextB"
                    txtHit.Text = "*Документы, имеющие особые отметки операциониста, выделены жирным шрифтом"
                    txtHit.CssClass = "TextN"

                    ' The whole table is bound each time; grdPS.CurrentPageIndex, set by the
                    ' callers, decides which page is shown.
                    grdPS.DataSource = dt
                    grdPS.DataBind()
                    grdPS.Visible = True
                    txtHit.Visible = True

                    DDListSPD.Enabled = True
                    HLDetailSPD.Enabled = True
                    tblStatusPro.Visible = True
                    Session("SprVOPro_ID") = DDListSPD.SelectedValue.ToString()

                    Dim stat As String
                    ' This preset error text stays only when STATUS matches none of the six codes
                    ' tested below.
                    LblStatus.Text = "Ошибка статуса!"
                    LblStatus.CssClass = "TextRed"
                    ' WF and WS, the in-work states, show all three action buttons. F, S and N
                    ' hide only BtEndVvod, and A hides all three, so sending to the bank is
                    ' offered only in WF and WS.
                    stat = dt.Rows(0).Item("STATUS").ToString.Trim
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
                    ' Any PRIZ_ZAMECH value other than "N" counts as having remarks, and then the
                    ' bold-row hint is shown.
                    If (dt.Rows(0).Item("PRIZ_ZAMECH").ToString = "N") Then
                        LblZamech.Text = "нет"
                        txtHit.Visible = False
                    Else
                        LblZamech.Text = "<b>есть</b>"
                        txtHit.Visible = True
                    End If
                    LblStatusOper.Text = dt.Rows(0).Item("UPOLNOMB_FIO").ToString
                    LblStatusOperDol.Text = dt.Rows(0).Item("UPOLNOMB_DOL").ToString
                    ' The DBNull check comes first because converting an empty value would throw.
                    ' Otherwise the value goes through its string form into Convert.ToDateTime.
                    If (dt.Rows(0).Item("UPOLNOMB_DATE") Is System.DBNull.Value) Then
                        LblStatusDate.Text = ""
                    Else
                        ' H gives a 24-hour hour without a leading zero, for example 9:05:00
                        ' rather than 09:05:00.
                        LblStatusDate.Text = Convert.ToDateTime(dt.Rows(0).Item("UPOLNOMB_DATE").ToString).ToString("dd.MM.yyyy H:mm:ss")
                    End If
                    LblNewNSpr.Text = dt.Rows(0).Item("NAME_SPR_REAL").ToString
                End If
                Exit Sub
            Catch ex As Exception
                ErrTxt.CssClass = "TextRed"
                ErrTxt.Text = ex.Message.ToString + "<BR>"
            Finally
                da.Dispose()
                dt.Dispose()
                con1.Close()
                cmd1.Dispose()
                con1.Dispose()
            End Try
        Else '// если значение в списке пустое, поиск не запускаем
            ' An empty list disables the dropdown itself and binds Nothing, so rows from an
            ' earlier render do not remain.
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
            Session("SprVOPro_ID") = Nothing
        End If
    End Sub

    Private Sub DeletePro() '// удаляет документ проект справки;
        ' With no remembered project there is nothing to delete, so the page only refreshes.
        If Session("SprVOPro_ID") Is Nothing Then '//запуск поиска если в сессии нет номера проекта
            GetListSVO()
            GetDetailSVO()
            Exit Sub
        End If
        '//процедура удаляет выбранный проект справки или возвращает номер ошибки

        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlClient.SqlConnection(conn_str)
        cmd1 = New SqlClient.SqlCommand()
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_DELETE"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprVOPro_ID").ToString))
        ' Output-only parameter, filled by the procedure when ExecuteNonQuery returns.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))

        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
            ' @RC has to be read before GetListSVO runs, because that method replaces and disposes
            ' cmd1.
            If (cmd1.Parameters("@RC").Value = 0) Then
                ' The id is cleared before reloading, so GetListSVO selects the first remaining
                ' project instead of looking for the deleted one.
                Session("SprVOPro_ID") = Nothing
                GetListSVO()
                GetDetailSVO()
                ' The delete message is put first so that the operation count or no-data text
                ' written by GetDetailSVO stays below it.
                ErrTxt.Text = "<SPAN class=TextRedB>Проект справки был успешно удалён из базы данных.</SPAN><br>" + ErrTxt.Text.ToString
                ErrTxt.CssClass = "TextB"
            Else
                '//запуск поиска если не удалось удалить проект справки
                GetListSVO()
                GetDetailSVO()
                ErrTxt.Text = "<SPAN class=TextRedB>Ошибка! Невозможно удалить проект.</SPAN><br>" + ErrTxt.Text.ToString
                ErrTxt.CssClass = "TextB"
            End If

        Catch ex As Exception
            ' An exception appends its message, and the list is not reloaded in this case.
            ErrTxt.Text = ErrTxt.Text + ex.Message.ToString + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub



    ''' <summary>
    ''' Runs W3_SPR_VAL_OPR_PROJECT_TO_BANK for the remembered project. It neither reloads nor
    ''' reports success; only an exception writes to ErrTxt, which BtEndVvod_Click then picks up.
    ''' </summary>
    Private Sub ProjectToBank()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlClient.SqlConnection(conn_str)
        cmd1 = New SqlClient.SqlCommand()
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_TO_BANK"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        ' Calling ToString on a missing SprVOPro_ID would throw, so the caller checks the key
        ' before calling this method.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprVOPro_ID").ToString))

        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()

        Catch ex As Exception
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ex.Message.ToString + "<BR>"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Resets Txt to the filter hint on each call and adds a "filter on" note when either date or
    ''' the status filter is non-empty; sort direction does not count. Or, not OrElse, evaluates all
    ''' three keys, so each one must exist in session.
    ''' </summary>
    Private Function IsFiltr() As Boolean '// Проверка на Фильтр
        Txt.Text = "Для отбора списка Проектов справок о валютных операциях воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A>"
        If (Session("FltSVOProDataS").trim.ToString <> "") Or (Session("FltSVOProDataPo").trim.ToString <> "") Or (Session("FltSVOProStatus").trim.ToString <> "") Then
            Txt.Text += "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            IsFiltr = True
        Else
            IsFiltr = False
        End If
    End Function

    ''' <summary>
    ''' Copies the filter controls into session. It is called only after BtnClick has validated the
    ''' dates, so the stored date strings are empty or parse as ddMMyy, which GetListSVO relies on.
    ''' </summary>
    Private Sub SaveFltSVO() '//saves filters
        Session("FltSVOProDataS") = DataS.Text.Trim.ToString()
        Session("FltSVOProDataPo") = DataPo.Text.Trim.ToString()
        Session("FltSVOProStatus") = DDStatusPro.SelectedValue.ToString()

        If ASC.Checked Then
            Session("FltSVOProSortDir") = "ASC"
        Else
            Session("FltSVOProSortDir") = "DESC"
        End If
    End Sub

    ''' <summary>
    ''' Tells whether the control's trimmed text parses exactly as ddMMyy. The parsed value is
    ''' thrown away. The parameter is untyped and .text is late-bound, so any object with a text
    ''' property can be passed. Text like "5324" fails because each part needs two digits.
    ''' </summary>
    Public Function CheckDate(ByVal txt) As Boolean
        Dim s As String = Trim(txt.text)
        Dim dat As Date
        Try
            dat = System.DateTime.ParseExact(s, "ddMMyy", Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The filter button only delegates to BtnClick.
    ''' </summary>
    Private Sub BtFlt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        BtnClick()
    End Sub

    ''' <summary>
    ''' Validates both dates and collects the messages in ErrFlt. Only when there are none does it
    ''' save the filter, refresh the hint and reload. Invalid input leaves the session filter
    ''' unchanged, so the previous filter stays in effect.
    ''' </summary>
    Private Sub BtnClick() '//applys filters
        ErrFlt.Text = ""
        ErrTxt.Text = ""

        ' And evaluates CheckDate even for an empty box. Its False result does not matter there
        ' because the length test already makes the condition false.
        If Len(DataS.Text.Trim()) > 0 And CheckDate(DataS) = False Then
            ErrFlt.Text = ErrFlt.Text + "Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If Len(DataPo.Text.Trim()) > 0 And CheckDate(DataPo) = False Then
            ErrFlt.Text = ErrFlt.Text + "Ошибка! Дата представления справки ''по'' должна быть по формату ДДММГГ !<br>"
        End If


        If ErrFlt.Text.Trim.ToString = "" Then
            SaveFltSVO()
            Dim IsF As Boolean
            ' Page_Load ran IsFiltr with the old filter values before this handler, so the hint is
            ' rebuilt here from the values just saved.
            IsF = IsFiltr()
            grdPS.CurrentPageIndex = 0
            GetListSVO()
            GetDetailSVO()
        Else
            ErrTxt.Text = "Ошибка при задании значений фильтра!"
            ErrTxt.CssClass = "TextRedN"
        End If
    End Sub

    ''' <summary>
    ''' A page change reloads only the detail grid; the project list and its selection come back
    ''' from view state.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        grdPS.CurrentPageIndex = e.NewPageIndex
        GetDetailSVO()
    End Sub
    ''' <summary>
    ''' Another project may have fewer pages, so the grid goes back to page 0 before it reloads.
    ''' </summary>
    Private Sub DDListSPD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDListSPD.SelectedIndexChanged
        grdPS.CurrentPageIndex = 0
        GetDetailSVO()
    End Sub

    ''' <summary>
    ''' Deletion goes ahead only when the posted value Priz_Delete equals "1"; otherwise the click
    ''' only clears ErrTxt.
    ''' </summary>
    Private Sub BtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        ErrTxt.Text = ""
        '// this flag is setted from js function
        If Request("Priz_Delete") = "1" Then
            DeletePro()
        End If

    End Sub
    ''' <summary>
    ''' Sends the remembered project to the bank and then reloads. ErrTxt is captured right after
    ''' ProjectToBank because GetListSVO and GetDetailSVO overwrite it; the saved error is then put
    ''' back in front in red.
    ''' </summary>
    Private Sub BtEndVvod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtEndVvod.Click
        If Not Session("SprVOPro_ID") = Nothing Then
            '//передача введенной первички в банк

            ErrTxt.Text = ""
            ProjectToBank()
            Dim ErrToBank As String = ErrTxt.Text
            GetListSVO()
            GetDetailSVO()
            ' The colon joins two statements on the single-line If, so the text and the CssClass
            ' change only when there was a send error.
            If ErrToBank <> "" Then ErrTxt.Text = ErrToBank & ErrTxt.Text : ErrTxt.CssClass = "TextRed"
        End If
    End Sub

    ''' <summary>
    ''' Reads the cells by position. Cell 0 is compared with status code A, cell 1 holds the
    ''' operator remark, cell 2 contains the HLDetail link, and cell 3 supplies the NPP value for
    ''' its URL.
    ''' </summary>
    Private Sub grdPS_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdPS.ItemDataBound
        Select Case e.Item.ItemType
            ' Pager, header and footer rows have no data cells, so they are left unchanged.
            Case ListItemType.Pager, ListItemType.Header, ListItemType.Footer
            Case Else
                ' DataGrid renders an empty bound value as "&nbsp;", so this means no remark. Any
                ' remark makes the row bold and shows it as the tooltip.
                If e.Item.Cells(1).Text = "&nbsp;" Then
                    e.Item.Font.Bold = False
                Else
                    e.Item.ToolTip = "Отметка операциониста: '' " + e.Item.Cells(1).Text.Trim.ToString + " ''"
                    e.Item.Font.Bold = True
                End If
                ' Accepted rows get a view icon and the others an edit icon. Both link to the same
                ' SVOProEdit.aspx?NPP= address, so only the icon and the tooltip differ.
                If e.Item.Cells(0).Text.Trim.ToString = "A" Then
                    e.Item.Cells(2).ToolTip = "Просмотр документа проекта справки"
                    CType(e.Item.Cells(2).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/Detail2.gif"
                    CType(e.Item.Cells(2).FindControl("HLDetail"), HyperLink).NavigateUrl = "SVOProEdit.aspx?NPP=" + e.Item.Cells(3).Text.ToString
                Else
                    e.Item.Cells(2).ToolTip = "Редактирование документа проекта справки"
                    CType(e.Item.Cells(2).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/Edit3.gif"
                    CType(e.Item.Cells(2).FindControl("HLDetail"), HyperLink).NavigateUrl = "SVOProEdit.aspx?NPP=" + e.Item.Cells(3).Text.ToString
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Opens the editor with no query string. BtAddPro below differs only by passing NewProject=1.
    ''' </summary>
    Private Sub BtAddSpr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddSpr.Click
        Response.Redirect("SVOProEdit.aspx", True)
    End Sub
    Private Sub BtAddPro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddPro.Click
        Response.Redirect("SVOProEdit.aspx?NewProject=1", True)
    End Sub
End Class
