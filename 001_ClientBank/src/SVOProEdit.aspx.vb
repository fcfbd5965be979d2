' Creates, edits and deletes one row of a project in the database through stored procedures over
' SqlClient; each row is keyed by a project id and a row number. On the first request Page_Load
' fills three drop-down lists. It then picks one of three modes from the query string and session:
' edit an existing row, add the first row of a new project, or add a row to the project held in
' Session("SprVOPro_ID"). The mode and the row's keys travel between requests in hidden fields,
' which GetSpr, InsertSpr, UpdateSpr and DeleteSpr read. BtSave_Click validates the fields before
' either write runs. Each write then reloads the row through GetSpr on success, or turns the
' procedure's result code into a message through MakeErrorMsg, and StatusA switches the form to
' view-only when the row may not be changed.
Imports System.Data.SqlClient
''' <summary>
''' Every database call reads BANK_ID and RESIDENT_ID from the row stored in Session("rUser"), so a
''' session that passes the NAMER check must also carry that row.
''' </summary>
Public Class SVOProEdit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shared connection that each data method replaces with a new one and disposes in its Finally
    ''' block; nothing keeps it open between calls.
    ''' </summary>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Shared command rebuilt by each data method. Because GetSpr replaces it, a caller that still
    ''' needs its own command's output parameters has to read them before calling GetSpr.
    ''' </summary>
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
    Protected WithEvents Data As System.Web.UI.WebControls.TextBox
    Protected WithEvents KodValD As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblNameValD As System.Web.UI.WebControls.Label
    Protected WithEvents SumD As System.Web.UI.WebControls.TextBox
    Protected WithEvents KodValK As System.Web.UI.WebControls.TextBox
    Protected WithEvents LblNameValK As System.Web.UI.WebControls.Label
    Protected WithEvents SumK As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimOper As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimCl As System.Web.UI.WebControls.TextBox
    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Change marker: the OnChange handlers attached in Page_Load call the client function
    ''' Flag_Changes, and the server resets this value to "0" after each successful insert or
    ''' update.
    ''' </summary>
    Protected WithEvents Priz_Changes As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents SPR_ID_PROJECT_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents NPP_SAVE As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Save mode read by BtSave_Click: "I" runs InsertSpr, any other value runs UpdateSpr. Both add
    ''' modes start with "I", and a successful InsertSpr switches it to "U".
    ''' </summary>
    Protected WithEvents Priz_Save As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pFlt As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents NUved As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDSchet As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DDKodValOper As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DataRez As System.Web.UI.WebControls.TextBox
    Protected WithEvents NRez As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDNPS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DDNaprPlat As System.Web.UI.WebControls.DropDownList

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
    ''' Suffix appended to every validation summary in BtSave_Click and to most result-code messages
    ''' in MakeErrorMsg.
    ''' </summary>
    Public MsgCntSave As String = " Сохранить невозможно!"
    ''' <summary>
    ''' Reassigned from the DBconn application setting at the start of every data method.
    ''' </summary>
    Protected conn_str As String
#Region "Page_Load"
    ''' <summary>
    ''' Runs on every request. It disables caching, checks the session and records this page in
    ''' Session("ActPage"). It initialises the form only on the first request and reattaches the
    ''' client-side handlers on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Сброс кэша страницы
        Response.Expires = 0
        ' An expiry set to the previous day, together with the no-cache headers below, makes the
        ' browser ask the server again instead of showing a stored copy of the form.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Date.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        'Проверка авторизации пользователя
        If Session("NAMER") Is Nothing Then
            ' Passing True ends the request here, so nothing below runs for a session without
            ' NAMER.
            Response.Redirect("EndSession.aspx", True)
        End If

        'Установка признаков ССЫЛКА ОБРАТНО! и ТЕКУЩАЯ СТРАНИЦА
        Session("ActPage") = "SVOProEdit.aspx"
        'ИНИЦИАЛИЗАЦИЯ СТРАНИЦЫ
        If Not (IsPostBack) Then
            LblSpaces1.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            LblSpaces2.Text = "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            ' ErrTxt starts in the plain style. The list loaders below append to it with &=, so
            ' messages from several of them accumulate. The lists must be bound before GetSpr
            ' runs, because GetSpr selects their items by value and an unbound list has nothing to
            ' match.
            ErrTxt.CssClass = "TextN"
            'Заполнение выпадающего списка Номера счетов
            GetListSchet()
            'Заполнение выпадающего списка Кода валютной операции
            GetKodValOper()
            'Заполнение выпадающего списка Признака нерезидентности
            GetListPS()

            'Если выбрана операция просмотра или изменения расчётного документа
            If Not Request("NPP") = "" Then
                ' Edit mode needs both the NPP query value and the project id in the session;
                ' without the id the user is sent back to SVOPro.aspx.
                If Session("SprVOPro_ID") Is Nothing Then Response.Redirect("SVOPro.aspx", True)
                Priz_Save.Value = "U"
                LblRegim.Text = "Корректировка валютной операции проекта справки"
                ' Both keys are copied into hidden fields before GetSpr, which reads them to find
                ' the row; later postbacks use these hidden values rather than the query string.
                NPP_SAVE.Value = Request("NPP").ToString

                SPR_ID_PROJECT_SAVE.Value = Session("SprVOPro_ID").ToString
                'Заполнение полей формы 
                GetSpr()
            Else
                ' Both add modes start as inserts. The NewProject query value decides whether a
                ' new project is started or a row is added to the session's project.
                Priz_Save.Value = "I"
                'Если выбрана операция ввода нового проекта справки
                If Not (Request("NewProject") = "") Then
                    'Получение номера проекта справки
                    GetNumberSprPro()
                    ' An empty project id tells InsertSpr to leave @SPR_ID_PROJECT out. Delete is
                    ' hidden because nothing has been saved yet.
                    SPR_ID_PROJECT_SAVE.Value = ""
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод нового проекта справки о валютных операциях"
                    BtDelete.Visible = False
                    LblSpaces2.Visible = False
                Else 'Если выбрана операция ввода новой справки
                    ' Adding a row to an existing project needs its id from the session;
                    ' GetNumberSprPro reads the same session value.
                    If Session("SprVOPro_ID") Is Nothing Then Response.Redirect("SVOPro.aspx", True)
                    'Получение номера проекта справки
                    GetNumberSprPro()
                    ' NPP_SAVE stays empty until the first successful insert stores the new row's
                    ' number.
                    SPR_ID_PROJECT_SAVE.Value = Session("SprVOPro_ID").ToString
                    NPP_SAVE.Value = ""
                    LblRegim.Text = "Ввод новой валютной операции проекта справки"
                    BtDelete.Visible = False
                    LblSpaces2.Visible = False
                End If
            End If
            'Установка фокуса 
            PageScriptSetFocus("NPP")
        End If

        ' These handlers are attached on every request, not only the first. Delete and Close first
        ' run client functions; their server handlers act only when the posted Priz_Delete value
        ' is "1".
        BtDelete.Attributes("OnClick") = "javascript:Delete_Click()"
        BtClose.Attributes("OnClick") = "javascript:Ask_Before_Submit()" 'дополнительный запрос при закрытии страницы

        'установка признака внесения исправлений в форму
        NPP.Attributes("OnChange") = "javascript:Flag_Changes()"
        NUved.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDSchet.Attributes("OnChange") = "javascript:Flag_Changes()"
        Data.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDNaprPlat.Attributes("OnChange") = "javascript:Flag_Changes()"
        DDKodValOper.Attributes("OnChange") = "javascript:Flag_Changes()"
        KodValD.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumD.Attributes("OnChange") = "javascript:Flag_Changes()"
        ' DataRez and NRez use onpropertychange instead of OnChange, so Flag_Changes runs whenever
        ' their value property changes, not only when an edit is committed.
        DataRez.Attributes("onpropertychange") = "javascript:Flag_Changes()"
        NRez.Attributes("onpropertychange") = "javascript:Flag_Changes()"
        DDNPS.Attributes("OnChange") = "javascript:Flag_Changes()"
        KodValK.Attributes("OnChange") = "javascript:Flag_Changes()"
        SumK.Attributes("OnChange") = "javascript:Flag_Changes()"
        PrimCl.Attributes("OnChange") = "javascript:Flag_Changes()"

        ' Key code 13 (Enter) is rewritten to 9 (Tab) through window.event, so pressing Enter in
        ' these controls moves on to the next field instead of submitting the form.
        NPP.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        NUved.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDSchet.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        Data.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDNaprPlat.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDKodValOper.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        KodValD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumD.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DataRez.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        NRez.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        DDNPS.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        KodValK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
        SumK.Attributes("onkeydown") = "javascript:if (window.event.keyCode == 13) {event.keyCode = 9;}"
    End Sub

#End Region

#Region " Установка фокуса на нужную строку формы "
    ''' <summary>
    ''' Registers a script that defines SetFocus() to focus the named form element; the script only
    ''' defines the function. Because the key is always "SetFocus", the first registration in a
    ''' request wins and later calls in the same request add nothing.
    ''' </summary>
    Private Sub PageScriptSetFocus(ByVal pole As String)
        Page.RegisterStartupScript("SetFocus", _
        "<script> function SetFocus() { document.Frm." + pole + ".focus();}</script>")
    End Sub
