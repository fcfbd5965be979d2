' W3VK (003): the start up to the program key check, and the operator's review of the clients' drafts behind it,
' through the program's forms and modules.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports W3_VK

Public Class VkTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh id from Db.NewId keys the whole fixture: the bank, the operator name, the web user
    ''' and the Windows directory all derive from it, so no two test instances share rows or files.
    ''' For example, an id of 42 gives operator "vk42", web user "w42" and directory w3vk42 under
    ''' the temp path.
    ''' </summary>
    Private ReadOnly bank As Integer = Db.NewId()
    Private ReadOnly user As String = "vk" & bank
    ''' <summary>
    ''' cur is the dollar account (number "40702840" &amp; cur), rub1 and rub2 are the two rouble
    ''' accounts ("40702810" &amp; id). cur also builds a VAL_OPR line's notification number "П-"
    ''' &amp; cur.
    ''' </summary>
    Private ReadOnly cur As Integer = Db.NewId(), rub1 As Integer = Db.NewId(), rub2 As Integer = Db.NewId()
    ''' <summary>
    ''' The deal passport's number is ps padded to eight digits, so ps = 42 gives
    ''' "00000042/1001/0000/1/0", which the CONFIRM list header ends with.
    ''' </summary>
    Private ReadOnly ps As Integer = Db.NewId()
    Private ReadOnly windir As String = Path.Combine(Path.GetTempPath(), "w3vk" & bank)
    ''' <summary>
    ''' The tests use d in three ways: Answer sets the reply to the program's message boxes,
    ''' Messages and Message read the texts shown, and OnShown registers a handler that drives a
    ''' form once it appears.
    ''' </summary>
    Private ReadOnly d As Dialogs

    ''' <summary>A bank (no program key) with two clients, the first one's accounts and deal passport, the dictionaries,
    ''' and its operator (role USER); BCCAS.INI in a Windows directory of the test's own.</summary>
    Public Sub New()
        ' The program formats its dates and sums under the thread culture, and the texts asserted
        ' below (such as Today.ToString("dd.MM.yyyy") in list titles) are built under the same
        ' Russian culture.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ru-RU")
        ' The Windows directory is set before anything else, so BCCAS.INI is read from and written
        ' to this test's own folder; RunProgram passes the same folder as WINDIR.
        Desktop.UseWindir(windir)
        ' The tests expect the new bank to have registration number "R" & bank and two clients,
        ' "ООО Альфа " & bank (resident 1) and "ЗАО Бета " & bank.
        Desktop.NewBank(bank)
        ' Placeholders: {0} bank, {1} operator, {2} cur, {3} rub1, {4} rub2, {5} ps. The
        ' dictionary rows use INSERT IGNORE because other fixtures may already have added them,
        ' and a duplicate key is then skipped instead of failing.
        Db.Sql(String.Format("INSERT INTO USERS (USER_NAME, USER_PW, ROLE, BANK_ID) VALUES ('{1}', 'pw', 'USER', {0});" &
            "INSERT INTO SCHET VALUES ({2}, {0}, 1, '40702840{2}', '840'), ({3}, {0}, 1, '40702810{3}', '810'), ({4}, {0}, 1, '40702810{4}', '810');" &
            "INSERT INTO PS (PS_ID, BANK_ID, RESIDENT_ID, N_PS, TYPE, KVALK) VALUES ({5}, {0}, 1, '{5:D8}/1001/0000/1/0', '1', '840');" &
            "INSERT IGNORE INTO VALW VALUES ('840', 'Доллар США'), ('643', 'Российский рубль');" &
            "INSERT IGNORE INTO VIDOP VALUES ('10100', 'Расчеты за товары');" &
            "INSERT IGNORE INTO CONFIRM_DOC VALUES ('01', 'ГТД');", bank, user, cur, rub1, rub2, ps))
        ' Dialogs is created only after the database and the INI directory are ready.
        d = New Dialogs()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Finally makes sure the forms are disposed even when d.Dispose throws.
            d.Dispose()
        Finally
            ' ToList copies the open forms first, because disposing a form removes it from
            ' Application.OpenForms and would change the collection during the loop.
            For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                f.Dispose()
            Next
            ' Pumps the messages that the disposals leave queued, so the next test starts with no
            ' pending window work.
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>A draft of the first client ("VAL_OPR", "RUB" or "CONFIRM") with one line; answers its number.</summary>
    Private Function Draft(ByVal kind As String, ByVal status As String, Optional ByVal account As Integer = 0) As Integer
        Dim sql As String
        ' Case Else covers "CONFIRM" and any other kind. Each branch inserts a header, then one
        ' line whose SPR_ID_PROJECT is LAST_INSERT_ID(), the header just inserted.
        Select Case kind
            Case "VAL_OPR"
                ' The VAL_OPR line uses the dollar account cur and carries the notification number
                ' "П-" & cur, which the list shows in column 1. Placeholder {2} is not used here.
                sql = "INSERT INTO W3_SPR_VAL_OPR_PROJECT (BANK_ID, RESIDENT_ID, STATUS, D_INSERT) VALUES ({0}, 1, '{1}', NOW());" &
                    "INSERT INTO W3_SPR_VAL_OPR_PROJECT_STR (SPR_ID_PROJECT, NPP, N_UVED, SCHET_ID, D_SPR, DIRECTION, KODOP, VALP, SUMP, PS_ID, VALK, SUMK, PRIM_CLIENT) " &
                    "VALUES (LAST_INSERT_ID(), 1, 'П-{3}', {3}, '2026-03-02', '1', '10100', '840', 1500.50, {4}, '840', 1500.50, 'от клиента');"
            Case "RUB"
                ' The RUB line is the only one that uses {2}, so the account argument (rub1 when
                ' it is 0) picks which rouble account the draft shows.
                sql = "INSERT INTO W3_SPR_RUB_PROJECT (BANK_ID, RESIDENT_ID, STATUS, D_INSERT) VALUES ({0}, 1, '{1}', NOW());" &
                    "INSERT INTO W3_SPR_RUB_PROJECT_STR (SPR_ID_PROJECT, NPP, SCHET_ID, D_ZACH, KODOP, SUM_RUB, PS_ID, VALK, SUM_VALK) " &
                    "VALUES (LAST_INSERT_ID(), 1, {2}, '2026-03-02', '10100', 10000, {4}, '840', 150);"
            Case Else
                ' LAST_INSERT_ID() inside the line insert still answers the header id. A CONFIRM
                ' draft with id 57 therefore gets N_GTD "1000/57", which is what the list test
                ' expects in column 3.
                sql = "INSERT INTO W3_SPR_CONFIRM_PROJECT (BANK_ID, RESIDENT_ID, PS_ID, STATUS, D_INSERT) VALUES ({0}, 1, {4}, '{1}', NOW());" &
                    "INSERT INTO W3_SPR_CONFIRM_PROJECT_STR (SPR_ID_PROJECT, NPP, KODD, D_DOC, N_GTD, VALP, SUMP, VALK, SUMK, TYPE) " &
                    "VALUES (LAST_INSERT_ID(), 1, '01', '2026-03-02', CONCAT('1000/', LAST_INSERT_ID()), '840', 700, '840', 700, '1');"
        End Select
        ' The header id that comes back is what the callers use as SPR_ID_PROJECT. Passing account
        ' 0 means rub1, so Draft("RUB", "F") lands on the first rouble account.
        Return CInt(Db.Sql(String.Format(sql & "SELECT LAST_INSERT_ID();", bank, status, If(account = 0, rub1, account), cur, ps)))
    End Function

    Private Function Stored(ByVal kind As String, ByVal id As Integer, ByVal columns As String) As String
        ' Reads columns of a draft header. The tests compare its answer with values joined by tabs
        ' and with "NULL" for an empty column, e.g. "N" & vbTab & "Петров П.П." & vbTab &
        ' "Экономист" & vbTab & "NULL".
        Return Db.Sql("SELECT " & columns & " FROM W3_SPR_" & kind & "_PROJECT WHERE SPR_ID_PROJECT = " & id)
    End Function

    ''' <summary>A web user of the first client, signed in to the site.</summary>
    Private Function WebSite() As Site
        ' The validity window runs from yesterday to a year ahead, so today always falls inside it
        ' and the sign-in is accepted.
        Db.Sql("INSERT INTO W3_USERS (BANK_ID, RESIDENT_ID, W3_USER_ID, W3_USER_PW, D_BEG, D_END) VALUES (" & bank & ", 1, 'w" & bank &
               "', 'pw', CURDATE() - INTERVAL 1 DAY, CURDATE() + INTERVAL 1 YEAR);")
        Dim s As New Site()
        s.SignIn("w" & bank, "pw")
        Return s
    End Function

    ''' <summary>The start up to the key check: BCCAS.INI, sign-in through LOGIN; answers CheckSecurity's result.</summary>
    Private Function SignIn(ByVal name As String, ByVal password As String) As Integer
        ' The INI must read cleanly (answer 0) from the fixture's Windows directory before the
        ' credentials are set.
        Assert.Equal(0, W3_VK.Common.ReadBCCASINI())
        ' The credentials go into the same globals the sign-in form fills. CheckSecurity reads
        ' them and answers 0 when LOGIN accepts the user, nonzero when it refuses.
        gAppUserName = name
        gAppUserPassword = password
        Return W3_VK.Common.CheckSecurity()
    End Function

    ''' <summary>What the start leaves behind the key check (the operator signed in, the bank chosen, the working
    ''' connection), then the main window as AppMain opens it; the first client is selected, as the window does.</summary>
    Private Function Desk() As FrmMain
        ' The order follows the start: sign in, build the working connection string, take the
        ' bank, and read its record, which fills gBankRegNumber and gKEY_PRG, before the main
        ' window opens.
        Assert.Equal(0, SignIn(user, "pw"))
        W3_VK.Common.MakeConnectionString()
        ' The operator is bound to this one bank in the fixture, so the first entry of the list is
        ' this bank.
        gBANK_ID = g_Array_BANK_ID(0)
        Assert.Equal(0, SelectInfBank(gBANK_ID))
        Dim main As New FrmMain()
        main.Show()
        ' Selecting the client by its exact name sets gCurID.RESIDENT_ID to 1. Index 0 is the
        ' other client, "ЗАО Бета", which sorts first.
        main.CmbResidents.SelectedIndex = main.CmbResidents.FindStringExact("ООО Альфа " & bank)
        ' Lets the selection handlers run before the caller clicks anything.
        Application.DoEvents()
        Return main
    End Function

    Private Shared Sub Click(ByVal main As FrmMain, ByVal button As ToolBarButton)
        ' ToolBarButton has no PerformClick, so the form's ToolBar2 handler is called directly
        ' with built event args, and the queued work is pumped afterwards.
        main.ToolBar2_ButtonClick(main.ToolBar2, New ToolBarButtonClickEventArgs(button))
        Application.DoEvents()
    End Sub

    ' ---- the start ----

    ''' <summary>Starts the program itself under the test's Windows directory; answers the titles of the windows it showed.</summary>
    Private Function RunProgram(ByVal name As String, ByVal password As String) As List(Of String)
        ' Runs the program's own assembly under mono in a separate process. The path is quoted
        ' because temp paths may contain spaces.
        Dim psi As New ProcessStartInfo("mono", """" & GetType(FrmMain).Assembly.Location & """") With {.UseShellExecute = False}
        ' WINDIR points the program at this fixture's BCCAS.INI, and LANG gives it the Russian
        ' locale.
        psi.EnvironmentVariables("WINDIR") = windir
        psi.EnvironmentVariables("LANG") = "ru_RU.UTF-8"
        Return Desktop.RunProgram(psi, name, password)
    End Function

    <Fact>
    Public Sub The_program_ends_with_its_message_after_the_sign_in()
        ' The bank has no program key, so after the sign-in window the program shows its error
        ' message and ends.
        Assert.Equal({"Регистрация Пользователя", "Сообщение об ошибке"}, RunProgram(user, "pw"))
    End Sub

    <Fact>
    Public Sub Start_ends_at_the_key_check_or_before_it()
        ' a wrong password is refused by LOGIN
        Assert.NotEqual(0, SignIn(user, "wrong"))
        ' LOGIN's refusal appears as a message box, which d captures.
        Assert.NotNull(d.Message("Неверное Имя или Пароль пользователя."))
        ' an ADMIN is not a USER, whom alone AppMain lets in
        Db.Sql("INSERT INTO USERS (USER_NAME, USER_PW, ROLE, BANK_ID) VALUES ('a" & user & "', 'pw', 'ADMIN', " & bank & ");")
        ' An ADMIN passes CheckSecurity with 0, and only the role it records tells it apart from
        ' an operator.
        Assert.Equal(0, SignIn("a" & user, "pw"))
        Assert.Equal("ADMIN", gUserRole)
        ' the operator of a bank without a key: one bank, its record read, the key empty ("Укажите Ключ ...")
        Assert.Equal(0, SignIn(user, "pw"))
        Assert.Equal("USER", gUserRole)
        ' The test reads one bank from UBound 1; the several-bank test expects more than 1.
        Assert.Equal(1, UBound(g_Array_BANK_ID))
        W3_VK.Common.MakeConnectionString()
        Assert.True(CheckNumbersOptions())
        Assert.Equal(0, SelectInfBank(g_Array_BANK_ID(0)))
        Assert.Equal("R" & bank, gBankRegNumber)
        ' Trim makes an empty or padded key compare as "", the case in which the start asks for a
        ' key.
        Assert.Equal("", Trim(gKEY_PRG))
        ' with a key, the key check refuses it
        Db.Sql("UPDATE BANKS SET KEY_PRG = 'K-" & bank & "' WHERE BANK_ID = " & bank)
        Assert.Equal(0, SelectInfBank(bank))
        Assert.Equal("K-" & bank, gKEY_PRG)
        ' DeCod is given the bank's key and the gChk globals, and the test expects it to answer
        ' False for this key.
        Assert.False(W3_VK.Common.DeCod(gKEY_PRG, gChkBankRegNumber, gChkCount, gChkType, gChkDate))
    End Sub

    <Fact>
    Public Sub A_user_of_several_banks_chooses_the_bank_whose_key_is_then_checked()
        ' With BANK_ID set to NULL the operator is tied to no single bank. The key is set so the
        ' test can check it is read for the bank chosen in the dialog.
        Db.Sql("UPDATE USERS SET BANK_ID = NULL WHERE USER_NAME = '" & user & "';" &
               "UPDATE BANKS SET KEY_PRG = 'K-" & bank & "' WHERE BANK_ID = " & bank)
        Assert.Equal(0, SignIn(user, "pw"))
        Assert.True(UBound(g_Array_BANK_ID) > 1)
        W3_VK.Common.MakeConnectionString()
        ' The handler must be registered before ShowDialog. It runs once the dialog shows, finds
        ' the grid row whose first column equals bank, makes it current, and clicks Select, which
        ' ends the modal dialog with gBANK_ID, gBankRegNumber and gKEY_PRG filled.
        d.OnShown(Of frmselbank)(Sub(f)
                                     For i = 0 To CInt(f.lngBANKSCount) - 1
                                         If CInt(f.grdBANKS(i, 0)) = bank Then f.grdBANKS.CurrentRowIndex = i
                                     Next
                                     f.btnSelect.PerformClick()
                                 End Sub)
        Dim sel As New frmselbank()
        sel.ShowDialog()
        Assert.Equal(bank, gBANK_ID)
        Assert.Equal("R" & bank, gBankRegNumber)
        Assert.Equal("K-" & bank, gKEY_PRG)
    End Sub

    ' ---- the draft lists ----

    <Fact>
    Public Sub Choose_a_client_and_open_the_three_draft_lists_with_a_drafts_lines()
        ' Status F shows as "Первичный" and S as "Повторный" in the lists below.
        Dim v = Draft("VAL_OPR", "F"), r = Draft("RUB", "S"), c = Draft("CONFIRM", "F")
        Dim main = Desk()
        Assert.Equal({"ЗАО Бета " & bank, "ООО Альфа " & bank}, main.CmbResidents.Items.Cast(Of String)())
        Assert.Equal(1, gCurID.RESIDENT_ID)
        main.MnuInfoPayment.PerformClick()
        Application.DoEvents()
        ' The list title is "Проект справки № " & id, two spaces, "от " and the date. Column 1
        ' holds the notification number and column 15 the status text.
        Assert.Equal("Проект справки № " & v & "  от " & Today.ToString("dd.MM.yyyy"), FrmSPR_VAL_OPR.FCombobox.Text)
        Assert.Equal("П-" & cur, FrmSPR_VAL_OPR.FGrid(0, 1))
        Assert.Equal("Первичный", FrmSPR_VAL_OPR.FGrid(0, 15))
        Assert.Equal("Первичный", FrmSPR_VAL_OPR.LStatus.Text)
        ' The confirmation list is opened through ToolBar1's handler instead of its menu item,
        ' which the other tests use.
        main.ToolBar1_ButtonClick(main.ToolBar1, New ToolBarButtonClickEventArgs(main.ToolBarCONFIRM))
        Assert.EndsWith("по ПС № " & ps.ToString("D8") & "/1001/0000/1/0", FrmSPR_CONFIRM.FCombobox.Text)
        Assert.Equal("1000/" & c, FrmSPR_CONFIRM.FGrid(0, 3))
        main.MnuReceiptCurrency.PerformClick()
        Assert.EndsWith("счет № 40702810" & rub1, FrmSPR_RUB.FCombobox.Text)
        Assert.Equal("Повторный", FrmSPR_RUB.FGrid(0, 10))
        ' Each of the three lists opens as its own MDI child.
        Assert.Equal(3, main.MdiChildren.Length)
        ' the other client has no drafts
        main.CmbResidents.SelectedIndex = 0
        Assert.Equal(0, FrmSPR_VAL_OPR.FCombobox.Items.Count)
        Assert.Equal(0, FrmSPR_RUB.FCombobox.Items.Count)
    End Sub

    <Fact>
    Public Sub The_seven_filter_items_list_the_drafts_of_their_status()
        ' One VAL_OPR draft per status, so each status filter should leave exactly one item.
        Dim ids = {"F", "S", "A", "N", "WF", "WS"}.ToDictionary(Function(s) s, Function(s) Draft("VAL_OPR", s))
        Dim main = Desk()
        main.MnuInfoPayment.PerformClick()
        Assert.Equal(6, FrmSPR_VAL_OPR.FCombobox.Items.Count)
        For Each pair In {Tuple.Create(main.FirstProject, "F"), Tuple.Create(main.SecProject, "S"), Tuple.Create(main.AgrProject, "A"),
                          Tuple.Create(main.UnAgrProject, "N"), Tuple.Create(main.FirstWorkProject, "WF"), Tuple.Create(main.SecWorkProject, "WS")}
            pair.Item1.PerformClick()
            ' The filter replaces the whole combo contents, so the list must equal exactly this
            ' one title.
            Assert.Equal({"Проект справки № " & ids(pair.Item2) & "  от " & Today.ToString("dd.MM.yyyy")}, FrmSPR_VAL_OPR.FCombobox.Items.Cast(Of String)())
            Assert.StartsWith("Включен фильтр", main.StatusBar1.Text)
        Next
        main.AllProject.PerformClick()
        Assert.Equal(6, FrmSPR_VAL_OPR.FCombobox.Items.Count)
        ' The status text ends with a trailing space.
        Assert.Equal("Фильтр отключен ", main.StatusBar1.Text)
    End Sub

    <Fact>
    Public Sub Refresh_lists_a_draft_submitted_meanwhile()
        Draft("RUB", "F")
        Dim main = Desk()
        main.MnuReceiptCurrency.PerformClick()
        Assert.Equal(1, FrmSPR_RUB.FCombobox.Items.Count)
        Draft("RUB", "S")
        ' The refresh button rereads the drafts, so the draft added after the list was opened
        ' appears as a second item.
        Click(main, main.ToolBarRefresh)
        Assert.Equal(2, FrmSPR_RUB.FCombobox.Items.Count)
    End Sub

    <Fact>
    Public Sub A_draft_without_lines_opens_its_list_with_the_commands_off()
        ' Headers without any line, one of each kind.
        Db.Sql(String.Format("INSERT INTO W3_SPR_VAL_OPR_PROJECT (BANK_ID, RESIDENT_ID, STATUS, D_INSERT) VALUES ({0}, 1, 'F', NOW());" &
            "INSERT INTO W3_SPR_RUB_PROJECT (BANK_ID, RESIDENT_ID, STATUS, D_INSERT) VALUES ({0}, 1, 'F', NOW());" &
            "INSERT INTO W3_SPR_CONFIRM_PROJECT (BANK_ID, RESIDENT_ID, PS_ID, STATUS, D_INSERT) VALUES ({0}, 1, {1}, 'F', NOW());", bank, ps))
        Dim main = Desk()
        For Each item In {main.MnuInfoPayment, main.MnuReceiptCurrency, main.MnuSPR_CONFIRM}
            item.PerformClick()
            Application.DoEvents()
            ' With no line to act on, the accept command stays off for each kind of list.
            Assert.False(main.ToolBarAdd.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub Without_an_open_list_or_a_chosen_client_the_commands_do_nothing()
        Dim main = Desk()
        ' No list is open, so View and Edit must show nothing; the assertion below expects exactly
        ' one message overall.
        Click(main, main.ToolBarView)
        Click(main, main.ToolBarEdit)
        ' a bank without clients: no client chosen, and (as at the program's start) the rouble list not loaded yet
        gCurID.RESIDENT_ID = 0 : FrmSPR_RUB.FCombobox = Nothing
        main.MnuReceiptCurrency.PerformClick()
        Application.DoEvents()
        Assert.Equal({"Клиент банка не выбран."}, d.Messages)
        Assert.False(main.ToolBarEdit.Enabled)
    End Sub

    ' ---- accept, reject, the operator's remark ----

    <Fact>
    Public Sub Accept_a_draft_of_each_kind_registers_it_and_again_gives_already_accepted()
        Dim ids = New Dictionary(Of String, Integer) From {{"VAL_OPR", Draft("VAL_OPR", "F")}, {"RUB", Draft("RUB", "S")}, {"CONFIRM", Draft("CONFIRM", "F")}}
        Dim main = Desk()
        ' These globals are what an accept stamps on the draft as the authorised person.
        gUPOLNOMB_FIO = "Иванов И.И." : gUPOLNOMB_DOL = "Начальник отдела"
        main.MnuInfoPayment.PerformClick()
        ' ToolBarAdd accepts the selected draft of the active list; ToolBarDelete rejects it.
        Click(main, main.ToolBarAdd)
        main.MnuSPR_CONFIRM.PerformClick()
        Click(main, main.ToolBarAdd)
        main.MnuReceiptCurrency.PerformClick()
        Click(main, main.ToolBarAdd)
        ' The confirmation prompts ("Вы действительно ...") are also in Messages, so only the
        ' accept texts are counted.
        Assert.Equal(3, d.Messages.Where(Function(m) m = "Проект справки принят.").Count())
        For Each kind In ids.Keys
            Assert.Equal("A" & vbTab & "Иванов И.И." & vbTab & "Начальник отдела", Stored(kind, ids(kind), "STATUS, UPOLNOMB_FIO, UPOLNOMB_DOL"))
            ' registered: the certificate made from the draft (the site's SVO, SPD and SRF pages list these)
            Assert.Equal(ids(kind).ToString(), Db.Sql("SELECT SPR_ID_PROJECT FROM SPR_" & kind & " WHERE SPR_ID = " & Stored(kind, ids(kind), "SPR_ID")))
        Next
        Dim site = WebSite()
        ' SVO lists currency-operation certificates and SRF rouble ones, each shown as "№ " &
        ' SPR_ID & " от " & date.
        For Each page In {"SVO", "SRF"}
            site.Get(page & ".aspx")
            Assert.Contains("№ " & Stored(If(page = "SVO", "VAL_OPR", "RUB"), ids(If(page = "SVO", "VAL_OPR", "RUB")), "SPR_ID") & " от " & Today.ToString("dd.MM.yyyy"), site.Html)
        Next
        Assert.Equal("Принят", FrmSPR_RUB.LStatus.Text)
        Assert.False(main.ToolBarAdd.Enabled)
        ' Accepting the same draft a second time is refused with the "already accepted" message.
        REFRESH.AgrSpr_Rub()
        Assert.Equal("Проект справки уже принят ранее.", d.Messages.Last())
    End Sub

    <Fact>
    Public Sub Reject_a_draft_marks_it_rejected_and_stamps_the_authorised_person()
        Dim v = Draft("VAL_OPR", "S")
        Dim main = Desk()
        gUPOLNOMB_FIO = "Петров П.П." : gUPOLNOMB_DOL = "Экономист"
        main.MnuInfoPayment.PerformClick()
        Click(main, main.ToolBarDelete)
        Assert.Equal("Проект справки отклонен.", d.Messages.Last())
        ' A rejected draft is stamped with the authorised person but gets no SPR_ID.
        Assert.Equal("N" & vbTab & "Петров П.П." & vbTab & "Экономист" & vbTab & "NULL", Stored("VAL_OPR", v, "STATUS, UPOLNOMB_FIO, UPOLNOMB_DOL, SPR_ID"))
        Assert.Equal("Отклонен", FrmSPR_VAL_OPR.LStatus.Text)
        Dim site = WebSite()
        site.Get("SVOPro.aspx")
        Assert.Contains("ОТКЛОНЁН", site.Html)
        Assert.Contains("Петров П.П.", site.Html)
    End Sub

    <Fact>
    Public Sub Cancelling_the_confirmation_changes_nothing()
        Dim c = Draft("CONFIRM", "F")
        Dim main = Desk()
        main.MnuSPR_CONFIRM.PerformClick()
        ' Cancel answers the confirmation prompt, so neither the accept nor the reject goes ahead
        ' and the status stays F.
        d.Answer = DialogResult.Cancel
        Click(main, main.ToolBarAdd)
        Click(main, main.ToolBarDelete)
        Assert.Equal("F", Stored("CONFIRM", c, "STATUS"))
    End Sub

    <Fact>
    Public Sub Change_the_operators_remark_through_Izmenit()
        Dim v = Draft("VAL_OPR", "F"), c = Draft("CONFIRM", "S")
        Dim main = Desk()
        ' Edit opens the detail dialog modally. The handler checks that it shows the draft's line,
        ' sets the operator's remark, saves with cmdAdd and closes, which returns control to
        ' Click.
        d.OnShown(Of FrmSPR_VAL_OPRD)(Sub(f)
                                          Assert.Equal("П-" & cur, f.tbN_UVED.Text)
                                          f.tbPrim.Text = "Уточните код"
                                          f.cmdAdd.PerformClick()
                                          f.Close()
                                      End Sub)
        main.MnuInfoPayment.PerformClick()
        Click(main, main.ToolBarEdit)
        d.OnShown(Of FrmSPR_CONFIRMD)(Sub(f)
                                          f.tbPrim.Text = "Нет ГТД"
                                          f.cmdAdd.PerformClick()
                                          f.Close()
                                      End Sub)
        main.MnuSPR_CONFIRM.PerformClick()
        Click(main, main.ToolBarEdit)
        Assert.Equal(2, d.Messages.Where(Function(m) m = "Изменения внесены.").Count())
        Assert.Equal("Уточните код", Db.Sql("SELECT PRIM_OPER FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & v))
        Assert.Equal("Нет ГТД", Db.Sql("SELECT PRIM_OPER FROM W3_SPR_CONFIRM_PROJECT_STR WHERE SPR_ID_PROJECT = " & c))
        ' After saving, the list reloads and shows the remark in column 13.
        Assert.Equal("Уточните код", FrmSPR_VAL_OPR.FGrid(0, 13))
    End Sub

    <Fact>
    Public Sub The_lists_context_menu_opens_the_drafts_detail_dialog()
        Draft("VAL_OPR", "F") : Draft("RUB", "F")
        Dim main = Desk()
        Dim shown As New List(Of String)
        d.OnShown(Of FrmSPR_VAL_OPRD)(Sub(f)
                                          shown.Add(f.GetType().Name)
                                          f.Close()
                                      End Sub)
        d.OnShown(Of FrmSPR_RUBD)(Sub(f)
                                      shown.Add(f.GetType().Name)
                                      f.Close()
                                  End Sub)
        main.MnuInfoPayment.PerformClick()
        ' On both lists the context menu's MnuAdd and MnuDel each open the detail dialog, so the
        ' dialog should appear four times in all.
        Dim vo = main.MdiChildren.OfType(Of FrmSPR_VAL_OPR)().Single()
        vo.MnuAdd.PerformClick()
        vo.MnuDel.PerformClick()
        main.MnuReceiptCurrency.PerformClick()
        Dim rub = main.MdiChildren.OfType(Of FrmSPR_RUB)().Single()
        rub.MnuAdd.PerformClick()
        rub.MnuDel.PerformClick()
        Assert.Equal({"FrmSPR_VAL_OPRD", "FrmSPR_VAL_OPRD", "FrmSPR_RUBD", "FrmSPR_RUBD"}, shown)
        ' The shared FGrid that the modules use is this instance's grid.
        Assert.Same(vo.GridSPR_VAL_OPR, FrmSPR_VAL_OPR.FGrid)
    End Sub

    <Fact>
    Public Sub Izmenit_on_a_filtered_rouble_list_shows_the_chosen_drafts_account()
        ' The two rouble drafts are on different accounts. The S filter leaves only the rub2
        ' draft, so Edit must show rub2's account rather than the first draft's.
        Draft("RUB", "F", rub1)
        Dim r = Draft("RUB", "S", rub2)
        Dim main = Desk()
        main.MnuReceiptCurrency.PerformClick()
        main.SecProject.PerformClick()
        Dim account As String = Nothing
        d.OnShown(Of FrmSPR_RUBD)(Sub(f)
                                      account = f.cmbNumSchet.Text
                                      f.tbPrim.Text = "Проверено"
                                      f.cmdAdd.PerformClick()
                                      f.Close()
                                  End Sub)
        Click(main, main.ToolBarEdit)
        Assert.Equal("40702810" & rub2, account)
        Assert.Equal("Проверено", Db.Sql("SELECT PRIM_OPER FROM W3_SPR_RUB_PROJECT_STR WHERE SPR_ID_PROJECT = " & r))
    End Sub

    <Fact>
    Public Sub The_authorised_person_is_kept_in_BCCAS_INI_and_stamped_on_the_next_accept()
        Dim v = Draft("VAL_OPR", "F")
        Dim main = Desk()
        d.OnShown(Of FrmUpolnomb)(Sub(f)
                                      f.TbUpolnombFIO.Text = "Сидоров С.С."
                                      f.TbUpolnombDOL.Text = "Заместитель"
                                      ' BtnSave writes the authorised person into BCCAS.INI in the
                                      ' Windows directory.
                                      f.BtnSave.PerformClick()
                                      f.Close()
                                  End Sub)
        main.MnuUpolnomb.PerformClick()
        Assert.Equal("Информацию об Уполномоченном лице Банка сохранена", d.Messages.Last())
        Dim ini = File.ReadAllText(Path.Combine(windir, "BCCAS.INI"))
        Assert.Contains("UPOLNOMB_FIO=Сидоров С.С.", ini)
        Assert.Contains("UPOLNOMB_DOL=Заместитель", ini)
        ' the next start reads it back (and then chooses the bank again)
        gUPOLNOMB_FIO = "" : gUPOLNOMB_DOL = ""
        ' ReadBCCASINI is expected to bring the stored name back even with the file name the
        ' sign-in form leaves.
        gBCCASINIFileName = windir & "\SOLTENOR.INI"   ' as the sign-in form leaves it
        Assert.Equal(0, W3_VK.Common.ReadBCCASINI())
        Assert.Equal("Сидоров С.С.", gUPOLNOMB_FIO)
        ' The bank is set again, as the start's bank choice would set it, before the next accept
        ' stamps the values read back from the INI.
        gBANK_ID = bank
        main.MnuInfoPayment.PerformClick()
        Click(main, main.ToolBarAdd)
        Assert.Equal("Сидоров С.С." & vbTab & "Заместитель", Stored("VAL_OPR", v, "UPOLNOMB_FIO, UPOLNOMB_DOL"))
    End Sub

    ' ---- the RC codes the procedures answer ----

    <Fact>
    Public Sub Accepting_answers_the_drafts_state_and_the_dictionary_checks()
        Dim main = Desk()
        main.MnuInfoPayment.PerformClick()
        For Each s In {"WF", "WS", "N"}
            Draft("VAL_OPR", s)
        Next
        ' The dictionary checks need a draft whose own status allows accepting, so bad (F) gets an
        ' unknown KODOP and badCur (S) an unknown currency.
        Dim bad = Draft("VAL_OPR", "F")
        Db.Sql("UPDATE W3_SPR_VAL_OPR_PROJECT_STR SET KODOP = '99999' WHERE SPR_ID_PROJECT = " & bad)
        Dim badCur = Draft("VAL_OPR", "S")
        Db.Sql("UPDATE W3_SPR_VAL_OPR_PROJECT_STR SET VALP = '999' WHERE SPR_ID_PROJECT = " & badCur)
        ' The list was opened before these drafts existed, so Refresh loads all five. Indexes 0 to
        ' 4 follow their creation order, which is the order of the expected messages.
        Click(main, main.ToolBarRefresh)
        For i = 0 To 4
            FrmSPR_VAL_OPR.FCombobox.SelectedIndex = i
            REFRESH.AgrSpr_Val_Opr()
        Next
        Assert.Equal({"Нельзя принять проект. Проект корректируется Клиентом.", "Нельзя принять проект. Проект повторно корректируется Клиентом.",
                      "Нельзя принять. Проект  отклонен.", "Нельзя принять проект. Код вида валютной операции отсутствует в справочнике.",
                      "Нельзя принять проект. Кода валюты платежа нет в справочнике."},
                     d.Messages.Where(Function(m) Not m.StartsWith("Вы действительно")))
        ' a customs declaration registered already
        Dim c1 = Draft("CONFIRM", "F"), c2 = Draft("CONFIRM", "F")
        ' Both CONFIRM drafts share one N_GTD. Once the first is accepted, accepting the second
        ' must be refused as a duplicate, and it stays F.
        Db.Sql("UPDATE W3_SPR_CONFIRM_PROJECT_STR SET N_GTD = 'GTD-" & bank & "' WHERE SPR_ID_PROJECT IN (" & c1 & ", " & c2 & ")")
        main.MnuSPR_CONFIRM.PerformClick()
        Click(main, main.ToolBarAdd)
        FrmSPR_CONFIRM.FCombobox.SelectedIndex = 1
        REFRESH.AgrSpr_Confirm()
        Assert.Equal("Нельзя принять проект.Дублирование ГТД .", d.Messages.Last())
        Assert.Equal("F", Stored("CONFIRM", c2, "STATUS"))
    End Sub

    <Fact>
    Public Sub Rejecting_answers_the_drafts_state()
        Dim main = Desk()
        For Each s In {"WF", "WS", "A", "N"}
            Draft("RUB", s)
        Next
        main.MnuReceiptCurrency.PerformClick()
        ' The four drafts are in the states WF, WS, A and N, in that order, and each gives its own
        ' refusal.
        For i = 0 To 3
            FrmSPR_RUB.FCombobox.SelectedIndex = i
            REFRESH.UnAgrSpr_Rub()
        Next
        Assert.Equal({"Нельзя отклонить проект.Проект корректируется Клиентом.", "Нельзя отклонить проект.Проект повторно корректируется Клиентом.",
                      "Нельзя отклонить, проект справки принят.", "Нельзя отклонить, проект уже отклонен."},
                     d.Messages.Where(Function(m) Not m.StartsWith("Вы действительно")))
    End Sub

    <Fact>
    Public Sub A_remark_on_a_line_gone_meanwhile_gives_the_RC_10_message()
        Dim v = Draft("VAL_OPR", "F")
        Dim main = Desk()
        d.OnShown(Of FrmSPR_VAL_OPRD)(Sub(f)
                                          ' The line is deleted while the dialog is open, so
                                          ' saving the remark finds no line and the program shows
                                          ' its edit error, which ends in vbCrLf.
                                          Db.Sql("DELETE FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & v)
                                          f.tbPrim.Text = "Уточните код"
                                          f.cmdAdd.PerformClick()
                                          f.Close()
                                      End Sub)
        main.MnuInfoPayment.PerformClick()
        Click(main, main.ToolBarEdit)
        Assert.Equal("Ошибка при редактировании валютной операции." & vbCrLf, d.Messages.Last())
    End Sub

    ' ---- windows and about box ----

    <Fact>
    Public Sub Arrange_the_windows_and_open_the_about_box()
        Dim main = Desk()
        main.MnuInfoPayment.PerformClick()
        main.MnuReceiptCurrency.PerformClick()
        main.WindowVertical.PerformClick()
        ' A vertical tile puts the two children side by side. The one-pixel slack allows touching
        ' edges, and the tops must match.
        Dim kids = main.MdiChildren.OrderBy(Function(f) f.Left).ToArray()
        Assert.True(kids(0).Right <= kids(1).Left + 1 AndAlso kids(0).Top = kids(1).Top)
        main.WindowHorizontal.PerformClick()
        kids = main.MdiChildren.OrderBy(Function(f) f.Top).ToArray()
        Assert.True(kids(0).Bottom <= kids(1).Top + 1 AndAlso kids(0).Left = kids(1).Left)
        main.WindowCascade.PerformClick()
        ' Cascade and Arrange are only run here; their layout is not checked.
        main.WindowArrange.PerformClick()
        Dim about As String = Nothing
        ' The about box is modal, so its caption and name are read in the handler before BtnOK
        ' closes it.
        d.OnShown(Of FrmAboutProgramm)(Sub(f)
                                           about = f.Text & ": " & f.LblName.Text
                                           f.BtnOK.PerformClick()
                                       End Sub)
        main.mnuAbout.PerformClick()
        Assert.Equal("О программе: Операционист Клиент-Банк", about)
    End Sub
End Class
