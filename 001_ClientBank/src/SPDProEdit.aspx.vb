' Runs a form that loads, checks and writes one numbered line of a draft certificate through
' stored procedures. Each database step opens its own connection and keeps it in the shared con1,
' cmd1 and conn_str fields. On the first request Page_Load fills the two lookup lists, then
' chooses update mode (GetSpr loads the line) or one of two insert modes from the query string,
' and records the choice in Priz_Save. On postback BtSave_Click checks every field and calls
' InsertSpr or UpdateSpr only when it found no error; both reload the line through GetSpr when
' they succeed. Each write returns an @RC code, where 0 means success and any other value goes to
' MakeErrorMsg.
Imports System.Data.SqlClient
''' <summary>
''' Adds, edits, views and deletes one line (NPP) of a draft certificate. The certificate is
''' identified by Session SprPDPro_ID when the page opens (then by SPR_ID_PROJECT_SAVE), the deal
''' passport by Session PS_ID, and bank and resident by Session rUser. The hidden fields keep the
''' mode and the original keys across postbacks.
''' </summary>
Public Class SPDProEdit
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Suffix that BtSave_Click and most MakeErrorMsg cases append to an error text, so each
    ''' refused save ends with the same closing phrase.
    ''' </summary>
    Public MsgCntSave As String = " Сохранить невозможно!"
    Protected WithEvents BtDelete As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Connection string read again from AppSettings "DBconn" at the start of every database
    ''' helper; it holds no value between requests.
    ''' </summary>
    Protected conn_str As String
    ''' <summary>
    ''' con1 and cmd1 are overwritten by every helper, so helpers must run one after another. When
    ''' UpdateSpr or InsertSpr calls GetSpr, these fields point at GetSpr's objects afterwards, so
    ''' any output parameter has to be read before that call.
    ''' </summary>
    Protected WithEvents con1 As SqlConnection
    Protected WithEvents PrimOper As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimCl As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDDetSmK As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents PrizKor As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents SumK As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblNameValK As System.Web.UI.WebControls.Label
    Protected WithEvents SumD As System.Web.UI.WebControls.TextBox
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents LblNameValD As System.Web.UI.WebControls.Label
    Protected WithEvents pTxt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents DDKodValK As System.Web.UI.WebControls.DropDownList
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    ''' <summary>
    ''' Reset to "0" after each successful insert or update. The browser-side change flag is raised
    ''' by the Flag_Changes handlers that Page_Load attaches to the input fields.
    ''' </summary>
    Protected WithEvents Priz_Changes As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents KodValD As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblSpaces2 As System.Web.UI.WebControls.Label
    Protected WithEvents LblSpaces1 As System.Web.UI.WebControls.Label
    Protected WithEvents LblRegim As System.Web.UI.WebControls.Label
    Protected WithEvents NGTD As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtClose As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the page mode across postbacks: "I" sends Save to InsertSpr and "U" sends it to
    ''' UpdateSpr. InsertSpr changes it to "U" after a successful insert, so a second Save updates
    ''' the same line.
    ''' </summary>
    Protected WithEvents Priz_Save As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents NPP_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents SPR_ID_PROJECT_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LblSprIdPro As System.Web.UI.WebControls.Label
    Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
    Protected WithEvents Data As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmd1 As SqlCommand
    Protected WithEvents Txt As System.Web.UI.WebControls.Label
    Protected WithEvents SprIdPro As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtSave As System.Web.UI.WebControls.Button
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    Protected WithEvents DDKodDoc As System.Web.UI.WebControls.DropDownList
    Protected WithEvents NPP As System.Web.UI.WebControls.TextBox

    'Примечание: следующее объявление заполнителя является обязательным для конструктора Web Forms
    Private designerPlaceholderDeclaration As System.Object

    'Примечание: следующая процедура является обязательной для конструктора форм Web Forms
    'Не изменяйте ее в редакторе исходного кода
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Для поддержки конструктора веб-форм требуется следующий вызов
        'Не изменяйте его в редакторе исходного кода
        InitializeComponent()
    End Sub