#End Region

#Region "Заполнение выпадающего списка НОМЕРА СЧЕТОВ"
    ''' <summary>
    ''' Fills DDSchet with the accounts that W3_SCHET_SELECT returns for the session's bank and
    ''' resident, using SCHET_ID as value and N_SCHET as text, and preselects the first. An empty
    ''' result makes the whole form view-only through StatusA, since BtSave_Click requires an
    ''' account.
    ''' </summary>
    Private Sub GetListSchet()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        ' The connection is not opened here. SqlDataAdapter.Fill opens a closed connection itself
        ' and closes it again, so the Close in Finally does nothing in the normal case.
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SCHET_SELECT" 'Хранимая процедура
        cmd1.Connection = con1

        ' Both ids are taken as strings from the Session("rUser") row. SqlClient converts them to
        ' Int when Fill runs, so a value that does not convert fails inside the Try and is
        ' reported by the Catch.
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        Dim sdaSchet As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dsSchet As DataTable = New DataTable

        Try
            sdaSchet.Fill(dsSchet)

            ' Exit Sub inside Try still runs the Finally block, so the adapter, table, command and
            ' connection are disposed on every path.
            If dsSchet.Rows.Count <= 0 Then
                ErrTxt.Text &= "В базе данных не найдены Номера счетов! Обратитесь в Ваш банк<br>"
                ErrTxt.CssClass = "TextRed"
                StatusA()
                Exit Sub
            End If

            DDSchet.DataValueField = "SCHET_ID"
            DDSchet.DataTextField = "N_SCHET"
            DDSchet.DataSource = dsSchet
            DDSchet.DataBind()
            DDSchet.SelectedIndex = 0
        Catch exp As Exception
            ' A thrown error is appended with its message. Unlike the empty case, the style keeps
            ' the value Page_Load set and the form stays editable.
            ErrTxt.Text &= exp.Message.ToString & "<BR>"
            Exit Sub
        Finally
            sdaSchet.Dispose()
            dsSchet.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Заполнение выпадающего списка КОД ВАЛЮТНОЙ ОПЕРАЦИИ"
    ''' <summary>
    ''' Fills DDKodValOper from W3_VIDOP_SELECT, with the KOD column as both value and text. Unlike
    ''' the other loaders it sends no bank or resident id. An empty result locks the form, as an
    ''' empty account list does.
    ''' </summary>
    Private Sub GetKodValOper()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_VIDOP_SELECT" 'Хранимая процедура
        cmd1.Connection = con1

        Dim sdaKodValOper As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dsKodValOper As DataTable = New DataTable
        Try
            'Сопоставляем содержимое DataSet и DataAdapte
            sdaKodValOper.Fill(dsKodValOper)

            If dsKodValOper.Rows.Count <= 0 Then
                ErrTxt.Text &= "В базе данных не найдены Коды видов валютных операций! Обратитесь в Ваш банк<br>"
                ErrTxt.CssClass = "TextRed"
                StatusA()
                Exit Sub
            End If

            'Заполняем выпадающий список Кода валютной операции
            DDKodValOper.DataValueField = "KOD"
            DDKodValOper.DataTextField = "KOD"
            DDKodValOper.DataSource = dsKodValOper
            DDKodValOper.DataBind()
            DDKodValOper.SelectedIndex = 0
        Catch exp As Exception
            ErrTxt.Text &= exp.Message.ToString & "<BR>"
            Exit Sub
        Finally
            sdaKodValOper.Dispose()
            dsKodValOper.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Заполнение выпадающего списка ПРИЗНАКА НЕРЕЗИДЕНТНОСТИ"
    ''' <summary>
    ''' Fills DDNPS from W3_LIST_PS_SPR_VAL_OPR for the session's bank and resident, using PS_ID as
    ''' value and N_PS as text. An empty result is not an error here: the method returns silently,
    ''' the list stays empty and the form stays editable.
    ''' </summary>
    Private Sub GetListPS()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_LIST_PS_SPR_VAL_OPR" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        Dim sdaPS As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dsPS As DataTable = New DataTable

        Try
            sdaPS.Fill(dsPS)

            If dsPS.Rows.Count <= 0 Then
                Exit Sub
            End If

            DDNPS.DataValueField = "PS_ID"
            DDNPS.DataTextField = "N_PS"
            DDNPS.DataSource = dsPS
            DDNPS.DataBind()
            DDNPS.SelectedIndex = 0
        Catch exp As Exception
            ErrTxt.Text &= exp.Message.ToString & "<BR>"
            ' Only a thrown error is reported, and it switches the message style to red.
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            sdaPS.Dispose()
            dsPS.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Получение номера проекта справки"
    ''' <summary>
    ''' Asks W3_SPR_VAL_OPR_PROJECT_GET_NOMER for the project's display name and shows the NAME_SPR
    ''' column of the first row in LblSprIdPro. Page_Load calls it only in the two add modes.
    ''' </summary>
    Private Sub GetNumberSprPro()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_GET_NOMER" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))

        'Если выбрана операция добавления новой справки
        'в хранимую процедуру передается пустое значение SPR_ID_PROJECT
        If Not (Request("NewProject") = "") Then
            ' For a new project the id is sent as NULL; otherwise the session's project id is
            ' sent. This branch repeats the NewProject test in Page_Load, so both must test the
            ' same query value.
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, System.DBNull.Value))
        Else 'Если выбрана операция ввода новой операции в справке
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, Session("SprVOPro_ID").ToString))
        End If

        Dim sdaSprPro As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dsSprPro As DataTable = New DataTable
        Try
            sdaSprPro.Fill(dsSprPro)

            ' When no row comes back, LblSprIdPro keeps its text and a message is appended without
            ' changing the style, so the form stays editable.
            If dsSprPro.Rows.Count <= 0 Then
                ErrTxt.Text &= "Ошибка при получении номера проекта справки!<BR>"
                Exit Sub
            End If

            LblSprIdPro.Text = dsSprPro.Rows(0).Item("NAME_SPR").ToString
        Catch exp As Exception
            ErrTxt.Text &= exp.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            sdaSprPro.Dispose()
            dsSprPro.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Получение одной строки из проекта справки"
    ''' <summary>
    ''' Loads the row identified by SPR_ID_PROJECT_SAVE and NPP_SAVE and copies its columns into the
    ''' form, so both hidden fields must be set before the call. A missing row, or a row whose
    ''' STATUS is "A", switches the form to view-only. It writes ErrTxt only on failure, so a
    ''' success message set by InsertSpr or UpdateSpr survives the reload.
    ''' </summary>
    Private Sub GetSpr()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_GET_STR" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        ' The hidden fields, not the query string, key the lookup, so the same call works on the
        ' first request and after a save on a postback.
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@NPP", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "NPP", System.Data.DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString))

        Dim sdaSpr As SqlDataAdapter = New SqlDataAdapter(cmd1)
        Dim dsSpr As DataTable = New DataTable
        Try
            sdaSpr.Fill(dsSpr)

            ' Missing row: the message replaces any earlier text, and both buttons and their
            ' spacers are hidden before StatusA locks the fields.
            If dsSpr.Rows.Count <= 0 Then
                'Выводим сообщение об ошибке
                ErrTxt.Text = "Ошибка! Данных не найдено.<BR>"
                ErrTxt.CssClass = "TextRedN"

                BtSave.Visible = False
                BtDelete.Visible = False
                LblSpaces1.Visible = False
                LblSpaces2.Visible = False
                StatusA()
                Exit Sub
            End If

            ' This method also reloads the form after each save, so the buttons and spacers are
            ' made visible again on every successful load.
            BtSave.Visible = True
            BtDelete.Visible = True
            LblSpaces1.Visible = True
            LblSpaces2.Visible = True

            'Заполнение поля проект справки
            LblSprIdPro.Text = dsSpr.Rows(0).Item("NAME_SPR").ToString
            'Заполнение поля Номер п/п
            NPP.Text = NPP_SAVE.Value.Trim.ToString
            'Заполнение поля № уведомления (расчётного документа)
            NUved.Text = dsSpr.Rows(0).Item("N_UVED").ToString
            'Заполнение поля Номер счёта
            If dsSpr.Rows(0).Item("SCHET_ID") Is DBNull.Value Then
                DDSchet.SelectedIndex = 0
            Else
                ' When FindByValue finds no item it returns Nothing, and IndexOf then yields -1,
                ' which becomes the selected index.
                DDSchet.SelectedIndex = DDSchet.Items.IndexOf(DDSchet.Items.FindByValue(dsSpr.Rows(0).Item("SCHET_ID").ToString.Trim))
            End If
            'Заполнение поля Дата
            If Not dsSpr.Rows(0).Item("D_SPR") Is DBNull.Value Then Data.Text = Convert.ToDateTime(dsSpr.Rows(0).Item("D_SPR").ToString).ToString("dd.MM.yyyy") Else Data.Text = ""
            'Выбираем Направление платежа
            If dsSpr.Rows(0).Item("DIRECTION") Is DBNull.Value Then
                ' A NULL direction selects the first item. The date shown above is formatted as
                ' dd.MM.yyyy, one of the formats MakeDatefromString accepts, so an unchanged date
                ' is read back as the same value on save.
                DDNaprPlat.SelectedIndex = 0
            Else
                ' Trim is called late-bound on the column value, so DIRECTION and KODOP must come
                ' back as text. Trimming lets padded database values match the list's item values.
                DDNaprPlat.SelectedIndex = DDNaprPlat.Items.IndexOf(DDNaprPlat.Items.FindByValue(dsSpr.Rows(0).Item("DIRECTION").trim.ToString))
            End If
            'Выбираем Код вида валютной операции
            If dsSpr.Rows(0).Item("KODOP") Is DBNull.Value Then
                DDKodValOper.SelectedIndex = 0
            Else
                DDKodValOper.SelectedIndex = DDKodValOper.Items.IndexOf(DDKodValOper.Items.FindByValue(dsSpr.Rows(0).Item("KODOP").trim.ToString))
            End If
            'Заполнение поля Валюта платежа
            KodValD.Text = dsSpr.Rows(0).Item("VALP").ToString
            'Заполнение поля Наименование валюты платежа
            LblNameValD.Text = dsSpr.Rows(0).Item("NAME_VALP").ToString
            'Заполнение поля Сумма платежа
            SumD.Text = Convert.ToDecimal(dsSpr.Rows(0).Item("SUMP")).ToString("###############0.00")
            'Заполнение полей Дата и Номер заявления о резервировании
            If Not dsSpr.Rows(0).Item("D_ZA") Is DBNull.Value Then DataRez.Text = Convert.ToDateTime(dsSpr.Rows(0).Item("D_ZA").ToString).ToString("dd.MM.yyyy") Else DataRez.Text = ""
            ' The reservation date and number are shown as stored. An empty date appears as an
            ' empty box, in line with BtSave_Click's rule that the date and the number are either
            ' both given or both left empty.
            NRez.Text = dsSpr.Rows(0).Item("N_ZA").ToString
            'Заполнение выпадающего списка Признака нерезидентности плательщика
            If dsSpr.Rows(0).Item("PS_ID") Is DBNull.Value Then
                DDNPS.SelectedIndex = 0
            Else
                DDNPS.SelectedIndex = DDNPS.Items.IndexOf(DDNPS.Items.FindByValue(dsSpr.Rows(0).Item("PS_ID").ToString.Trim))
            End If
            'Заполнение поля Валюта цены контракта
            KodValK.Text = dsSpr.Rows(0).Item("VALK").ToString
            'Заполнение поля Наименование валюты цены контракта
            LblNameValK.Text = dsSpr.Rows(0).Item("NAME_VALK").ToString
            'Заполнение поля Сумма в валюте цены контракта
            If Not dsSpr.Rows(0).Item("SUMK") Is DBNull.Value Then SumK.Text = Convert.ToDecimal(dsSpr.Rows(0).Item("SUMK")).ToString("###############0.00") Else SumK.Text = ""
            'Заполнение поля Примечание к операции
            PrimOper.Text = dsSpr.Rows(0).Item("PRIM_OPER").ToString
            'Заполнение поля Примечание клиента
            PrimCl.Text = dsSpr.Rows(0).Item("PRIM_CLIENT").ToString

            'Если статус строки "A" (проект справки принят клиентом) - запрещаем внесение в неё изменений
            If dsSpr.Rows(0).Item("STATUS").ToString.Trim = "A" Then StatusA()

        Catch exp As Exception
            ' A failed load replaces ErrTxt but, unlike the missing-row case, leaves the buttons
            ' and fields in their current state.
            ErrTxt.Text = exp.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            sdaSpr.Dispose()
            dsSpr.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Вставка строки в проект справки "
    Private Sub InsertSpr()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_INSERT" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        'если режим ADD но не новая справка
        If SPR_ID_PROJECT_SAVE.Value.Trim.ToString <> "" Then
            ' The project id is sent only when one exists. For a new project the parameter is left
            ' out, and the id comes back in @SPR_ID_PROJECT_NEW.
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim.ToString))
        End If
        'Передача значений полей формы
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@NPP", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "NPP", System.Data.DataRowVersion.Current, NPP.Text.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_UVED", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_UVED", System.Data.DataRowVersion.Current, NUved.Text.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SCHET_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SCHET_ID", System.Data.DataRowVersion.Current, DDSchet.SelectedValue.ToString))
        ' Dates are parsed with MakeDatefromString, which accepts ddMMyy, ddMMyyyy, dd.MM.yyyy and
        ' dd.MM.yy; an empty box is sent as NULL.
        If Data.Text.Trim.ToString <> "" Then
            Dim VarDate As Date = MakeDatefromString(Data)
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_SPR", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_SPR", System.Data.DataRowVersion.Current, VarDate))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_SPR", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_SPR", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DIRECTION", System.Data.SqlDbType.SmallInt, 1, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "DIRECTION", System.Data.DataRowVersion.Current, DDNaprPlat.SelectedValue.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@KODOP", System.Data.SqlDbType.SmallInt, 5, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "KODOP", System.Data.DataRowVersion.Current, DDKodValOper.SelectedValue.ToString))
        ' The payment currency code is passed as text to a SmallInt parameter, and SqlClient
        ' converts it when the command runs. A value that does not convert fails there and is
        ' reported by the Catch below.
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VALP", System.Data.SqlDbType.SmallInt, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "VALP", System.Data.DataRowVersion.Current, KodValD.Text.Trim.ToString))
        If SumD.Text.Trim.ToString <> "" Then
            ' Sums go through Convert.ToDecimal under the current culture, the same conversion
            ' CheckDecimal applied during validation, so a value that passed there converts here.
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMP", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMP", System.Data.DataRowVersion.Current, System.Convert.ToDecimal(SumD.Text.Trim)))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMP", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMP", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        If DataRez.Text.Trim.ToString <> "" Then
            Dim VarDate As Date = MakeDatefromString(DataRez)
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_ZA", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_ZA", System.Data.DataRowVersion.Current, VarDate))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_ZA", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_ZA", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        If NRez.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_ZA", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_ZA", System.Data.DataRowVersion.Current, NRez.Text.ToString))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_ZA", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_ZA", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        ' A negative selected value stands for no choice and is sent as NULL; any other value is
        ' sent as selected.
        If DDNPS.SelectedValue < 0 Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PS_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", System.Data.DataRowVersion.Current, System.DBNull.Value))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PS_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", System.Data.DataRowVersion.Current, DDNPS.SelectedValue))
        End If
        ' When empty, the contract currency, contract sum and client note are left out of the call
        ' entirely, whereas empty reservation fields are sent as NULL.
        If KodValK.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VALK", System.Data.SqlDbType.SmallInt, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "VALK", System.Data.DataRowVersion.Current, KodValK.Text.Trim.ToString))
        End If
        If SumK.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMK", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMK", System.Data.DataRowVersion.Current, System.Convert.ToDecimal(SumK.Text.Trim)))
        End If
        If PrimCl.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PRIM_CLIENT", System.Data.SqlDbType.VarChar, 300, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PRIM_CLIENT", System.Data.DataRowVersion.Current, PrimCl.Text.Trim.ToString))
        End If
        ' @RC carries the procedure's result code after execution. On success, @SPR_ID_PROJECT_NEW
        ' supplies the project id that becomes the page's current project.
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RC", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, False, CType(0, Byte), CType(0, Byte), "RC", System.Data.DataRowVersion.Current, Nothing))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT_NEW", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, Nothing))

        ' The connection is opened explicitly because ExecuteNonQuery, unlike Fill, needs an open
        ' connection.
        Try
            'Открываем соединение с БД
            con1.Open()
            'Выполняем команду
            cmd1.ExecuteNonQuery()
            'Закрываем соединение с БД
            con1.Close()

            ' The result code is compared late-bound. For example, @RC = 130 skips the success
            ' branch, and MakeErrorMsg reports duplicate row numbers.
            Select Case cmd1.Parameters("@RC").Value
                Case 0
                    ' On success the page switches to update mode and clears the change marker, so
                    ' a second Save updates this row instead of inserting it again.
                    Priz_Save.Value = "U"
                    Priz_Changes.Value = "0"
                    LblRegim.Text = "Корректировка валютной операции проекта справки"
                    If SPR_ID_PROJECT_SAVE.Value.Trim.ToString <> "" Then
                        ErrTxt.Text = "Валютная операция проекта справки успешно добавлена в базу данных<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                    Else
                        ErrTxt.Text = "Проект справки успешно добавлен в базу данных<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                    End If
                    ErrTxt.CssClass = "TextB"
                    ' NPP_SAVE, SPR_ID_PROJECT_SAVE and Session("SprVOPro_ID") must all be set
                    ' before GetSpr, because GetSpr reads SPR_ID_PROJECT_SAVE and NPP_SAVE to find the
                    ' row it reloads. In the reverse order it would look up the old or empty key.
                    NPP_SAVE.Value = NPP.Text.ToString
                    ' @SPR_ID_PROJECT_NEW has to be read here, before GetSpr, because GetSpr
                    ' replaces cmd1 with its own command.
                    SPR_ID_PROJECT_SAVE.Value = cmd1.Parameters("@SPR_ID_PROJECT_NEW").Value
                    ' The session copy makes later visits to this page, in edit or add-row mode,
                    ' use the same project.
                    Session("SprVOPro_ID") = SPR_ID_PROJECT_SAVE.Value.Trim.ToString
                    'Заполняем форму данными
                    GetSpr()
                Case Else
                    MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End Select
        Catch exp As Exception
            ErrTxt.Text = exp.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Обновление строки в проекте справки "
    Private Sub UpdateSpr()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_UPDATE" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@NPP", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "NPP", System.Data.DataRowVersion.Current, NPP.Text.ToString))
        ' Example: a row loaded as number 3 and saved with 5 in the NPP box sends @NPP_ORIGINAL =
        ' 3 and @NPP = 5.
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@NPP_ORIGINAL", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "NPP_ORIGINAL", System.Data.DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString))

        'Передача значений полей формы
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_UVED", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_UVED", System.Data.DataRowVersion.Current, NUved.Text.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SCHET_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SCHET_ID", System.Data.DataRowVersion.Current, DDSchet.SelectedValue.ToString))
        If Data.Text.Trim.ToString <> "" Then
            Dim VarDate As Date = MakeDatefromString(Data)
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_SPR", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_SPR", System.Data.DataRowVersion.Current, VarDate))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_SPR", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_SPR", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@DIRECTION", System.Data.SqlDbType.SmallInt, 1, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "DIRECTION", System.Data.DataRowVersion.Current, DDNaprPlat.SelectedValue.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@KODOP", System.Data.SqlDbType.SmallInt, 5, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "KODOP", System.Data.DataRowVersion.Current, DDKodValOper.SelectedValue.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VALP", System.Data.SqlDbType.SmallInt, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "VALP", System.Data.DataRowVersion.Current, KodValD.Text.Trim.ToString))
        If SumD.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMP", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMP", System.Data.DataRowVersion.Current, System.Convert.ToDecimal(SumD.Text.Trim)))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMP", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMP", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        If DataRez.Text.Trim.ToString <> "" Then
            Dim VarDate As Date = MakeDatefromString(DataRez)
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_ZA", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_ZA", System.Data.DataRowVersion.Current, VarDate))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@D_ZA", System.Data.SqlDbType.DateTime, 8, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "D_ZA", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        If NRez.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_ZA", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_ZA", System.Data.DataRowVersion.Current, NRez.Text.ToString))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@N_ZA", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "N_ZA", System.Data.DataRowVersion.Current, DBNull.Value))
        End If
        If DDNPS.SelectedValue < 0 Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PS_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", System.Data.DataRowVersion.Current, System.DBNull.Value))
        Else
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PS_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PS_ID", System.Data.DataRowVersion.Current, DDNPS.SelectedValue))
        End If
        If KodValK.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@VALK", System.Data.SqlDbType.SmallInt, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "VALK", System.Data.DataRowVersion.Current, KodValK.Text.Trim.ToString))
        End If
        If SumK.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SUMK", System.Data.SqlDbType.Decimal, 16, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SUMK", System.Data.DataRowVersion.Current, System.Convert.ToDecimal(SumK.Text.Trim)))
        End If
        If PrimCl.Text.Trim.ToString <> "" Then
            cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PRIM_CLIENT", System.Data.SqlDbType.VarChar, 300, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "PRIM_CLIENT", System.Data.DataRowVersion.Current, PrimCl.Text.Trim.ToString))
        End If
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RC", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, False, CType(0, Byte), CType(0, Byte), "RC", System.Data.DataRowVersion.Current, Nothing))

        Try
            'Открываем соединение с БД
            con1.Open()
            'Выполняем хранимую процедуру
            cmd1.ExecuteNonQuery()
            'Закрываем соединение с БД
            con1.Close()

            Select Case cmd1.Parameters("@RC").Value
                Case 0
                    ' Success keeps update mode, clears the change marker and shows a message that
                    ' GetSpr leaves in place unless the reload fails.
                    Priz_Changes.Value = "0"
                    ErrTxt.Text = "Изменения успешно записаны в базу данных.<br> Внимание! Проект справки недоступен операционисту банка! Статус проекта - ''В работе''."
                    ErrTxt.CssClass = "TextB"
                    ' NPP_SAVE takes the new number before GetSpr. In the example above the reload
                    ' looks up row 5; with the old value it would still look up row 3.
                    NPP_SAVE.Value = NPP.Text.ToString
                    GetSpr()
                Case Else
                    MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End Select
        Catch exp As Exception
            ErrTxt.Text = exp.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Удаление строки из проекта справки"
    ''' <summary>
    ''' Deletes the loaded row through W3_SPR_VAL_OPR_PROJECT_DELETE_STR, keyed by
    ''' SPR_ID_PROJECT_SAVE and NPP_SAVE, so edits to the NPP box since the last load do not change
    ''' which row is removed.
    ''' </summary>
    Private Sub DeleteSpr()
        'Открываем соединение с БД
        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)
        cmd1 = New SqlCommand()
        cmd1.CommandType = System.Data.CommandType.StoredProcedure
        cmd1.CommandText = "W3_SPR_VAL_OPR_PROJECT_DELETE_STR" 'Хранимая процедура
        cmd1.Connection = con1

        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "BANK_ID", System.Data.DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "RESIDENT_ID", System.Data.DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SPR_ID_PROJECT", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "SPR_ID_PROJECT", System.Data.DataRowVersion.Current, SPR_ID_PROJECT_SAVE.Value.Trim().ToString()))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@NPP", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "NPP", System.Data.DataRowVersion.Current, NPP_SAVE.Value.Trim.ToString))
        cmd1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@RC", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, False, CType(0, Byte), CType(0, Byte), "RC", System.Data.DataRowVersion.Current, Nothing))
        'Открываем соединение с БД
        Try
            con1.Open()
            'Выполняем хранимую процедуру
            cmd1.ExecuteNonQuery()
            'Закрываем соединение с БД
            con1.Close()

            ' On @RC = 0 the user goes back to SVOPro.aspx. Redirect with True ends the request by
            ' throwing ThreadAbortException, which the Catch below sees but the runtime raises
            ' again; the Finally block still disposes the command and connection.
            Select Case cmd1.Parameters("@RC").Value
                Case 0
                    'Переходим на форму списка валютных операций проекта справки
                    Response.Redirect("SVOPro.aspx", True)
                Case Else
                    MakeErrorMsg(cmd1.Parameters("@RC").Value)
            End Select
        Catch exp As Exception
            ErrTxt.Text = exp.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRed"
            Exit Sub
        Finally
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
#End Region

#Region "Формирование сообщения об ошибке"
    ''' <summary>
    ''' Turns a nonzero result code into a message. The generic text with the raw code is written
    ''' first and stays only when no case below matches: 99, for example, shows the generic text
    ''' followed by 99, while 40 replaces it. Every message uses the TextRedN style.
    ''' </summary>
    Private Sub MakeErrorMsg(ByVal ErrCode As Integer)
        ErrTxt.Text = "Внимание! Необработанная ошибка обращения к базе данных! " & ErrCode.ToString
        ErrTxt.CssClass = "TextRedN"

        Select Case ErrCode
            Case 10 'Ошибка записи
                ErrTxt.Text = "Ошибка! Невозможно сохранить изменения!"
            Case 11 'Ошибка удаления
                ErrTxt.Text = "Ошибка! Невозможно удалить запись!"
            Case 40 'Код валюты платежа не найден в справочнике
                ' Codes 40 and 50 also clear the matching currency name label and set focus to
                ' that currency code box.
                ErrTxt.Text = "Ошибка! Код валюты платежа не найден в справочнике!" & MsgCntSave
                LblNameValD.Text = ""
                PageScriptSetFocus("KodValD")
            Case 50 ' Код валюты цены контракта не найден в справочнике
                ErrTxt.Text = "Ошибка! Код валюты цены контракта не найден в справочнике!" & MsgCntSave
                LblNameValK.Text = ""
                PageScriptSetFocus("KodValK")
            Case 60 'Код вида валютной операции не найден в справочнике
                ErrTxt.Text = "Ошибка! Код валютной операции не найден в справочнике!" & MsgCntSave
                PageScriptSetFocus("DDKodValOper")
            ' Code 130 sets focus to NPP, where the row number is entered.
            Case 130 'Дублирование порядковых номеров строк в справке
                ErrTxt.Text = "Ошибка! Дублирование порядковых номеров строк в справке!" & MsgCntSave
                PageScriptSetFocus("NPP")
            Case 140 'Проект справки принят клиентом. Ввод и исправление запрещено
                ErrTxt.Text = "Ошибка! Проект справки имеет статус ''ПРИНЯТ'', внесение изменений запрещено!" & MsgCntSave
                ' Code 140 locks the form with StatusA, the same state GetSpr sets for a row with
                ' status "A".
                StatusA()
            Case 200 ' Валюта цены контракта из строки проекта справки не совпадает с валютой контракта
                ErrTxt.Text = "Ошибка! Указанный Код валюты цены контракта не совпадает с кодом валюты цены контракта, указанным в Паспорте сделки!" & MsgCntSave
                PageScriptSetFocus("KodValK")
            Case 210 ' Входная сумма в валюте цены контракта есть, а входная валюта цены конракта - неизвестна
                ErrTxt.Text = "Ошибка! Необходимо ввести Валюту цены контракта (кредитного договора) и указать Сумму в валюте цены контракта (кредитного договора)!" & MsgCntSave
                PageScriptSetFocus("KodValK") 'Устанавливаем фокус
        End Select

    End Sub

