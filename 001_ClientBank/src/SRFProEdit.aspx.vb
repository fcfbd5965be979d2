' Edits one line of a draft certificate about incoming funds, or starts a new draft, as a server
' form backed by stored procedures. On first load the page fills the account, operation-code and
' passport lists. It then picks one of three modes from the request: update a line (NPP given),
' start a new draft (NewProject given), or add a line to the draft held in session. The hidden
' fields Priz_Save, SPR_ID_PROJECT_SAVE and NPP_SAVE carry the mode and the keys between
' postbacks. Save validates every field on the server, then inserts or updates; a zero return code
' re-reads the line through GetSpr, and any other code goes to MakeErrorMsg. Each data method
' reuses the shared con1/cmd1 fields and disposes them before returning, so these methods run
' strictly one after another.
Imports System.Data.SqlClient

Public Class SRFProEdit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Suffix added to the combined validation message in BtSave_Click and to the messages for
    ''' database codes 50, 60, 130, 140 and 200 in MakeErrorMsg.
    ''' </summary>
    Public MsgCntSave As String = " Сохранить невозможно!"
    ''' <summary>
    ''' Read again from the DBconn application setting at the start of every data method, not once
    ''' per page.
    ''' </summary>
    Protected conn_str As String

#Region " Код, автоматически добавленный конструктором веб-форм "

    'Вызов конструктора веб-форм.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Shared by all data methods: each one assigns a new connection and command here and disposes
    ''' both in its Finally block, so nothing may hold on to them between calls.
    ''' </summary>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents LblRegim As System.Web.UI.WebControls.Label
    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
    Protected WithEvents BtSave As System.Web.UI.WebControls.Button
    Protected WithEvents LblSpaces1 As System.Web.UI.WebControls.Label
    Protected WithEvents BtDelete As System.Web.UI.WebControls.Button
    Protected WithEvents LblSpaces2 As System.Web.UI.WebControls.Label
    Protected WithEvents BtClose As System.Web.UI.WebControls.Button
    Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
    Protected WithEvents LblSprIdPro As System.Web.UI.WebControls.Label
    Protected WithEvents NPP As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDSchet As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Data As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDKodValOper As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SumD As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDNPS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents KodValK As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblNameValK As System.Web.UI.WebControls.Label
    Protected WithEvents SumK As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimOper As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimCl As System.Web.UI.WebControls.TextBox
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Reset to "0" on the server after a successful insert or update; the client OnChange handlers
    ''' attached in Page_Load call Flag_Changes on edits.
    ''' </summary>
    Protected WithEvents Priz_Changes As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Id of the draft being edited. It is empty while a brand-new draft has not been saved yet,
    ''' and GetSpr, UpdateSpr and DeleteSpr all key on it.
    ''' </summary>
    Protected WithEvents SPR_ID_PROJECT_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents NPP_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' "I" sends Save to InsertSpr and "U" to UpdateSpr; a successful insert switches it to "U" so
    ''' a second Save updates that line.
    ''' </summary>
    Protected WithEvents Priz_Save As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Разместить здесь пользовательский код для инициализации страницы
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request; the list loading, mode choice and record loading happen only on the
    ''' first request, and postbacks keep the values the browser posts back.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Expiry set to zero and to one day in the past, plus the no-cache headers, so the browser
        ' asks for the form again instead of showing a stored copy.
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' The whole page needs the login data in session (NAMER, and rUser read by every query);
        ' Redirect with True ends the response here.
        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If

        Session("ActPage") = "SRFProEdit.aspx"
        ' The loaders select item 0 after binding, so running them on a postback would drop the
        ' user's choices.
        If Not IsPostBack Then
            LblSpaces1.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            LblSpaces2.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            ' The three lists must be filled before GetSpr or GetNumberSprPro, because both select
            ' list items by value and would find nothing in empty lists.
            ErrTxt.CssClass = "TextN"

            'Заполняем выпадающий список номеров счетов в валюте РФ
            GetListSchet()

            'Заполняем выпадающий список кодов видов валютной операции
            GetKodValOper()

            'Заполняем выпадающий список номеров паспортов сделок
            GetListPS()

            ' A non-empty NPP in the request means an existing line is being corrected; otherwise
            ' a new line is entered.
            If Request("NPP") <> "" Then 'Корректировка поступления валюты РФ проекта справки
                ' The draft id comes only from session here; without it the user is sent back to
                ' the list page.
                If Session("SprRFPro_ID") Is Nothing Then
                    Response.Redirect("SRFPro.aspx", True)
                End If
                Priz_Save.Value = "U"
                LblRegim.Text = "Корректировка поступления валюты РФ проекта справки"

                ' Both keys go into hidden fields before GetSpr, which reads them from there and
                ' not from the request.
                NPP_SAVE.Value = Request("NPP").ToString()
                SPR_ID_PROJECT_SAVE.Value = Session("SprRFPro_ID").ToString()

                'Выбираем поступление валюты РФ проекта справки
                GetSpr()
            Else
                ' Both remaining branches are inserts; they differ in whether a draft id already
                ' exists.
                Priz_Save.Value = "I"
                If Request("NewProject") <> "" Then
                    ' GetNumberSprPro checks NewProject in the request for itself and sends a null
                    ' draft id, so it agrees with this branch.
                    GetNumberSprPro()
                    ' An empty draft id makes InsertSpr leave out @SPR_ID_PROJECT; the new id then
                    ' comes back through @SPR_ID_PROJECT_NEW.
                    SPR_ID_PROJECT_SAVE.Value = ""
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод нового проекта справки о поступлении валюты РФ"

                    'Удаление скрываем
                    BtDelete.Visible = False
                    ' Hidden together with the Delete button, because nothing has been saved yet
                    ' that could be deleted.
                    LblSpaces2.Visible = False
                Else 'Ввод нового поступления валюты РФ проекта справки
                    ' New line in an existing draft: the draft id must be in session, the same as
                    ' for an update.
                    If Session("SprRFPro_ID") Is Nothing Then
                        Response.Redirect("SRFPro.aspx", True)
                    End If
                    GetNumberSprPro()
                    SPR_ID_PROJECT_SAVE.Value = Session("SprRFPro_ID").ToString()
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод нового поступления валюты РФ проекта справки"

                    'Удаление скрываем
                    BtDelete.Visible = False
                    LblSpaces2.Visible = False
                End If
            End If
            ' Only the first focus script registered under the key "SetFocus" in a request is
            ' rendered, so this default applies unless an earlier call already took the key.
            PageScriptSetFocus("DDSchet")
        End If
        'Событие OnClick для кнопки Delete
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"
        'Событие OnClick для кнопки Close
        BtClose.Attributes("OnClick") = "javascript:Ask_Before_Submit()"
        'Событие OnChange для полей - проверка на изменение введенных данных
        NPP.Attributes("OnChange") = "javascript:Flag_Changes()"
        ' Attached on every request, postbacks included, so every editable field marks the form as
        ' changed.
        DDSchet.Attributes("OnChange") = "javascript:Flag_Changes()"
        Data.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDKodValOper.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumD.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDNPS.Attributes("OnChange") = "javascript:Flag_Changes()"
        KodValK.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumK.Attributes("OnChange") = "javascript:Flag_Changes()"
        PrimCl.Attributes("OnChange") = "javascript:Flag_Changes()"

        'События клавиатуры
        NPP.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        ' Rewrites the Enter key code (13) to Tab (9), so pressing Enter in a field moves on
        ' instead of submitting the form; this relies on window.event.
        DDSchet.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        Data.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDKodValOper.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDNPS.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        KodValK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"

    End Sub
    ''' <summary>
    ''' Builds a SetFocus function that reaches the control as a member of the form Frm; pole must
    ''' be the control's client-side name.
    ''' </summary>
    Private Sub PageScriptSetFocus(ByVal pole As String)
        Page.RegisterStartupScript("SetFocus", "<script> function SetFocus() { document.Frm." + pole + ".focus();}</script>")
    End Sub
    ''' <summary>
    ''' Fills the account list for the bank and resident of the logged-in user. The value is
    ''' SCHET_ID and the text is N_SCHET, with the first item selected. An empty result shows an
    ''' error and makes the form read-only through StatusA.
    ''' </summary>
    Private Sub GetListSchet()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SCHET_RUB_SELECT"
        cmd1.Connection = con1
        ' The bank and resident ids come from the session row rUser as strings and are converted
        ' to Int when the command runs; every query on this page is limited by these two.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))

        Dim oDataAdapter As New SqlDataAdapter(cmd1)
        Dim oDataTable As New DataTable
        Try
            ' Fill opens the closed connection and closes it again itself, which is why no Open
            ' call comes before it.
            oDataAdapter.Fill(oDataTable)
            ' With no accounts, no valid value could be chosen, so the form turns read-only
            ' instead of letting the user fill it in.
            If oDataTable.Rows.Count <= 0 Then
                ErrTxt.Text = "В базе данных не найдены Номера счетов в валюте РФ! Обратитесь в Ваш банк<br>"
                ErrTxt.CssClass = "TextRed"
                StatusA()
            Else
                DDSchet.DataValueField = "SCHET_ID"
                DDSchet.DataTextField = "N_SCHET"
                DDSchet.DataSource = oDataTable
                DDSchet.DataBind()
                DDSchet.SelectedIndex = 0
            End If
        Catch oException
            ' Replaces any earlier message and keeps the current style.
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
        Finally
            ' The Finally block runs on both success and failure, so the connection is released
            ' even when Fill throws.
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    Private Sub GetKodValOper()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_VIDOP_SELECT"
        cmd1.Connection = con1
        Dim oDataAdapter As New SqlDataAdapter(cmd1)
        Dim oDataTable As New DataTable
        Try
            oDataAdapter.Fill(oDataTable)
            If oDataTable.Rows.Count <= 0 Then
                ErrTxt.Text = "В базе данных не найдены Коды видов валютных операций! Обратитесь в Ваш банк<br>"
                ErrTxt.CssClass = "TextRed"
                StatusA()
            Else
                DDKodValOper.DataValueField = "KOD"
                DDKodValOper.DataTextField = "KOD"
                DDKodValOper.DataSource = oDataTable
                DDKodValOper.DataBind()
                DDKodValOper.SelectedIndex = 0
            End If
        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
        Finally
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the passports for the user's bank and resident. The value is PS_ID; a negative value
    ''' is treated as no passport chosen, which Save rejects and the save methods would send as
    ''' null.
    ''' </summary>
    Private Sub GetListPS()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_PS_SPR_VAL_OPR"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))

        Dim oDataAdapter As New SqlDataAdapter(cmd1)
        Dim oDataTable As New DataTable
        Try
            oDataAdapter.Fill(oDataTable)
            If oDataTable.Rows.Count <= 0 Then
                ErrTxt.Text = "В базе данных не найдены Паспорта сделок! Обратитесь в Ваш банк<br>"
                ErrTxt.CssClass = "TextRed"
                StatusA()
            Else
                DDNPS.DataValueField = "PS_ID"
                DDNPS.DataTextField = "N_PS"
                DDNPS.DataSource = oDataTable
                DDNPS.DataBind()
                DDNPS.SelectedIndex = 0
            End If
        Catch oException
            ' Appends instead of replacing, so messages left by the two earlier loaders in the
            ' same request stay visible.
            ErrTxt.Text &= oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Gets the draft's display name (NAME_SPR) for LblSprIdPro. When a line is added to an
    ''' existing draft, it also preselects the account from the first returned row.
    ''' </summary>
    Private Sub GetNumberSprPro()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_GET_NOMER"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))

        ' True only when a line is added to an existing draft, the only case where the returned
        ' SCHET_ID is used to choose an account.
        Dim select1_ras As Boolean
        If Request("NewProject") <> "" Then
            select1_ras = False
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, DBNull.Value))
        Else 'Ввод нового поступления валюты РФ проекта справки
            select1_ras = True
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Session("SprRFPro_ID").ToString()))
        End If

        Dim oDataAdapter As New SqlDataAdapter(cmd1)
        Dim oDataTable As New DataTable
        Try
            oDataAdapter.Fill(oDataTable)
            ' Only a message is set; the style stays as it was and the form stays editable.
            If oDataTable.Rows.Count <= 0 Then
                ErrTxt.Text = "Ошибка при получении номера проекта справки!<BR>"
            Else
                If select1_ras Then
                    ' No account on the draft leaves the first item selected. An id missing from
                    ' the loaded list gives Nothing from FindByValue and -1 from IndexOf.
                    If oDataTable.Rows(0)("SCHET_ID") Is DBNull.Value Then
                        DDSchet.SelectedIndex = 0
                    Else
                        DDSchet.SelectedIndex = DDSchet.Items.IndexOf(DDSchet.Items.FindByValue(oDataTable.Rows(0)("SCHET_ID").ToString().Trim()))
                    End If
                End If
                LblSprIdPro.Text = oDataTable.Rows(0)("NAME_SPR").ToString()
            End If
        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the line keyed by the page's draft id (SPR_ID_PROJECT_SAVE) and NPP_SAVE, fills the form and shows the Save
    ''' and Delete buttons. Only the first returned row is used.
    ''' </summary>
    Private Sub GetSpr()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_GET_STR"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))
        ' The keys come from the hidden fields, so a number typed into the NPP box but not yet
        ' saved has no effect on which line loads.
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP_SAVE.Value.Trim().ToString()))

        Dim oDataAdapter As New SqlDataAdapter(cmd1)
        Dim oDataTable As New DataTable
        Try
            oDataAdapter.Fill(oDataTable)
            ' With no row there is nothing to edit, so Save and Delete are hidden and the form
            ' turns read-only.
            If oDataTable.Rows.Count <= 0 Then
                ' Такого не может быть никогда
                ErrTxt.Text = "Ошибка! Данных не найдено.<BR>"
                ErrTxt.CssClass = "TextRedN"
                BtSave.Visible = False
                'Удаление скрываем
                BtDelete.Visible = False
                LblSpaces1.Visible = False
                LblSpaces2.Visible = False
                StatusA()
            Else
                ' Shown again here because GetSpr also runs right after an insert, when the first
                ' load had hidden Delete.
                BtSave.Visible = True
                'Удаление показываем
                BtDelete.Visible = True
                LblSpaces1.Visible = True
                LblSpaces2.Visible = True

                LblSprIdPro.Text = oDataTable.Rows(0)("NAME_SPR").ToString()
                ' The box is reset to the saved number, so it matches NPP_SAVE after every load.
                NPP.Text = NPP_SAVE.Value.Trim().ToString()


                If oDataTable.Rows(0)("SCHET_ID") Is DBNull.Value Then
                    DDSchet.SelectedIndex = 0
                Else
                    DDSchet.SelectedIndex = DDSchet.Items.IndexOf(DDSchet.Items.FindByValue(oDataTable.Rows(0)("SCHET_ID").ToString().Trim()))
                End If

                If Not (oDataTable.Rows(0)("D_ZACH") Is DBNull.Value) Then
                    ' dd.MM.yyyy is one of the formats MakeDatefromString and CheckFullDate
                    ' accept, so a loaded date can be saved again as it stands.
                    Data.Text = Convert.ToDateTime(oDataTable.Rows(0)("D_ZACH").ToString()).ToString("dd.MM.yyyy")
                Else
                    Data.Text = ""
                End If

                If oDataTable.Rows(0)("KODOP") Is DBNull.Value Then
                    DDKodValOper.SelectedIndex = 0
                Else
                    ' The stored code is trimmed before lookup because its field may carry
                    ' trailing spaces that the list values do not have.
                    DDKodValOper.SelectedIndex = DDKodValOper.Items.IndexOf(DDKodValOper.Items.FindByValue(oDataTable.Rows(0)("KODOP").trim().ToString()))
                End If

                ' The format gives at least one whole digit, no group separators and exactly two
                ' decimals, so 0.5 shows as 0 plus ",50" or ".50" as the current culture decides.
                ' The same culture is used when CheckDecimal reads the value back.
                SumD.Text = Convert.ToDecimal(oDataTable.Rows(0)("SUM_RUB")).ToString("###############0.00")

                If oDataTable.Rows(0)("PS_ID") Is DBNull.Value Then
                    DDNPS.SelectedIndex = 0
                Else
                    DDNPS.SelectedIndex = DDNPS.Items.IndexOf(DDNPS.Items.FindByValue(oDataTable.Rows(0)("PS_ID").ToString().Trim()))
                End If
                ' NAME_VALK is filled only here; MakeErrorMsg clears it for code 50, and it is not
                ' sent back on save.
                KodValK.Text = oDataTable.Rows(0)("VALK").ToString()
                LblNameValK.Text = oDataTable.Rows(0)("NAME_VALK").ToString()
                SumK.Text = Convert.ToDecimal(oDataTable.Rows(0)("SUM_VALK")).ToString("###############0.00")

                ' PRIM_OPER is shown only: neither save method sends it, and StatusA does not
                ' change this box.
                PrimOper.Text = oDataTable.Rows(0)("PRIM_OPER").ToString()
                PrimCl.Text = oDataTable.Rows(0)("PRIM_CLIENT").ToString()

                ' Status "A" is an accepted draft, which opens read-only; so does a line whose lookup
                ' list came back empty (the list's loader made the form read-only already).
                If oDataTable.Rows(0)("STATUS").ToString().Trim() = "A" Or DDSchet.Items.Count = 0 Or DDKodValOper.Items.Count = 0 Or DDNPS.Items.Count = 0 Then
                    StatusA()
                End If
            End If
        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    Private Sub InsertSpr()
        Dim date_tmp As DateTime
        Dim Sum_tmp As Decimal
        Dim oException As Exception

        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_INSERT"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))

        'Номер проекта справки
        If SPR_ID_PROJECT_SAVE.Value.Trim().ToString() <> "" Then
            ' When the draft id is empty, the parameter is left out entirely rather than sent as
            ' DBNull.
            cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        End If
        ' Sent as typed; BtSave_Click has already checked that it is a positive integer.
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP.Text.ToString()))
        cmd1.Parameters.Add(New SqlParameter("@SCHET_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SCHET_ID", DataRowVersion.Current, DDSchet.SelectedValue.ToString()))
        'Дата зачисления
        If Not (Data.Text.Trim().ToString() = "") Then
            ' Validation has already matched one of MakeDatefromString's four formats, so the
            ' parse succeeds here.
            date_tmp = MakeDatefromString(Data)
            cmd1.Parameters.Add(New SqlParameter("@D_ZACH", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_ZACH", DataRowVersion.Current, date_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@D_ZACH", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_ZACH", DataRowVersion.Current, DBNull.Value))
        End If
        cmd1.Parameters.Add(New SqlParameter("@KODOP", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "KODOP", DataRowVersion.Current, DDKodValOper.SelectedValue.ToString()))
        'Сумма платежа в рублях
        If Not (SumD.Text.Trim().ToString() = "") Then
            ' Converted with the current culture, the same way CheckDecimal accepted it.
            Sum_tmp = Convert.ToDecimal(SumD.Text.Trim())
            cmd1.Parameters.Add(New SqlParameter("@SUM_RUB", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_RUB", DataRowVersion.Current, Sum_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUM_RUB", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_RUB", DataRowVersion.Current, DBNull.Value))
        End If
        ' SelectedValue is a string compared to a number, so Visual Basic converts it to a number
        ' first; a negative id goes to the database as null.
        If DDNPS.SelectedValue < 0 Then
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, DBNull.Value))
        Else
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, DDNPS.SelectedValue))
        End If

        'Код валюты цены контракта
        If Not (KodValK.Text.Trim().ToString() = "") Then
            ' Char(3): validation has already rejected codes shorter than three characters.
            cmd1.Parameters.Add(New SqlParameter("@VALK", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALK", DataRowVersion.Current, KodValK.Text.Trim().ToString()))
        Else
            cmd1.Parameters.Add(New SqlParameter("@VALK", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALK", DataRowVersion.Current, DBNull.Value))
        End If
        'Сумма в валюте цены контракта
        If Not (SumK.Text.Trim().ToString() = "") Then
            Sum_tmp = Convert.ToDecimal(SumK.Text.Trim())
            cmd1.Parameters.Add(New SqlParameter("@SUM_VALK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_VALK", DataRowVersion.Current, Sum_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUM_VALK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_VALK", DataRowVersion.Current, DBNull.Value))
        End If
        ' Примечание клиента
        If Not (PrimCl.Text.Trim().ToString() = "") Then
            ' An empty note is left out instead of sent as DBNull, the same as in UpdateSpr.
            cmd1.Parameters.Add(New SqlParameter("@PRIM_CLIENT", SqlDbType.VarChar, 300, ParameterDirection.Input, True, 0, 0, "PRIM_CLIENT", DataRowVersion.Current, PrimCl.Text.Trim().ToString()))
        End If

        ' Output code: 0 is success, and any other value is turned into a message by MakeErrorMsg.
        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT_NEW", SqlDbType.Int, 4, ParameterDirection.Output, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, Nothing))
        Try
            ' ExecuteNonQuery, unlike Fill, needs an open connection.
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()

            ' The output value is compared and passed on through late binding, since Value is
            ' typed Object.
            If cmd1.Parameters("@RC").Value = 0 Then
                ' From now on the page is in update mode, so the next Save corrects this line
                ' instead of inserting a duplicate.
                Priz_Save.Value = "U"
                Priz_Changes.Value = "0"
                LblRegim.Text = "Корректировка поступления валюты РФ проекта справки"

                ' The message depends on whether a draft existed before this insert or was just
                ' created by it.
                If SPR_ID_PROJECT_SAVE.Value.Trim().ToString() <> "" Then
                    ErrTxt.Text = "Поступление валюты РФ проекта справки успешно добавлено в базу данных<br> " + _
                     "Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                Else
                    ErrTxt.Text = "Проект справки успешно добавлен в базу данных<br> " + _
                    "Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                End If

                ErrTxt.CssClass = "TextB"

                'Получаем параметры для обновления
                NPP_SAVE.Value = NPP.Text.ToString()
                ' GetSpr reads the draft id from SPR_ID_PROJECT_SAVE and the line number from
                ' NPP_SAVE, so both must hold the new keys before it runs. The id is taken from
                ' @SPR_ID_PROJECT_NEW in both insert modes, so the procedure has to fill it even
                ' when the line goes into an existing draft.
                SPR_ID_PROJECT_SAVE.Value = cmd1.Parameters("@SPR_ID_PROJECT_NEW").Value
                ' Keeping the session in step lets later requests that read SprRFPro_ID, such as
                ' reopening this page, work on the new draft.
                Session("SprRFPro_ID") = SPR_ID_PROJECT_SAVE.Value.Trim().ToString()

                'Выбираем поступление валюты РФ проекта справки
                GetSpr()
            Else
                ' The database refused the line; the form keeps the user's input so it can be
                ' corrected.
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If

        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            ' Close is called again in case the Try block threw before its own Close; closing a
            ' closed connection is allowed.
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    Private Sub UpdateSpr()
        Dim date_tmp As DateTime
        Dim Sum_tmp As Decimal
        Dim oException As Exception

        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_UPDATE"
        cmd1.Connection = con1

        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))

        'Номер проекта справки
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP.Text.ToString()))
        'Номер пп оригинал
        cmd1.Parameters.Add(New SqlParameter("@NPP_ORIGINAL", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP_ORIGINAL", DataRowVersion.Current, NPP_SAVE.Value.Trim().ToString()))
        'Номер счета в рублях
        cmd1.Parameters.Add(New SqlParameter("@SCHET_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SCHET_ID", DataRowVersion.Current, DDSchet.SelectedValue.ToString()))
        'Дата зачисления
        If Not (Data.Text.Trim().ToString() = "") Then
            date_tmp = MakeDatefromString(Data)
            cmd1.Parameters.Add(New SqlParameter("@D_ZACH", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_ZACH", DataRowVersion.Current, date_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@D_ZACH", SqlDbType.SmallDateTime, 8, ParameterDirection.Input, True, 0, 0, "D_ZACH", DataRowVersion.Current, DBNull.Value))
        End If
        'Код вида валютной операции
        cmd1.Parameters.Add(New SqlParameter("@KODOP", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "KODOP", DataRowVersion.Current, DDKodValOper.SelectedValue.ToString()))
        'Сумма Платежа в рублях
        If Not (SumD.Text.Trim().ToString() = "") Then
            Sum_tmp = Convert.ToDecimal(SumD.Text.Trim())
            cmd1.Parameters.Add(New SqlParameter("@SUM_RUB", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_RUB", DataRowVersion.Current, Sum_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUM_RUB", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_RUB", DataRowVersion.Current, DBNull.Value))
        End If
        If DDNPS.SelectedValue < 0 Then
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, DBNull.Value))
        Else
            cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, DDNPS.SelectedValue))
        End If

        'Код валюты цены контракта
        If Not (KodValK.Text.Trim().ToString() = "") Then
            ' An empty contract currency code is left out here, while InsertSpr sends it as
            ' DBNull.
            cmd1.Parameters.Add(New SqlParameter("@VALK", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALK", DataRowVersion.Current, KodValK.Text.Trim().ToString()))
        End If
        'Сумма в валюте цены контракта
        If Not (SumK.Text.Trim().ToString() = "") Then
            Sum_tmp = Convert.ToDecimal(SumK.Text.Trim())
            cmd1.Parameters.Add(New SqlParameter("@SUM_VALK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_VALK", DataRowVersion.Current, Sum_tmp))
        Else
            cmd1.Parameters.Add(New SqlParameter("@SUM_VALK", SqlDbType.Decimal, 16, ParameterDirection.Input, True, 0, 0, "SUM_VALK", DataRowVersion.Current, DBNull.Value))
        End If
        'Примечание клиента
        If Not (PrimCl.Text.Trim().ToString() = "") Then
            cmd1.Parameters.Add(New SqlParameter("@PRIM_CLIENT", SqlDbType.VarChar, 300, ParameterDirection.Input, True, 0, 0, "PRIM_CLIENT", DataRowVersion.Current, PrimCl.Text.Trim().ToString()))
        End If

        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))
        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()

            ' The mode stays "U"; only the change flag and the message change.
            If cmd1.Parameters("@RC").Value = 0 Then
                Priz_Changes.Value = "0"
                ErrTxt.Text = "Изменения успешно записаны в базу данных.<br> " + _
                 "Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                ErrTxt.CssClass = "TextB"
                ' NPP_SAVE must hold the new number before GetSpr, which loads by that field.
                NPP_SAVE.Value = NPP.Text.ToString()
                'Выбираем снова поступление валюты РФ проекта справки
                GetSpr()
            Else
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If

        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the line by the page's draft id and NPP_SAVE, not by the number typed into the NPP
    ''' box.
    ''' </summary>
    Private Sub DeleteSpr()
        Dim oException As Exception
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_RUB_PROJECT_DELETE_STR"
        cmd1.Connection = con1
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString()))
        cmd1.Parameters.Add(New SqlParameter("@SPR_ID_PROJECT", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "SPR_ID_PROJECT", DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        ' NPP_SAVE, not the NPP box, so a number changed but not saved cannot point the delete at
        ' a different line.
        cmd1.Parameters.Add(New SqlParameter("@NPP", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "NPP", DataRowVersion.Current, NPP_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New SqlParameter("@RC", SqlDbType.Int, 4, ParameterDirection.Output, False, 0, 0, "RC", DataRowVersion.Current, Nothing))

        Try
            con1.Open()
            cmd1.ExecuteNonQuery()
            con1.Close()

            ' After a successful delete, this line no longer exists to show, so control goes back
            ' to the list page.
            If cmd1.Parameters("@RC").Value = 0 Then
                'Поступление валюты РФ проекта справки в базе данных удалено
                'Выбираем снова Список поступления валюты РФ проекта справки
                Response.Redirect("SRFPro.aspx", True)
            Else
                MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End If

        Catch oException
            ErrTxt.Text = oException.Message.ToString() + "<BR>"
            ErrTxt.CssClass = "TextRed"
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Starts with a generic message that includes the raw code, then replaces it for each known
    ''' code; unknown codes keep the generic text.
    ''' </summary>
    Private Sub MakeErrorMsg(ByVal ErrCode As Integer)
        ErrTxt.Text = "Внимание! Необработанная ошибка обращения к базе данных! " + ErrCode.ToString()
        ErrTxt.CssClass = "TextRedN"
        ' Codes 50, 60, 130 and 200 also move focus to the field at fault, and code 140 makes the
        ' form read-only.
        Select Case ErrCode
            Case 10
                ErrTxt.Text = "Ошибка! Невозможно сохранить изменения!"
            Case 11
                ErrTxt.Text = "Ошибка! Невозможно удалить запись!"
            Case 50
                ErrTxt.Text = "Ошибка! Код валюты цены контракта не найден в справочнике!" + MsgCntSave
                ' The name shown next to the currency code belongs to the rejected code, so it is
                ' cleared.
                LblNameValK.Text = ""
                PageScriptSetFocus("KodValK")
            Case 60
                ErrTxt.Text = "Ошибка! Код вида валютной операции не найден в справочнике!" + MsgCntSave
                PageScriptSetFocus("DDKodValOper")
            Case 130
                ErrTxt.Text = "Ошибка! Дублирование порядковых номеров строк в справке!" + MsgCntSave
                PageScriptSetFocus("NPP")
            Case 140
                ErrTxt.Text = "Ошибка! Проект справки имеет статус ''ПРИНЯТ'', внесение изменений запрещено!" + MsgCntSave
                ' The draft is accepted, so further edits would fail too; the form switches to
                ' view mode.
                StatusA()
            Case 200
                ErrTxt.Text = "Ошибка! Указанный Код валюты цены контракта не совпадает с кодом валюты цены контракта, указанным в Паспорте сделки!" + MsgCntSave
                PageScriptSetFocus("KodValK")
        End Select
    End Sub
    ''' <summary>
    ''' Switches the form to view mode: hides Save and Delete with their spacers, makes text boxes
    ''' read-only and disables the lists, and changes the Close button's click script.
    ''' </summary>
    Private Sub StatusA()
        BtClose.Attributes("OnClick") = "javascript:Dont_Ask_Before_Submit()"
        LblRegim.Text = "Просмотр валютной операции проекта справки"
        BtSave.Visible = False
        BtDelete.Visible = False
        LblSpaces1.Visible = False
        LblSpaces2.Visible = False

        ' Text boxes use ReadOnly while drop-down lists use Enabled, because DropDownList has no
        ' ReadOnly property.
        NPP.ReadOnly = True
        DDSchet.Enabled = False
        Data.ReadOnly = True
        DDKodValOper.Enabled = False
        SumD.ReadOnly = True
        DDNPS.Enabled = False
        KodValK.ReadOnly = True
        SumK.ReadOnly = True
        PrimCl.ReadOnly = True
    End Sub
    ''' <summary>
    ''' The redirect happens only when the request carries Priz_Delete equal to "1"; otherwise the
    ''' postback just clears the message and shows the form again.
    ''' </summary>
    Private Sub BtClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtClose.Click
        ErrTxt.Text = ""

        ' Проверяем - не удаление?
        If Request("Priz_Delete") = "1" Then
            Response.Redirect("SRFPro.aspx", True)
        End If
    End Sub
    ''' <summary>
    ''' DeleteSpr runs only when the posted Priz_Delete is "1"; any other value leaves the line
    ''' untouched.
    ''' </summary>
    Private Sub BtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        ErrTxt.Text = ""

        'Удаляем поступление валюты РФ проекта справки
        If Request("Priz_Delete") = "1" Then
            DeleteSpr()
        End If
    End Sub
    Private Sub BtSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSave.Click
        ' Each check appends its message to ErrFlt, and is_focus lets only the first failing field
        ' take focus.
        Dim is_focus As Boolean = True
        'Ошибок нет
        ErrFlt.Text = ""
        ErrTxt.Text = ""

        'Проверяем если что-нибудь не так на форме
        'Проверка номер счета, не должен быть пстым
        If (DDSchet.SelectedValue < 0) Then ErrFlt.Text &= "Ошибка! Необходимо выбрать Номер счёта!<br>" : If is_focus Then PageScriptSetFocus("DDSchet") : is_focus = False

        ' The three number checks repeat the earlier conditions, so at most one of them fires: ""
        ' fails the first, "abc" the second, "0" or "-5" the third. The <= 0 comparison converts
        ' the string and runs only after CheckInteger passed.
        If (Len(NPP.Text.Trim()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Номер п/п!<br>" : If is_focus Then PageScriptSetFocus("NPP") : is_focus = False
        If (Len(NPP.Text.Trim()) > 0) And (Me.CheckInteger(NPP) = False) Then ErrFlt.Text &= "Ошибка! Номер п/п должен содержать только цифры!<br>" : If is_focus Then PageScriptSetFocus("NPP") : is_focus = False
        If (Len(NPP.Text.Trim()) > 0) And (Me.CheckInteger(NPP) = True) AndAlso NPP.Text.Trim() <= 0 Then ErrFlt.Text &= "Ошибка! Номер п/п должен быть больше нуля!<br>" : If is_focus Then PageScriptSetFocus("NPP") : is_focus = False

        ' The date must be present, match one of the four accepted formats and not lie after the
        ' current moment. MakeDatefromString runs only after CheckFullDate succeeded, so its own
        ' error text is not triggered here.
        If (Len(Data.Text.Trim()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Дата зачисления!<br>" : If is_focus Then PageScriptSetFocus("Data") : is_focus = False
        If (Len(Data.Text.Trim()) > 0) And (Me.CheckFullDate(Data) = False) Then ErrFlt.Text &= "Ошибка! Неверная Дата зачисления! Формат даты: ДДММГГ<br>" : If is_focus Then PageScriptSetFocus("Data") : is_focus = False
        If (Len(Data.Text.Trim()) > 0) And (Me.CheckFullDate(Data) = True) AndAlso (Me.MakeDatefromString(Data) > Now()) Then ErrFlt.Text &= "Ошибка! Дата зачисления не может быть больше текущей даты! <br>" : If is_focus Then PageScriptSetFocus("Data") : is_focus = False

        ' An empty operation code value counts as no choice.
        If (Len(DDKodValOper.SelectedValue.Trim().ToString()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо выбрать Код вида валютной операции!<br>" : If is_focus Then PageScriptSetFocus("DDKodValOper") : is_focus = False

        ' Same three-step pattern as the line number: present, a valid decimal, not negative; zero
        ' is allowed.
        If (Len(SumD.Text.Trim()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма платежа в рублях!<br>" : If is_focus Then PageScriptSetFocus("SumD") : is_focus = False
        If (Len(SumD.Text.Trim()) > 0) And (Me.CheckDecimal(SumD) = False) Then ErrFlt.Text &= "Ошибка! Неверная Сумма платежа в рублях! Разделитель дробной части - запятая.<br>" : If is_focus Then PageScriptSetFocus("SumD") : is_focus = False
        If (Len(SumD.Text.Trim()) > 0) And (Me.CheckDecimal(SumD) = True) AndAlso (SumD.Text.Trim() < 0) Then ErrFlt.Text &= "Ошибка! Сумма платежа в рублях не может быть отрицательным числом!<br>" : If is_focus Then PageScriptSetFocus("SumD") : is_focus = False

        ' A negative passport id means no passport was chosen.
        If (DDNPS.SelectedValue < 0) Then ErrFlt.Text &= "Ошибка! Необходимо выбрать Номер Паспорта сделки!<br>" : If is_focus Then PageScriptSetFocus("DDNPS") : is_focus = False

        If (Len(KodValK.Text.Trim()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Валюта цены контракта!<br>" : If is_focus Then PageScriptSetFocus("KodValK") : is_focus = False

        ' Codes of one or two characters are rejected.
        If (Len(KodValK.Text.Trim()) > 0) And (Len(KodValK.Text.Trim()) < 3) Then ErrFlt.Text &= "Ошибка! Поле Валюта цены контракта должно содержать три символа!<br>" : If is_focus Then PageScriptSetFocus("KodValK") : is_focus = False

        If (Len(SumK.Text.Trim()) = 0) Then ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма в валюте цены контракта!<br>" : If is_focus Then PageScriptSetFocus("SumK") : is_focus = False
        If (Len(SumK.Text.Trim()) > 0) And (Me.CheckDecimal(SumK) = False) Then ErrFlt.Text &= "Ошибка! Неверная Сумма в валюте цены контракта! Разделитель дробной части - запятая.<br>" : If is_focus Then PageScriptSetFocus("SumK") : is_focus = False
        If (Len(SumK.Text.Trim()) > 0) And (Me.CheckDecimal(SumK) = True) AndAlso (SumK.Text.Trim() < 0) Then ErrFlt.Text &= "Ошибка! Сумма в валюте цены контракта не может быть отрицательным числом!<br>" : If is_focus Then PageScriptSetFocus("SumK") : is_focus = False

        ' With code "643" both sums must be equal as decimals, and with any other code they must
        ' differ. For example 100 and "100,00" are equal, so they pass under "643" and are
        ' rejected under any other code.
        If (Len(KodValK.Text.Trim()) > 0) And (KodValK.Text.Trim().ToString() = "643") And (Len(SumD.Text.Trim()) > 0) And (Me.CheckDecimal(SumD) = True) And (Len(SumK.Text.Trim()) > 0) And (Me.CheckDecimal(SumK) = True) AndAlso (Convert.ToDecimal(SumD.Text) <> Convert.ToDecimal(SumK.Text)) Then ErrFlt.Text &= "Ошибка! Разные значения суммы платежа в рублях и в валюте цены контракта при одинаковых валютах!<br>" : If is_focus Then PageScriptSetFocus("SumD") : is_focus = False
        If (Len(KodValK.Text.Trim()) > 0) And (KodValK.Text.Trim().ToString() <> "643") And (Len(SumD.Text.Trim()) > 0) And (Me.CheckDecimal(SumD) = True) And (Len(SumK.Text.Trim()) > 0) And (Me.CheckDecimal(SumK) = True) AndAlso (Convert.ToDecimal(SumD.Text) = Convert.ToDecimal(SumK.Text)) Then ErrFlt.Text &= "Ошибка! Одинаковые значения суммы платежа в рублях и в валюте цены контракта при разных валютах!<br>" : If is_focus Then PageScriptSetFocus("SumD") : is_focus = False

        ' Nothing is written unless every check passed; Priz_Save then chooses insert or update.
        If ErrFlt.Text.Trim().ToString() = "" Then
            If Priz_Save.Value.ToString() = "I" Then
                InsertSpr()
            Else
                UpdateSpr()
            End If
        Else
            ErrFlt.Text &= MsgCntSave
        End If
    End Sub
    ''' <summary>
    ''' Tries ddMMyy, ddMMyyyy, dd.MM.yyyy and dd.MM.yy in turn on the trimmed text, using the
    ''' current culture. A six-digit entry can match only the first format and an eight-digit one
    ''' only the second. If none matches, it sets an error and returns the default Date value.
    ''' </summary>
    Function MakeDatefromString(ByVal txt As Object) As Date
        Dim ret_date As Date
        ' txt is typed Object and its Text property is reached by late binding, so any control
        ' with a Text property can be passed.
        Dim s As String = txt.text.trim()
        Try
            ret_date = Date.ParseExact(s, "ddMMyy", Nothing)
            MakeDatefromString = ret_date
        Catch ex1 As Exception
            Try
                ret_date = Date.ParseExact(s, "ddMMyyyy", Nothing)
                MakeDatefromString = ret_date
            Catch ex2 As Exception

                Try
                    ret_date = Date.ParseExact(s, "dd.MM.yyyy", Nothing)
                    MakeDatefromString = ret_date
                Catch ex3 As Exception

                    Try
                        ret_date = Date.ParseExact(s, "dd.MM.yy", Nothing)
                        MakeDatefromString = ret_date
                    Catch ex5 As Exception
                        ErrTxt.Text = "Ошибка! Неверная дата MakeDatefromString!"
                        ErrTxt.CssClass = "TextRedN"
                    End Try
                End Try

            End Try
        End Try
    End Function
    ''' <summary>
    ''' Checks the same four formats in the same order as MakeDatefromString and returns whether any
    ''' matched; the text is used without trimming.
    ''' </summary>
    Function CheckFullDate(ByVal txt As Object) As Boolean
        Dim ret_date As Date
        Dim s As String = txt.text
        Try
            ret_date = Date.ParseExact(s, "ddMMyy", Nothing)
            CheckFullDate = True
        Catch ex1 As Exception
            Try
                ret_date = Date.ParseExact(s, "ddMMyyyy", Nothing)
                CheckFullDate = True
            Catch ex2 As Exception

                Try
                    ret_date = Date.ParseExact(s, "dd.MM.yyyy", Nothing)
                    CheckFullDate = True
                Catch ex3 As Exception

                    Try
                        ret_date = Date.ParseExact(s, "dd.MM.yy", Nothing)
                        CheckFullDate = True
                    Catch ex5 As Exception
                        CheckFullDate = False
                    End Try
                End Try

            End Try
        End Try
    End Function
    ''' <summary>
    ''' True when Convert.ToDecimal accepts the text under the current culture, so which decimal
    ''' separator passes depends on that culture.
    ''' </summary>
    Function CheckDecimal(ByVal txt As Object) As Boolean
        Dim d_num As Decimal
        Dim s As String = txt.text
        Try
            d_num = Convert.ToDecimal(s)
            CheckDecimal = True
        Catch ex1 As Exception
            CheckDecimal = False
        End Try
    End Function
    Function CheckInteger(ByVal txt As Object) As Boolean
        Dim d_num As Integer
        Dim s As String = txt.text
        Try
            d_num = Convert.ToInt32(s)
            CheckInteger = True
        Catch ex1 As Exception
            CheckInteger = False
        End Try
    End Function
End Class