#Region "Page Load"
    ''' <summary>
    ''' Runs on every request. The session and cache work, and the client attributes set at the end,
    ''' repeat on each postback; the list filling and the mode choice run only on the first GET.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
        ' Without NAMER in Session the login is treated as ended. Redirect with True ends the
        ' response, so none of the session reads below run with an empty Session.
        If Session.Item("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If
        ' Records this page as the active page in Session on every request, including postbacks.
        Session.Item("ActPage") = "SPDProEdit.aspx"
        If Not IsPostBack Then
            LblSpaces1.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            LblSpaces2.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"

            ' Mid is 1-based, so this tests the 20th character of Session N_PS; a shorter string
            ' gives "" and leaves the list disabled. The same "9" test also decides whether GetSpr
            ' loads TYPE, whether Insert and Update send @TYPE, and whether BtSave_Click requires
            ' a selection. N_PS must be in Session, or ToString on Nothing throws.
            If Mid(Session.Item("N_PS").ToString(), 20, 1) <> "9" Then
                DDDetSmK.Enabled = False
            Else
                DDDetSmK.Enabled = True
            End If

            ErrTxt.CssClass = "TextN"
            '==start== Заполним выпадающий список
            GetKodDoc()
            ' Both lists must be bound before GetSpr runs, because GetSpr selects the stored KODD
            ' and VALK by FindByValue among the items already in the lists.
            GetKodValK()
            'Заполним выпадающий список ==end==
            '==start== Проверим на наличие параметров при входе на страницу
            If Request("NPP") <> "" Then
                ' Update mode is chosen when the query string carries NPP. It needs the project
                ' key from Session; without it the user goes back to the list page, and the
                ' Redirect ends the response before Priz_Save is set.
                If Session.Item("SprPDPro_ID") Is Nothing Then
                    Response.Redirect("SPDPro.aspx", True)
                End If
                Priz_Save.Value = "U"
                LblRegim.Text = "Корректировка подтверждающего документа проекта справки"
                ' The original keys are copied into hidden fields before GetSpr, which reads them
                ' instead of the query string or Session. Later postbacks then keep addressing
                ' this row even if Session SprPDPro_ID changes.
                NPP_SAVE.Value = Request("NPP").ToString()
                SPR_ID_PROJECT_SAVE.Value = Session.Item("SprPDPro_ID").ToString()

                GetSpr()
            Else
                Priz_Save.Value = "I"
                ' Insert comes in two forms. NewProject starts a fresh certificate: the project
                ' key stays empty and GetNumberSprPro sends DBNull. Otherwise a new line is added
                ' to the project named by Session SprPDPro_ID, which must be present.
                If Request("NewProject") <> "" Then
                    GetNumberSprPro()
                    SPR_ID_PROJECT_SAVE.Value = ""
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод нового проекта справки о подтверждающих документах"
                    ' A row that has not been inserted yet cannot be deleted, so the Delete button
                    ' and the spacer next to it are hidden in both insert forms.
                    BtDelete.Visible = False
                    LblSpaces2.Visible = False

                Else
                    If Session.Item("SprPDPro_ID") Is Nothing Then
                        Response.Redirect("SPDPro.aspx", True)
                    End If
                    GetNumberSprPro()
                    SPR_ID_PROJECT_SAVE.Value = Session.Item("SprPDPro_ID").ToString()
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод нового подтверждающего документа проекта справки"
                    BtDelete.Visible = False
                    LblSpaces2.Visible = False

                End If
            End If
            '==end== Проверим на наличие параметров при входе на страницу
            PageScriptSetFocus("NPP")
        End If
        ' BtClose's handler is reassigned on every request, before any click handler runs.
        ' StatusA's Dont_Ask_Before_Submit therefore appears in the output only when StatusA
        ' itself runs during that request.
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"
        BtClose.Attributes("OnClick") = "javascript:Ask_Before_Submit()"
        NPP.Attributes("OnChange") = "javascript:Flag_Changes()"
        Data.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDKodDoc.Attributes("OnChange") = "javascript:Flag_Changes()"
        NGTD.Attributes("OnChange") = "javascript:Flag_Changes()"
        KodValD.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumD.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDKodValK.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumK.Attributes("OnChange") = "javascript:Flag_Changes()"
        PrizKor.Attributes("onpropertychange") = "javascript:Flag_Changes()"
        DDDetSmK.Attributes("OnChange") = "javascript:Flag_Changes()"
        PrimCl.Attributes("OnChange") = "javascript:Flag_Changes()"
        ' In the window.event model, setting keyCode 9 turns an Enter press (13) into Tab, so
        ' Enter moves to the next field instead of submitting the form.
        NPP.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        Data.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDKodDoc.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        NGTD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        KodValD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDKodValK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        PrizKor.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDDetSmK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"

    End Sub
#End Region

#Region "Процедура установки фокуса на поле"
    ''' <summary>
    ''' Registers a startup script block under the fixed key "SetFocus"; the Page keeps only the
    ''' first block with a given key per request. The script only defines a client function SetFocus
    ''' that focuses the form element named by pole, so the argument must match a control ID inside
    ''' Frm, for example "NPP" or "DDKodValK".
    ''' </summary>
    Private Sub PageScriptSetFocus(ByVal pole As String)
        Page.RegisterStartupScript("SetFocus", "<script> function SetFocus() { document.Frm." & pole & ".focus();}</script>")
    End Sub
#End Region

#Region "Заполним Выпадающие списки страницы"
    ''' <summary>
    ''' Loads the document kind codes into DDKodDoc, using KOD as both value and text, and selects
    ''' the first one. Exit Sub on an empty result still runs the Finally block, so everything is
    ''' disposed on that path too. An empty list later makes BtSave_Click's "document kind required"
    ''' check fail.
    ''' </summary>
    Private Sub GetKodDoc()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_CONFIRM_DOC_SELECT"
        cmd1.Connection = con1
        Dim da As New SqlDataAdapter(cmd1)
        Dim dt As New DataTable
        Try
            ' Fill opens the closed connection itself and closes it again, so there is no Open
            ' call here; the Close in Finally covers a connection left open.
            da.Fill(dt)
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "В базе данных не найдены Коды видов документов!<br>"
                ErrTxt.CssClass = "TextRed"
                Exit Sub
            End If

            DDKodDoc.DataValueField = "KOD"
            DDKodDoc.DataTextField = "KOD"
            DDKodDoc.DataSource = dt
            DDKodDoc.DataBind()
            DDKodDoc.SelectedIndex = 0
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the contract currency codes (KVALK) for the current bank, resident and deal passport
    ''' into DDKodValK. These are the only values the contract currency field can take. An empty
    ''' result leaves the list unbound and shows the error in red.
    ''' </summary>
    Private Sub GetKodValK()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_KONTRAKT_VALUTES"
        cmd1.Connection = con1

        ' Session rUser is read late-bound through .item(...), so it must expose BANK_ID and
        ' RESIDENT_ID by name. The values are passed as strings and ADO.NET converts them to Int
        ' when the command runs.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))

        Dim da As New SqlDataAdapter(cmd1)
        Dim dt As New DataTable
        Try
            da.Fill(dt)
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "В базе данных не найдены Коды валют контракта по выбранному Паспорту сделки!<br>"
                ErrTxt.CssClass = "TextRed"
                Exit Sub
            End If

            DDKodValK.DataValueField = "KVALK"
            DDKodValK.DataTextField = "KVALK"
            DDKodValK.DataSource = dt
            DDKodValK.DataBind()
            DDKodValK.SelectedIndex = 0
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub


#End Region