#End Region

#Region "Запрет внесения изменений в строку"
    ''' <summary>
    ''' Switches the form to view-only: Save and Delete are hidden, text boxes become read-only and
    ''' lists are disabled. Close gets Dont_Ask_Before_Submit in place of Ask_Before_Submit.
    ''' PrimOper is left alone; its text is never sent by InsertSpr or UpdateSpr.
    ''' </summary>
    Private Sub StatusA()
        BtClose.Attributes("OnClick") = "javascript:Dont_Ask_Before_Submit()"
        LblRegim.Text = "Просмотр валютной операции проекта справки"
        BtSave.Visible = False
        BtDelete.Visible = False
        LblSpaces1.Visible = False
        LblSpaces2.Visible = False

        NPP.ReadOnly = True
        NUved.ReadOnly = True
        DDSchet.Enabled = False
        Data.ReadOnly = True
        DDNaprPlat.Enabled = False
        DDKodValOper.Enabled = False
        KodValD.ReadOnly = True
        SumD.ReadOnly = True
        DataRez.ReadOnly = True
        NRez.ReadOnly = True
        DDNPS.Enabled = False
        KodValK.ReadOnly = True
        SumK.ReadOnly = True
        PrimCl.ReadOnly = True
    End Sub
#End Region

#Region "Процедура записи строки в проект справки"
    ''' <summary>
    ''' Checks each field in form order and collects every message in ErrFlt rather than stopping at
    ''' the first one. It runs InsertSpr or UpdateSpr, chosen by Priz_Save, only when ErrFlt stays
    ''' empty. flg turns false at the first failure, so focus goes to the first bad field.
    ''' </summary>
    Private Sub BtSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSave.Click
        Dim flg As Boolean = True
        ErrFlt.Text = ""
        ErrTxt.Text = ""
        ' Проверка заполнения полей формы
        If Len(NPP.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Номер п/п!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("NPP") : flg = False
        End If
        ' And evaluates both sides, so CheckInteger runs even on empty text; there the length test
        ' alone already makes the condition false.
        If Len(NPP.Text.Trim) > 0 And CheckInteger(NPP) = False Then
            ErrFlt.Text &= "Ошибка! Номер п/п должен содержать только цифры!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("NPP") : flg = False
        End If
        If Len(NPP.Text.Trim) > 0 And CheckInteger(NPP) = True Then
            ' Convert.ToInt32 accepts a sign, so "-4" passes CheckInteger and is rejected here.
            ' The text is compared late-bound with 0 as a number, so "0" is rejected too.
            If NPP.Text.Trim <= 0 Then
                ErrFlt.Text &= "Ошибка! Номер п/п должен быть больше нуля!<br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("NPP") : flg = False
            End If
        End If
        If Len(NUved.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле № уведомления (расчётного документа)!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("NUved") : flg = False
        End If
        ' A negative value in DDSchet means no account was chosen, the same rule InsertSpr applies
        ' to DDNPS.
        If DDSchet.SelectedValue < 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо выбрать Номер счёта!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("DDSchet") : flg = False
        End If
        If Len(Data.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Дата!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("Data") : flg = False
        End If
        If Len(Data.Text.Trim) > 0 And CheckFullDate(Data) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Дата! Формат даты: ДДММГГ<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("Data") : flg = False
        End If
        If Len(Data.Text.Trim) > 0 And CheckFullDate(Data) = True Then
            ' The parsed date has no time part and is compared with the current date and time, so
            ' today's date passes while any later day fails.
            If MakeDatefromString(Data) > Now() Then
                ErrFlt.Text &= "Ошибка! Дата не может быть больше текущей даты! <br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("Data") : flg = False
            End If
        End If
        If Len(DDNaprPlat.SelectedValue.Trim.ToString) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо выбрать Направление платежа!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("DDNaprPlat") : flg = False
        End If
        If Len(DDKodValOper.SelectedValue.Trim.ToString) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо выбрать Код вида валютной операции!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("DDKodValOper") : flg = False
        End If
        If Len(KodValD.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Валюта платежа!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("KodValD") : flg = False
        End If
        ' Only a non-empty code shorter than three characters is rejected here: "12" fails and
        ' "123" passes.
        If Len(KodValD.Text.Trim) > 0 And Len(KodValD.Text.Trim) < 3 Then
            ErrFlt.Text &= "Ошибка! Поле Валюта платежа должно содержать три символа!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("KodValD") : flg = False
        End If
        If Len(SumD.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма платежа!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("SumD") : flg = False
        End If
        ' CheckDecimal converts under the current culture; the message names the comma as the
        ' separator, so under a culture that uses a comma "12,5" passes.
        If Len(SumD.Text.Trim) > 0 And CheckDecimal(SumD) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Сумма платежа! Разделитель дробной части - запятая.<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("SumD") : flg = False
        End If
        If Len(SumD.Text.Trim) > 0 And CheckDecimal(SumD) = True Then
            ' The late-bound comparison converts the text to a number, so a negative amount such
            ' as -1 is caught while zero is allowed.
            If SumD.Text.Trim < 0 Then
                ErrFlt.Text &= "Ошибка! Сумма платежа не может быть отрицательным числом!<br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("SumD") : flg = False
            End If
        End If

        If Len(DataRez.Text.Trim) > 0 And CheckFullDate(DataRez) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Дата заявления о резервировании! Формат даты: ДДММГГ<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("DataRez") : flg = False
        End If
        If Len(DataRez.Text.Trim) > 0 And CheckFullDate(DataRez) = True Then
            If MakeDatefromString(DataRez) > Now() Then
                ErrFlt.Text &= "Ошибка! Дата заявления о резервировании не может быть больше текущей даты! <br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("DataRez") : flg = False
            End If
        End If
        ' The reservation date and number go together: each of these two checks rejects one of
        ' them filled in without the other.
        If Len(DataRez.Text.Trim) > 0 And Len(NRez.Text.Trim) = 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Номер заявления о резервировании! <br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("NRez") : flg = False
        End If
        If Len(DataRez.Text.Trim) = 0 And Len(NRez.Text.Trim) > 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Дата заявления о резервировании! <br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("DataRez") : flg = False
        End If
        ' The contract currency and contract sum also go together, checked in both directions.
        If Len(KodValK.Text.Trim) = 0 And Len(SumK.Text.Trim) > 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Валюта цены контракта!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("KodValK") : flg = False
        End If
        If Len(KodValK.Text.Trim) > 0 And Len(KodValK.Text.Trim) < 3 Then
            ErrFlt.Text &= "Ошибка! Поле Валюта цены контракта должно содержать три символа!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("KodValK") : flg = False
        End If
        If Len(SumK.Text.Trim) = 0 And Len(KodValK.Text.Trim) > 0 Then
            ErrFlt.Text &= "Ошибка! Необходимо заполнить поле Сумма в валюте цены контракта!<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("SumK") : flg = False
        End If
        If Len(SumK.Text.Trim) > 0 And CheckDecimal(SumK) = False Then
            ErrFlt.Text &= "Ошибка! Неверная Сумма в валюте цены контракта! Разделитель дробной части - запятая.<br>"
            'Устанавливаем фокус
            If flg = True Then PageScriptSetFocus("SumK") : flg = False
        End If
        If Len(SumK.Text.Trim) > 0 And CheckDecimal(SumK) = True Then
            If SumK.Text.Trim < 0 Then
                ErrFlt.Text &= "Ошибка! Сумма в валюте цены контракта не может быть отрицательным числом!<br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("SumK") : flg = False
            End If
        End If
        ' With equal currency codes the two sums must be equal: codes 111 and 111 with sums 100
        ' and 90 fail. This runs only when both sums already passed CheckDecimal, so the
        ' conversions here succeed.
        If Len(KodValD.Text.Trim) > 0 And Len(KodValK.Text.Trim) > 0 And KodValD.Text.Trim = KodValK.Text.Trim And Len(SumK.Text.Trim) > 0 And CheckDecimal(SumK) And Len(SumD.Text.Trim) > 0 And CheckDecimal(SumD) Then
            If Convert.ToDecimal(SumD.Text) <> Convert.ToDecimal(SumK.Text) Then
                ErrFlt.Text &= "Ошибка! Разные значения суммы документа в валюте документа и в валюте цены контракта при одинаковых валютах!<br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("SumD") : flg = False
            End If
        End If
        ' The reverse rule: with different codes such as 111 and 222, equal sums such as 100 and
        ' 100 are rejected.
        If Len(KodValD.Text.Trim) > 0 And Len(KodValK.Text.Trim) > 0 And KodValD.Text.Trim <> KodValK.Text.Trim And Len(SumK.Text.Trim) > 0 And CheckDecimal(SumK) And Len(SumD.Text.Trim) > 0 And CheckDecimal(SumD) Then
            If Convert.ToDecimal(SumD.Text) = Convert.ToDecimal(SumK.Text) Then
                ErrFlt.Text &= "Ошибка! Одинаковые значения суммы платежа в валюте платежа и в валюте цены контракта (кредитного договора) при разных валютах!<br>"
                'Устанавливаем фокус
                If flg = True Then PageScriptSetFocus("SumD") : flg = False
            End If
        End If

        ' Any message collected above blocks saving, and the summary then ends with MsgCntSave.
        If ErrFlt.Text.Trim.ToString = "" Then ' если все поля введены правильно сохраняем изменения
            If Priz_Save.Value.ToString = "I" Then 'если режим добавления записи
                InsertSpr() ' добавляем запись в запрос
            Else
                'Если режим изменения записи
                UpdateSpr() ' изменяем запись в запросе
            End If
        Else
            ErrFlt.Text &= MsgCntSave
        End If
    End Sub
#End Region

#Region "Функции проверки вводимых данных"
    ' Конвертирование строки в формат даты
    Function MakeDatefromString(ByVal txt) As Date
        ' Tries ddMMyy, ddMMyyyy, dd.MM.yyyy and dd.MM.yy in that order under the current culture
        ' and returns the first match. Eight digits fail the first format and match the second,
        ' and dotted text with a four-digit year matches the third. If none matches, it writes an
        ' error to ErrTxt and returns the default Date. The untyped parameter is read late-bound
        ' through its Text property.
        Dim tmpDate As Date
        Dim txt1 As String

        txt1 = txt.text.trim

        Try
            tmpDate = Date.ParseExact(txt1, "ddMMyy", Nothing)
            Return tmpDate
        Catch exp As Exception
            Try
                tmpDate = Date.ParseExact(txt1, "ddMMyyyy", Nothing)
                Return tmpDate
            Catch exp2 As Exception
                Try
                    tmpDate = Date.ParseExact(txt1, "dd.MM.yyyy", Nothing)
                    Return tmpDate
                Catch exp3 As Exception
                    Try
                        tmpDate = Date.ParseExact(txt1, "dd.MM.yy", Nothing)
                        Return tmpDate
                    Catch exp4 As Exception
                        ErrTxt.Text = "Ошибка! Неверная дата MakeDatefromString!"
                        ErrTxt.CssClass = "TextRedN"
                    End Try
                End Try
            End Try
        End Try

    End Function
    ' Проверка формата даты ДДММГГ, ДДММГГГГ, ДД.ММ.ГГГГ или ДД.ММ.ГГ
    Function CheckFullDate(ByVal txt) As Boolean
        ' Tries the same four formats in the same order as MakeDatefromString. It only reports
        ' whether one of them parses and writes no message.
        Dim tmpDate As Date
        Dim txt1 As String

        txt1 = txt.text

        Try
            tmpDate = Date.ParseExact(txt1, "ddMMyy", Nothing)
            Return True
        Catch exp As Exception
            Try
                tmpDate = Date.ParseExact(txt1, "ddMMyyyy", Nothing)
                Return True
            Catch exp4 As Exception
                Try
                    tmpDate = Date.ParseExact(txt1, "dd.MM.yyyy", Nothing)
                    Return True
                Catch exp5 As Exception
                    Try
                        tmpDate = Date.ParseExact(txt1, "dd.MM.yy", Nothing)
                        Return True
                    Catch exp6 As Exception
                        Return False
                    End Try
                End Try
            End Try
        End Try

    End Function

    ' Проверка правильности ввода числа с учетом разделителя целой и десятичной части
    Function CheckDecimal(ByVal txt) As Boolean
        ' Returns whether Convert.ToDecimal accepts the text under the current culture; empty text
        ' fails, as does a value outside the Decimal range.
        Dim s As String
        Dim d_num As Decimal
        s = txt.text
        Try
            d_num = System.Convert.ToDecimal(s)
            Return True
        Catch exp As Exception
            Return False
        End Try
    End Function

    ' Проверка, является ли введённая строка целым числом
    Function CheckInteger(ByVal txt) As Boolean
        ' Returns whether the text converts to a 32-bit integer: "42" and "-7" pass, "4.2" fails,
        ' and "3000000000" fails because it exceeds the Int32 range, so BtSave_Click reports it as
        ' not digits only.
        Dim s As String
        Dim d_num As Integer
        s = txt.text
        Try
            d_num = System.Convert.ToInt32(s)
            Return True
        Catch exp As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Обработка кнопок Удалить, Закрыть"
    'Удаление строки проекта справки
    Private Sub BtDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtDelete.Click
        ' Deletion runs only when the posted Priz_Delete value is "1"; otherwise the click just
        ' clears the message.
        ErrTxt.Text = ""
        If Request("Priz_Delete") = "1" Then DeleteSpr()
    End Sub

    'Закрыть проект справки
    Private Sub BtClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtClose.Click
        ' Close leaves for SVOPro.aspx only when the posted Priz_Delete value is "1", the same
        ' field the delete button checks; otherwise the page stays as it is.
        ErrTxt.Text = ""
        If Request("Priz_Delete") = "1" Then Response.Redirect("SVOPro.aspx", True)
    End Sub
#End Region

End Class