#Region "Заполним Номер проекта справки при вводе нового подтверждающего документа"
    ''' <summary>
    ''' Shows the project's display name (NAME_SPR of the first row) in LblSprIdPro for both insert
    ''' forms. It fetches nothing else and changes no hidden field.
    ''' </summary>
    Private Sub GetNumberSprPro()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_GET_NOMER"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))
        ' The mode test reads the query string again here instead of taking an argument, so the
        ' caller's mode and this one always agree. For a NewProject request, DBNull is sent as the
        ' project key.
        If Request("NewProject") <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, DBNull.Value))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session.Item("SprPDPro_ID").ToString()))
        End If

        Dim da As New SqlDataAdapter(cmd1)
        Dim dt As New DataTable
        Try
            da.Fill(dt)

            ' On an empty result only the text is set; the CssClass already set for this request
            ' stays, which is TextN on the first load.
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "Ошибка при получении номера проекта справки!<BR>"
                Exit Sub
            End If
            LblSprIdPro.Text = dt.Rows(0)("NAME_SPR").ToString()
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
#End Region

#Region "Заполним Проект подтверждающего документа"
    ''' <summary>
    ''' Reads one line by bank, resident, passport, SPR_ID_PROJECT_SAVE and NPP_SAVE and copies it
    ''' into the form. It also restores the button visibility that the row's state allows. It is
    ''' called on the first load in update mode and again after each successful insert or update, so
    ''' the form always shows what the database now holds.
    ''' </summary>
    Private Sub GetSpr()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_GET_STR"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))
        ' Both keys come from the hidden fields, not from the form inputs. After UpdateSpr
        ' renumbers a line, NPP_SAVE must already hold the new number, or this read finds no row.
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString()))

        Dim da As New SqlDataAdapter(cmd1)
        Dim dt As New DataTable

        Try
            da.Fill(dt)

            ' A missing row hides Save and Delete and locks the form through StatusA. No further
            ' action is then possible on this line from this page.
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "Ошибка! Данных не найдено.<BR>"
                ErrTxt.CssClass = "TextRedN"
                BtSave.Visible = False
                BtDelete.Visible = False
                LblSpaces1.Visible = False
                LblSpaces2.Visible = False
                StatusA()
                Exit Sub
            End If
            ' Visibility is switched back on explicitly, because an earlier empty read or StatusA
            ' during the same request may have hidden these controls.
            BtSave.Visible = True
            BtDelete.Visible = True
            LblSpaces1.Visible = True
            LblSpaces2.Visible = True

            LblSprIdPro.Text = dt.Rows(0)("NAME_SPR").ToString()
            ' The number shown comes from NPP_SAVE, not from the row, so the field always matches
            ' the key used for the next write.
            NPP.Text = NPP_SAVE.Value.Trim.ToString()
            ' The date is shown as dd.MM.yyyy, one of the four forms CheckFullDate and
            ' MakeDatefromString accept, so an unchanged date passes the checks on the next save.
            If Not (dt.Rows(0)("D_DOC") Is DBNull.Value) Then
                Data.Text = Convert.ToDateTime(dt.Rows(0)("D_DOC").ToString()).ToString("dd.MM.yyyy")
            Else
                Data.Text = ""
            End If
            ' A DBNull code selects the first item. A stored code not found in the list gives
            ' FindByValue Nothing and IndexOf -1.
            If dt.Rows(0)("KODD") Is DBNull.Value Then
                DDKodDoc.SelectedIndex = 0
            Else
                DDKodDoc.SelectedIndex = DDKodDoc.Items.IndexOf(DDKodDoc.Items.FindByValue(dt.Rows(0)("KODD").trim().ToString()))
            End If
            NGTD.Text = dt.Rows(0)("N_GTD").ToString()
            KodValD.Text = dt.Rows(0)("VALP").ToString()
            LblNameValD.Text = dt.Rows(0)("NAME_VALP").ToString()
            ' The format gives at least one integer digit and exactly two decimals, so a stored
            ' 1234.5 shows as 1234.50 and 0 as 0.00. The separator comes from the current culture.
            ' A DBNull SUMP makes Convert.ToDecimal throw, which the Catch below shows in ErrTxt.
            SumD.Text = Convert.ToDecimal(dt.Rows(0)("SUMP")).ToString("###############0.00")
            If dt.Rows(0)("VALK") Is DBNull.Value Then
                DDKodValK.SelectedIndex = 0
            Else
                DDKodValK.SelectedIndex = DDKodValK.Items.IndexOf(DDKodValK.Items.FindByValue(dt.Rows(0)("VALK").trim().ToString()))
            End If
            LblNameValK.Text = dt.Rows(0)("NAME_VALK").ToString()
            SumK.Text = Convert.ToDecimal(dt.Rows(0)("SUMK")).ToString("###############0.00")
            ' Any non-null KOR counts as checked. This matches Insert and Update, which send "*"
            ' only for a ticked box and leave the parameter out otherwise.
            If dt.Rows(0)("KOR") Is DBNull.Value Then
                PrizKor.Checked = False
            Else
                PrizKor.Checked = True
            End If

            ' TYPE is loaded only under the same 20th-character test of N_PS that enables
            ' DDDetSmK; in the other case the list keeps its current selection.
            If Mid(Session.Item("N_PS").ToString(), 20, 1) = "9" Then
                If dt.Rows(0)("TYPE") Is DBNull.Value Then
                    DDDetSmK.SelectedIndex = 0
                Else
                    DDDetSmK.SelectedIndex = DDDetSmK.Items.IndexOf(DDDetSmK.Items.FindByValue(dt.Rows(0)("TYPE").trim().ToString()))
                End If
            End If

            PrimOper.Text = dt.Rows(0)("PRIM_OPER").ToString()
            PrimCl.Text = dt.Rows(0)("PRIM_CLIENT").ToString()
            ' Status A switches the whole form to view only. PrimOper is shown but never sent back
            ' by InsertSpr or UpdateSpr, so it stays as the database holds it in every mode.
            If dt.Rows(0)("STATUS").ToString().Trim = "A" Then
                'Режим просмотра, status = A
                StatusA()
            End If

        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
#End Region

#Region "Процедура сохранения изменений во вкладке Проект подтверждающего документа"
    Private Sub UpdateSpr()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_UPDATE"
        cmd1.Connection = con1


        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        ' @NPP carries the typed number and @NPP_ORIGINAL the stored one, so a save can also
        ' renumber the line. For example, a line loaded as 3 and saved with 5 sends NPP 5 and
        ' NPP_ORIGINAL 3; after RC 0, NPP_SAVE becomes 5.
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP.Text.ToString()))
        cmd1.Parameters.Add(New SqlParameter("@NPP_ORIGINAL", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP_ORIGINAL", DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString()))
        cmd1.Parameters.Add(New SqlParameter("@KODD", SqlDbType.Char, 2, ParameterDirection.Input, True, 0, 0, "KODD", DataRowVersion.Current, DDKodDoc.SelectedValue.Trim.ToString()))
        ' An empty date is sent as DBNull. Otherwise MakeDatefromString parses it, and
        ' BtSave_Click has already rejected any text none of its four formats accepts.
        If Data.Text.Trim().ToString() <> "" Then
            'Конвертируем строку даты в дату
            Dim ndat As Date
            ndat = MakeDatefromString(Data)
            cmd1.Parameters.Add(New SqlParameter("@D_DOC", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_DOC", DataRowVersion.Current, ndat))
        Else
            cmd1.Parameters.Add(New SqlParameter("@D_DOC", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_DOC", DataRowVersion.Current, DBNull.Value))
        End If
        cmd1.Parameters.Add(New SqlParameter("@N_GTD", SqlDbType.VarChar, 100, ParameterDirection.Input, True, 0, 0, "N_GTD", DataRowVersion.Current, NGTD.Text.Trim.ToString()))
        If SumD.Text.Trim().ToString() <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@SUMP", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMP", DataRowVersion.Current, Convert.ToDecimal(SumD.Text.Trim)))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUMP", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMP", DataRowVersion.Current, DBNull.Value))
        End If

        cmd1.Parameters.Add(New SqlParameter("@VALP", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALP", DataRowVersion.Current, KodValD.Text.Trim.ToString()))
        ' VALK, SUMK, KOR, TYPE and PRIM_CLIENT are added only when they have a value. When one is
        ' empty the parameter is not sent at all, and the stored procedure's own handling of an
        ' absent parameter applies.
        If Len(DDKodValK.SelectedValue.Trim.ToString()) > 0 Then
            cmd1.Parameters.Add(New SqlParameter("@VALK", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALK", DataRowVersion.Current, DDKodValK.SelectedValue.Trim.ToString()))
        End If

        If SumK.Text.Trim().ToString() <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@SUMK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMK", DataRowVersion.Current, Convert.ToDecimal(SumK.Text.Trim)))
        End If
        If PrizKor.Checked = True Then
            cmd1.Parameters.Add(New SqlParameter("@KOR", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "KOR", DataRowVersion.Current, "*"))
        End If
        If Mid(Session.Item("N_PS").ToString(), 20, 1) = "9" Then
            cmd1.Parameters.Add(New SqlParameter("@TYPE", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "TYPE", DataRowVersion.Current, DDDetSmK.SelectedValue.Trim.ToString))
        End If
        If PrimCl.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@PRIM_CLIENT", SqlDbType.VarChar, 300, ParameterDirection.Input, True, 0, 0, "PRIM_CLIENT", DataRowVersion.Current, PrimCl.Text.Trim.ToString()))
        End If


        ' The output parameter is read back after ExecuteNonQuery. 0 means success and every other
        ' value is an error code for MakeErrorMsg.
        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
            ' The late-bound comparison treats the output Value as a number. The hidden field is
            ' set from the form's NPP before GetSpr, so the reload uses the new key.
            If cmd1.Parameters("@RC").Value = 0 Then
                'Сохранено удачно
                Priz_Changes.Value = "0"

                ErrTxt.Text = "Изменения успешно записаны в базу данных.<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                ErrTxt.CssClass = "TextB"
                'Присвоим новые значения данных в скрытых полях
                NPP_SAVE.Value = NPP.Text.ToString()

                GetSpr()
            Else
                'Обработка ошибок
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
#End Region

#Region "Удаление документа спр.поддтв. док. проекта справки"
    ''' <summary>
    ''' Deletes the line addressed by the hidden keys. On RC 0 it goes back to the list page;
    ''' Redirect with True ends the response there. Any other code is shown through MakeErrorMsg,
    ''' and the form stays as it was.
    ''' </summary>
    Private Sub DeleteSpr()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_DELETE_STR"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        ' The stored number NPP_SAVE is sent, not the field, so an unsaved edit of NPP cannot
        ' point the delete at a different line.
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString()))

        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
            If cmd1.Parameters("@RC").Value = 0 Then
                Response.Redirect("SPDPro.aspx", True)
            Else
                'Обработка ошибок
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
#End Region

#Region "Процедура добавления документ спр.поддтв. док. проекта справки"
    Private Sub InsertSpr()
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_CONFIRM_PROJECT_INSERT"
        cmd1.Connection = con1
        '==========start================= Добавление самой справки=======================================
        'Процедура добавления данных строки с новой справкой

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session.Item("PS_ID").ToString()))
        ' Leaving @SPR_ID_PROJECT out, rather than sending DBNull, is how a first-line insert is
        ' told apart from adding a line to an existing project.
        If SPR_ID_PROJECT_SAVE.Value.Trim.ToString <> "" Then       'Если регистрируем в первый раз, то этот параметр пуст
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim.ToString()))
        End If

        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP.Text.ToString()))
        cmd1.Parameters.Add(New SqlParameter("@KODD", SqlDbType.Char, 2, ParameterDirection.Input, True, 0, 0, "KODD", DataRowVersion.Current, DDKodDoc.SelectedValue.Trim.ToString()))
        If Data.Text.Trim().ToString() <> "" Then
            'Конвертируем строку даты в дату
            Dim ndat As Date
            ndat = MakeDatefromString(Data)
            cmd1.Parameters.Add(New SqlParameter("@D_DOC", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_DOC", DataRowVersion.Current, ndat))
        Else
            cmd1.Parameters.Add(New SqlParameter("@D_DOC", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_DOC", DataRowVersion.Current, DBNull.Value))
        End If
        cmd1.Parameters.Add(New SqlParameter("@N_GTD", SqlDbType.VarChar, 100, ParameterDirection.Input, True, 0, 0, "N_GTD", DataRowVersion.Current, NGTD.Text.Trim.ToString()))
        If SumD.Text.Trim().ToString() <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@SUMP", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMP", DataRowVersion.Current, Convert.ToDecimal(SumD.Text.Trim)))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUMP", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMP", DataRowVersion.Current, DBNull.Value))
        End If

        cmd1.Parameters.Add(New SqlParameter("@VALP", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALP", DataRowVersion.Current, KodValD.Text.Trim.ToString()))
        If Len(DDKodValK.SelectedValue.Trim.ToString()) > 0 Then
            cmd1.Parameters.Add(New SqlParameter("@VALK", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALK", DataRowVersion.Current, DDKodValK.SelectedValue.Trim.ToString()))
        End If

        If SumK.Text.Trim().ToString() <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@SUMK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUMK", DataRowVersion.Current, Convert.ToDecimal(SumK.Text.Trim)))
        End If

        If PrizKor.Checked = True Then
            cmd1.Parameters.Add(New SqlParameter("@KOR", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "KOR", DataRowVersion.Current, "*"))
        End If

        If Mid(Session.Item("N_PS").ToString(), 20, 1) = "9" Then
            cmd1.Parameters.Add(New SqlParameter("@TYPE", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "TYPE", DataRowVersion.Current, DDDetSmK.SelectedValue.Trim.ToString))
        End If

        If PrimCl.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New SqlParameter("@PRIM_CLIENT", SqlDbType.VarChar, 300, ParameterDirection.Input, True, 0, 0, "PRIM_CLIENT", DataRowVersion.Current, PrimCl.Text.Trim.ToString()))
        End If

        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))
        ' The key of the project the line now belongs to comes back here. In both insert forms it
        ' is copied into SPR_ID_PROJECT_SAVE when RC is 0.
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT_NEW", SqlDbType.Int, 4, ParameterDirection.Output, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Nothing))
        '==========Находимся в режиме добавления ===========================================================
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()
            If cmd1.Parameters("@RC").Value = 0 Then

                ' From now on Save calls UpdateSpr for this line. Delete stays hidden until GetSpr
                ' below shows it again.
                Priz_Save.Value = "U"
                Priz_Changes.Value = "0"
                LblRegim.Text = "Корректировка документа проекта справки"

                ' This test runs before SPR_ID_PROJECT_SAVE is overwritten below, so it still
                ' tells whether the project existed before this insert.
                If SPR_ID_PROJECT_SAVE.Value.Trim.ToString <> "" Then     'Справка уже была добавлена ранее
                    ErrTxt.Text = "Документ проекта справки успешно добавлен в базу данных" & _
                                "<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                Else
                    ErrTxt.Text = "Проект справки успешно добавлен в базу данных" & _
                                "<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                End If
                ErrTxt.CssClass = "TextB"
                'Присвоим новые значения данных в скрытых полях
                NPP_SAVE.Value = NPP.Text.ToString()
                ' @SPR_ID_PROJECT_NEW is read before GetSpr replaces cmd1. The new project ID goes
                ' into both the hidden field, which GetSpr, UpdateSpr and DeleteSpr read, and
                ' Session.
                SPR_ID_PROJECT_SAVE.Value = cmd1.Parameters("@SPR_ID_PROJECT_NEW").Value

                ' Session is updated as well, so the list page and a later reload of this page in
                ' update mode refer to the project just created.
                Session.Item("SprPDPro_ID") = SPR_ID_PROJECT_SAVE.Value.Trim.ToString

                GetSpr()
            Else
                'Обработка ошибок
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If
        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
#End Region


#Region "Только просмотр спр.поддтв. док. проекта справки"
    ''' <summary>
    ''' Locks every editable input and hides Save and Delete; it is used for status A rows, for
    ''' missing rows and for RC 140. PrimOper is not touched here. The Close handler set here holds
    ''' only for the request in which StatusA runs.
    ''' </summary>
    Private Sub StatusA()
        BtClose.Attributes("OnClick") = "javascript:Dont_Ask_Before_Submit()"
        LblRegim.Text = "Просмотр подтверждающего документа проекта справки"
        BtSave.Visible = False
        BtDelete.Visible = False
        LblSpaces1.Visible = False
        LblSpaces2.Visible = False
        NPP.ReadOnly = True
        Data.ReadOnly = True
        DDKodDoc.Enabled = False
        NGTD.ReadOnly = True
        KodValD.ReadOnly = True
        SumD.ReadOnly = True
        DDKodValK.Enabled = False
        SumK.ReadOnly = True
        PrizKor.Disabled = True
        DDDetSmK.Enabled = False
        PrimCl.ReadOnly = True
    End Sub
#End Region

#Region "Процедура обработки кодов ошибок ХП"
    ''' <summary>
    ''' The generic message with the raw code is written first and kept for any code the Select does
    ''' not list. For example, RC 999 shows the generic text followed by 999, while RC 130 replaces
    ''' it and puts the focus on NPP.
    ''' </summary>
    Private Sub MakeErrorMsg(ByVal ErrCode As Integer)
        ErrTxt.Text = "Внимание! Необработанная ошибка обращения к базе данных! " & ErrCode.ToString()
        ErrTxt.CssClass = "TextRedN"
        ' Codes 10 and 11 are the only ones shown without MsgCntSave. The codes tied to a field
        ' also queue focus on that field, and 40 and 50 also clear the currency name label.
        Select Case ErrCode
            Case 10
                ErrTxt.Text = "Ошибка! Невозможно сохранить изменения!"
            Case 11
                ErrTxt.Text = "Ошибка! Невозможно удалить запись!"
            Case 40
                ErrTxt.Text = "Ошибка! Код валюты документа не найден в справочнике!" & MsgCntSave
                LblNameValD.Text = ""
                PageScriptSetFocus("KodValD")
            Case 50
                ErrTxt.Text = "Ошибка! Код валюты цены контракта не найден в справочнике!" & MsgCntSave
                LblNameValK.Text = ""
                PageScriptSetFocus("DDKodValK")
            Case 60
                ErrTxt.Text = "Ошибка! Код вида документа не найден в справочнике!" & MsgCntSave
                PageScriptSetFocus("DDKodDoc")
            Case 130
                ErrTxt.Text = "Ошибка! Дублирование порядковых номеров строк в справке!" & MsgCntSave
                PageScriptSetFocus("NPP")
            ' For 140 the form is put into view only, so a row that is already accepted cannot be
            ' edited again from this response.
            Case 140
                ErrTxt.Text = "Ошибка! Проект справки имеет статус ''ПРИНЯТ'', внесение изменений запрещено!" & MsgCntSave
                StatusA()
            Case 200
                ErrTxt.Text = "Ошибка! Указанный Код валюты цены контракта не совпадает с кодом валюты цены контракта, указанным в Паспорте сделки!" & MsgCntSave
                PageScriptSetFocus("DDKodValK")
            Case 210
                ErrTxt.Text = "Ошибка! Необходимо выбрать Валюту цены контракта и указать Сумму в валюте цены контракта!" & MsgCntSave
                PageScriptSetFocus("DDKodValK")
            Case Else
        End Select
    End Sub
#End Region

#Region "Кнопка Закрыть"
    ''' <summary>
    ''' Redirects to the list only when the posted value Priz_Delete is "1". In every other case the
    ''' postback only clears ErrTxt and the page renders again.
    ''' </summary>
    Private Sub BtClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtClose.Click
        ErrTxt.Text = ""
        If Request("Priz_Delete") = "1" Then
            Response.Redirect("SPDPro.aspx", True)
        End If
    End Sub
#End Region

#Region "Кнопка Удалить"
    Private Sub BtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        ErrTxt.Text = ""
        ' The delete runs only when the posted value Priz_Delete is "1". Any other value makes the
        ' click a plain postback with ErrTxt cleared.
        If Request("Priz_Delete") = "1" Then
            'Выполнить удаление из справки подтв. док-в 
            DeleteSpr()
        End If

    End Sub
#End Region

#Region "Сохранение данных в базу при нажатии на кнопку Сохранить"
    ''' <summary>
    ''' Checks every field in turn and adds each message to ErrFlt, so the user sees all errors at
    ''' once. The save runs only when ErrFlt is still empty at the end.
    ''' </summary>
    Private Sub BtSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSave.Click
        ' Set to False by the first failing check, so only the first bad field calls
        ' PageScriptSetFocus; the later checks add messages without moving the focus.
        Dim FirstBadField As Boolean = True
        ErrFlt.Text = ""
        ErrTxt.Text = ""

        '==========start=================   Проверка корректности заполнения полей    ====================
        '--- Номер п/п --------------------------------------------------------------------------
        If Len(NPP.Text.Trim()) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Номер п/п!<br>" : If FirstBadField = True Then : PageScriptSetFocus("NPP") : FirstBadField = False : End If
        End If
        ' CheckInteger uses Convert.ToInt32, so "12" passes, while "12,5" and numbers beyond the
        ' Int32 range fail. "-3" passes this check and is then rejected by the greater-than-zero
        ' test below.
        If Len(NPP.Text.Trim()) > 0 And CheckInteger(NPP) = False Then
            ErrFlt.Text &= "Ошибка! Номер п/п должен содержать только цифры!<br>" : If FirstBadField = True Then : PageScriptSetFocus("NPP") : FirstBadField = False : End If
        End If
        If Len(NPP.Text.Trim()) > 0 And CheckInteger(NPP) = True Then
            If CDbl(NPP.Text.Trim()) <= 0 Then
                ErrFlt.Text &= "Ошибка! Номер п/п должен быть больше нуля!<br>" : If FirstBadField = True Then : PageScriptSetFocus("NPP") : FirstBadField = False : End If
            End If
        End If
        '--- Дата ------------------------------------------------------------------------------
        'ddMMyyyy
        If Len(Data.Text.Trim()) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Дата!<br>" : If FirstBadField = True Then : PageScriptSetFocus("Data") : FirstBadField = False : End If
        End If
        ' The date must match one of the four formats ddMMyy, ddMMyyyy, dd.MM.yyyy or dd.MM.yy.
        ' Only a date that parses is compared with the current date and time, so a future date is
        ' reported once and not twice.
        If Len(Data.Text.Trim()) > 0 And CheckFullDate(Data) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Дата! Формат даты: ДДММГГ<br>" : If FirstBadField = True Then : PageScriptSetFocus("Data") : FirstBadField = False : End If
        End If
        If Len(Data.Text.Trim()) > 0 And CheckFullDate(Data) = True Then
            If MakeDatefromString(Data) > Now Then
                ErrFlt.Text &= "Ошибка! Дата документа не может быть больше текущей даты! <br>" : If FirstBadField = True Then : PageScriptSetFocus("Data") : FirstBadField = False : End If
            End If
        End If
        '--- Код вида документа
        If Len(DDKodDoc.SelectedValue.Trim.ToString()) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо выбрать Код типа документа!<br>" : If FirstBadField = True Then : PageScriptSetFocus("DDKodDoc") : FirstBadField = False : End If
        End If
        '--- Номер таможенной декларации ------------------------------------------------------
        If Len(NGTD.Text.Trim()) = 0 Then
            ' The declaration number and the document kind depend on each other. Kinds 01, 02 and
            ' 03 require a number, and every other kind forbids one; for example kind 01 with an
            ' empty number fails, and kind 04 with a number fails.
            If DDKodDoc.SelectedValue.Trim.ToString() = "01" Or DDKodDoc.SelectedValue.Trim.ToString() = "02" Or DDKodDoc.SelectedValue.Trim.ToString() = "03" Then
                ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Номер таможенной декларации!<br>" : If FirstBadField = True Then : PageScriptSetFocus("NGTD") : FirstBadField = False : End If
            End If
        ElseIf DDKodDoc.SelectedValue.Trim.ToString() <> "01" And DDKodDoc.SelectedValue.Trim.ToString() <> "02" And DDKodDoc.SelectedValue.Trim.ToString() <> "03" Then
            ErrFlt.Text &= "Ошибка! Поле Номер таможенной декларации заполняется только для кодов видов документов 01-03!<br>" : If FirstBadField = True Then : PageScriptSetFocus("NGTD") : FirstBadField = False : End If
        End If
        ' The correction box needs a declaration number. This is checked apart from the kind, so
        ' an empty number with the box ticked adds its own message.
        If Len(NGTD.Text.Trim()) = 0 And PrizKor.Checked = True Then
            ErrFlt.Text &= "Ошибка! Признак корректировки не проставляется при отсутствии таможенной декларации!<br>" : If FirstBadField = True Then : PageScriptSetFocus("PrizKor") : FirstBadField = False : End If
        End If
        '--- Валюта документа -----------------------------------------------------------------
        If Len(KodValD.Text.Trim()) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Валюта документа!<br>" : If FirstBadField = True Then : PageScriptSetFocus("KodValD") : FirstBadField = False : End If
        End If
        ' Only a length of 1 or 2 is rejected here. Whether the code exists is decided by the
        ' stored procedure, which answers with RC 40.
        If Len(KodValD.Text.Trim()) > 0 And Len(KodValD.Text.Trim()) < 3 Then
            ErrFlt.Text &= "Ошибка! Поле Валюта документа должно содержать три символа!<br>" : If FirstBadField = True Then : PageScriptSetFocus("KodValD") : FirstBadField = False : End If
        End If
        '--- Сумма документа + Валюта контракта + Сумма в валюте контракта ------------------------
        '1. Сумма документа
        If Len(SumD.Text.Trim()) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма документа!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumD") : FirstBadField = False : End If
        End If
        If Len(SumD.Text.Trim()) > 0 And CheckDecimal(SumD) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Сумма документа! Разделитель дробной части - запятая.<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumD") : FirstBadField = False : End If
        End If
        If Len(SumD.Text.Trim()) > 0 And CheckDecimal(SumD) = True Then
            If CDbl(SumD.Text.Trim()) < 0 Then
                ErrFlt.Text &= "Ошибка! Сумма документа не может быть отрицательным числом!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumD") : FirstBadField = False : End If
            End If
        End If
        '2. Валюта контракта
        If Len(DDKodValK.SelectedValue.Trim.ToString()) = 0 And Len(SumK.Text.Trim()) > 0 Then
            ' Contract currency and contract sum must come as a pair: a sum without a currency
            ' fails here, and a currency without a sum fails in the check below. Leaving both
            ' empty is allowed.
            ErrFlt.Text &= "Ошибка! Необходимо выбрать Валюту цены контракта!<br>" : If FirstBadField = True Then : PageScriptSetFocus("DDKodValK") : FirstBadField = False : End If
        End If
        '3. Сумма в валюте контракта
        If Len(SumK.Text.Trim()) = 0 And Len(DDKodValK.SelectedValue.Trim.ToString()) > 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма в валюте цены контракта!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumK") : FirstBadField = False : End If
        End If
        If Len(SumK.Text.Trim()) > 0 And CheckDecimal(SumK) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Сумма в валюте цены контракта! Разделитель дробной части - запятая.<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumK") : FirstBadField = False : End If
        End If
        If Len(SumK.Text.Trim()) > 0 And CheckDecimal(SumK) = True Then
            If CDbl(SumK.Text.Trim()) < 0 Then
                ErrFlt.Text &= "Ошибка! Сумма в валюте цены контракта не может быть отрицательным числом!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumK") : FirstBadField = False : End If
            End If
        End If
        '4.0 Остальные проверки по СуммаК+ВалютаК+СуммаД
        If Len(KodValD.Text.Trim()) > 0 And Len(DDKodValK.SelectedValue.Trim.ToString()) > 0 Then
            ' This cross check runs only when both currencies are given and both sums parse. With
            ' equal currencies the sums must be equal, for example 100,00 and 100,00. With
            ' different currencies they must differ, so 100 and 100 fails.
            If KodValD.Text.Trim() = DDKodValK.SelectedValue.Trim.ToString() Then
                If Len(SumK.Text.Trim()) > 0 And CheckDecimal(SumK) = True Then
                    If Len(SumD.Text.Trim()) > 0 And CheckDecimal(SumD) = True Then
                        '4.1
                        If Convert.ToDecimal(SumD.Text) <> Convert.ToDecimal(SumK.Text) Then
                            ErrFlt.Text &= "Ошибка! Разные значения суммы документа в валюте документа и в валюте цены контракта при одинаковых валютах!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumD") : FirstBadField = False : End If
                        End If
                    End If
                End If
            Else
                If Len(SumK.Text.Trim()) > 0 And CheckDecimal(SumK) = True Then
                    If Len(SumD.Text.Trim()) > 0 And CheckDecimal(SumD) = True Then
                        '4.2.
                        If Convert.ToDecimal(SumD.Text) = Convert.ToDecimal(SumK.Text) Then
                            ErrFlt.Text &= "Ошибка! Одинаковые значения суммы документа в валюте документа и в валюте цены контракта при разных валютах!<br>" : If FirstBadField = True Then : PageScriptSetFocus("SumD") : FirstBadField = False : End If
                        End If
                    End If
                End If
            End If
        End If
        '--- Детализация смешанного контракта ---------------------------------------------
        If Mid(Session.Item("N_PS").ToString(), 20, 1) = "9" Then
            ' A selection is required only under the same 20th-character test of N_PS that enables
            ' DDDetSmK on the first load.
            If Len(DDDetSmK.SelectedValue.Trim.ToString()) = 0 Then
                ErrFlt.Text &= "Ошибка! Необходимо выбрать Детализацию смешанного контракта!<br>" : If FirstBadField = True Then : PageScriptSetFocus("DDDetSmK") : FirstBadField = False : End If
            End If
        End If
        '==========end=================   Проверка корректности заполнения полей    ====================

        If ErrFlt.Text.Trim.ToString() = "" Then
            ' Priz_Save, not the presence of NPP_SAVE, decides between insert and update. It
            ' becomes "U" after a successful insert.
            If Priz_Save.Value.ToString() = "I" Then
                InsertSpr()
            Else
                UpdateSpr()
            End If
        Else
            ' Validation errors skip the database entirely, and ErrFlt ends with the shared
            ' MsgCntSave suffix.
            ErrFlt.Text &= MsgCntSave
        End If
    End Sub

#End Region

#Region "Делаем преобразование строки в дату"
    ''' <summary>
    ''' Tries the four formats ddMMyy, ddMMyyyy, dd.MM.yyyy and dd.MM.yy in that order, and the
    ''' first success wins. Six digits match the first format, and eight digits fail it and match
    ''' the second. txt is late-bound and must have a Text property. If all four fail, ErrTxt is set
    ''' and the function returns Date's default value, because its result is never assigned.
    ''' </summary>
    Function MakeDatefromString(ByVal txt) As Date
        Dim timeValue As Date
        ' The text is trimmed here before parsing, unlike in CheckFullDate.
        Dim theTime As String = txt.text.trim()
        Try
            ' Parse date/time with no style flags.
            timeValue = Date.ParseExact(theTime, "ddMMyy", Nothing)
            ' A Nothing format provider means the current culture, which also decides the century
            ' of a two-digit year.
            MakeDatefromString = timeValue
        Catch MyEx As Exception
            Try
                timeValue = Date.ParseExact(theTime, "ddMMyyyy", Nothing)
                MakeDatefromString = timeValue
            Catch MyEx1 As Exception
                Try
                    timeValue = Date.ParseExact(theTime, "dd.MM.yyyy", Nothing)
                    MakeDatefromString = timeValue
                Catch MyEx2 As Exception
                    Try
                        timeValue = Date.ParseExact(theTime, "dd.MM.yy", Nothing)
                        MakeDatefromString = timeValue
                    Catch MyEx3 As Exception
                        ' This path is reached only when no format matched; callers that check
                        ' with CheckFullDate first do not get here.
                        ErrTxt.Text = "Ошибка! Неверная дата MakeDatefromString!" : ErrTxt.CssClass = "TextRedN"
                    End Try
                End Try
            End Try
        End Try
    End Function
#End Region

#Region "Функция проверки полной даты, заданной как строка"
    ''' <summary>
    ''' Uses the same four formats in the same order as MakeDatefromString. It returns True if any
    ''' one of them parses and False if all four throw.
    ''' </summary>
    Public Function CheckFullDate(ByVal txt) As Boolean
        Dim DateTimeChk As Boolean
        Dim DateTimeValue As Date
        ' The text is parsed as it is, without trimming, and ParseExact without style flags allows
        ' no spaces before or after the date.
        Dim somedate As String = txt.text
        Try
            DateTimeValue = Date.ParseExact(somedate, "ddMMyy", Nothing)
            DateTimeChk = True
        Catch MyEx1 As Exception
            Try
                DateTimeValue = Date.ParseExact(somedate, "ddMMyyyy", Nothing)
                DateTimeChk = True
            Catch MyEx2 As Exception
                Try
                    DateTimeValue = Date.ParseExact(somedate, "dd.MM.yyyy", Nothing)
                    DateTimeChk = True
                Catch MyEx3 As Exception
                    Try
                        DateTimeValue = Date.ParseExact(somedate, "dd.MM.yy", Nothing)
                        DateTimeChk = True
                    Catch MyEx4 As Exception
                        DateTimeChk = False
                    End Try
                End Try
            End Try
        End Try
        Return DateTimeChk
    End Function
#End Region

#Region "Функция проверки строки s на возможность преобразования в Decimal"
    ''' <summary>
    ''' Returns True when Convert.ToDecimal can read the text under the current culture, whose
    ''' decimal separator the error messages call a comma. An empty string throws and gives False,
    ''' although callers check the length first anyway.
    ''' </summary>
    Public Function CheckDecimal(ByVal txt) As Boolean
        Dim s As String = txt.text
        Dim NumChk As Boolean
        Dim d_num As Decimal
        Try
            d_num = Convert.ToDecimal(s)
            NumChk = True
        Catch MyEx As Exception
            NumChk = False
        End Try
        Return NumChk
    End Function
#End Region

#Region "Функция проверки строки s на возможность преобразования в Integer"
    ''' <summary>
    ''' Returns True only when Convert.ToInt32 can read the text. Fractions, letters and values
    ''' outside the Int32 range throw and give False.
    ''' </summary>
    Public Function CheckInteger(ByVal txt) As Boolean
        Dim s As String = txt.text
        Dim NumChk As Boolean
        Dim d_num As Integer
        Try
            d_num = Convert.ToInt32(s)
            NumChk = True
        Catch MyEx As Exception
            NumChk = False
        End Try
        Return NumChk
    End Function
#End Region

End Class
