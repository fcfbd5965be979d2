' Drafts of certificates of currency operations (SVOPro, SVOProEdit, SVOProDetail), through the started site.
Public Class SvoDraftTests
    ''' <summary>
    ''' Set by SignIn, which each test calls first. NewDraft, Fields and the queries all use its
    ''' bank and resident.
    ''' </summary>
    Private u As WebUser
    ''' <summary>
    ''' Ids of this test's account and deal passport, drawn fresh from Db.NewId in SignIn.
    ''' </summary>
    Private schet, ps As Integer

    ''' <summary>A fresh web user with an account and a deal passport (contract currency 840), signed in.</summary>
    Private Function SignIn() As Site
        u = Db.NewWebUser()
        schet = Db.NewId() : ps = Db.NewId()
        ' The shared reference rows use INSERT IGNORE because other tests insert the same codes.
        ' The account (number "40702840" plus its id, currency 840) and the passport (contract
        ' currency 840) are per test. The 978 and 002 cases in
        ' Procedure_refuses_a_line_with_its_return_code fail against these rows.
        Db.Sql(String.Format("INSERT IGNORE INTO VALW VALUES ('840', 'Доллар США'), ('978', 'Евро'), ('036', 'Австралийский доллар');" &
            "INSERT IGNORE INTO VIDOP VALUES ('01010', 'Расчеты резидентов'), ('10100', 'Авансовый платеж');" &
            "INSERT INTO SCHET (SCHET_ID, BANK_ID, RESIDENT_ID, N_SCHET, KVAL) VALUES ({0}, {2}, {3}, '40702840{0}', '840');" &
            "INSERT INTO PS (PS_ID, BANK_ID, RESIDENT_ID, N_PS, TYPE, KVALK) VALUES ({1}, {2}, {3}, '{1}/0001/0001/1/0', '1', '840');",
            schet, ps, u.BankId, u.ResidentId))
        Dim s As New Site()
        s.SignIn(u.Name, u.Password)
        Return s
    End Function

    ''' <summary>Inserts a draft (status, creation date) with lines (NPP, N_UVED, PRIM_OPER); answers its id.</summary>
    Private Function NewDraft(ByVal status As String, ByVal created As String, ByVal ParamArray lines() As String) As String
        ' The line statement keeps {0} and @id for Db.NewRows. Each item of lines fills (NPP,
        ' N_UVED, PRIM_OPER), and the rest is fixed: date 2024-02-01, direction 2, code 10100,
        ' currency 840, sum 50.
        Return Db.NewRows(String.Format("INSERT INTO W3_SPR_VAL_OPR_PROJECT (BANK_ID, RESIDENT_ID, STATUS, D_INSERT) " &
            "VALUES ({0}, {1}, '{2}', '{3}')", u.BankId, u.ResidentId, status, created),
            "INSERT INTO W3_SPR_VAL_OPR_PROJECT_STR (SPR_ID_PROJECT, NPP, N_UVED, PRIM_OPER, SCHET_ID, D_SPR, DIRECTION, KODOP, VALP, SUMP) " &
            "VALUES (@id, {0}, " & schet & ", '2024-02-01', '2', '10100', '840', 50)", lines)
    End Function

    ''' <summary>
    ''' Answers "" once the draft row is gone, which
    ''' Draft_is_deleted_after_confirmation_but_not_once_accepted relies on.
    ''' </summary>
    Private Function Status(ByVal draft As String) As String
        Return Db.Sql("SELECT STATUS FROM W3_SPR_VAL_OPR_PROJECT WHERE SPR_ID_PROJECT = " & draft)
    End Function

    Private Function Lines(ByVal draft As String) As String
        Return Db.Sql("SELECT COUNT(*) FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft)
    End Function

    ''' <summary>Fields of a valid operation line for SVOProEdit.aspx, changed by the pairs given.</summary>
    Private Function Fields(ByVal ParamArray changes() As String) As String()
        ' Dates are DDMMYY, so "010224" is stored as 2024-02-01. Sums use a decimal comma, so
        ' "100,50" is stored as 100.50. The names in changes must be names in this list for
        ' Site.Changed to replace them.
        Return Site.Changed({"NPP", "1", "NUved", "U-1", "DDSchet", schet.ToString(), "Data", "010224",
            "DDNaprPlat", "1", "DDKodValOper", "01010", "KodValD", "036", "SumD", "100,50", "DDNPS", ps.ToString(),
            "KodValK", "840", "SumK", "70,25", "PrimCl", "аванс"}, changes)
    End Function

    <Fact>
    Public Sub List_filters_by_dates_and_status_and_shows_lines_and_status_panel()
        Dim s = SignIn()
        Dim march = NewDraft("N", "2024-03-01 10:00", "1, 'U-MARCH', 'Нет документа'", "2, 'U-MARCH-2', NULL")
        ' Links the March draft to a certificate presented on 2024-03-06 and records the bank
        ' officer's name, position and time. The list later shows all of these for that draft.
        Db.Sql("INSERT INTO SPR_VAL_OPR (BANK_ID, RESIDENT_ID, D_PRED, SPR_ID_PROJECT) VALUES (" & u.BankId & ", " & u.ResidentId & ", '2024-03-06', " & march & ");" &
               "UPDATE W3_SPR_VAL_OPR_PROJECT SET UPOLNOMB_FIO = 'Иванов И.И.', UPOLNOMB_DOL = 'экономист', " &
               "UPOLNOMB_DATE = '2024-03-05 09:07:05', SPR_ID = LAST_INSERT_ID() WHERE SPR_ID_PROJECT = " & march)
        Dim may = NewDraft("WF", "2024-05-01 10:00", "1, 'U-MAY', NULL")
        ' Unfiltered, both drafts are counted, and the May draft (WF) is the one whose lines,
        ' status and send button are shown.
        s.Get("SVOPro.aspx")
        Assert.Contains("Список проектов справок (2)", s.Html)
        Assert.Contains("U-MAY", s.Html)
        Assert.Contains("В РАБОТЕ (первичный)", s.Html)
        Assert.Contains("value=""Передать в банк""", s.Html)
        Assert.Contains("SVOProEdit.aspx?NPP=1", s.Html)
        ' Filtering 01.02.24 to 01.03.24 keeps the draft created 2024-03-01 10:00, so the end day
        ' counts in full. The May draft falls outside the range.
        s.Click("BtFlt", "DataS", "010224", "DataPo", "010324")
        Assert.Contains("Фильтр включен", s.Html)
        Assert.Contains("Список проектов справок (1)", s.Html)
        Assert.Contains("№ " & march & " от 01.03.2024", s.Html)
        Assert.Contains("Найдено всего валютных операций по текущему проекту справки: 2", s.Html)
        Assert.Contains("ОТКЛОНЁН", s.Html)
        Assert.Contains("<b>есть</b>", s.Html)
        ' The operator's note PRIM_OPER is shown between quotes that the page encodes as &#39;.
        Assert.Contains("Отметка операциониста: &#39;&#39; Нет документа &#39;&#39;", s.Html)
        Assert.Contains("Иванов И.И.", s.Html)
        ' The ru-RU time has no leading zero on the hour: 09:07:05 appears as 9:07:05.
        Assert.Contains("05.03.2024 9:07:05", s.Html)
        Assert.Contains("от 06.03.2024", s.Html)
        Assert.DoesNotContain("value=""Передать в банк""", s.Html)
        s.Click("BtFlt", "DataS", "", "DataPo", "", "DDStatusPro", "WF")
        Assert.Contains("Список проектов справок (1)", s.Html)
        Assert.Contains("№ " & may & " от 01.05.2024", s.Html)
        ' "0103" is not six digits, so the date filter is refused.
        s.Click("BtFlt", "DataS", "0103", "DDStatusPro", "")
        Assert.Contains("Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !", s.Html)
        ' a filter that finds nothing disables the list; the next one, whose first draft has no lines, enables it again
        NewDraft("WF", "2024-06-01 10:00")
        ' Nothing was created in January 2020, so the draft list comes back disabled.
        s.Click("BtFlt", "DataS", "010120", "DataPo", "020120")
        Assert.Matches("<select[^>]*DDListSPD[^>]*disabled", s.Html)
        ' With the filter cleared, the newest draft is the June one with no lines. The page says
        ' so and enables the list again.
        s.Click("BtFlt", "DataS", "", "DataPo", "")
        Assert.Contains("По текущему проекту справки данных не найдено!", s.Html)
        Assert.DoesNotMatch("<select[^>]*DDListSPD[^>]*disabled", s.Html)
    End Sub

    <Fact>
    Public Sub New_draft_starts_with_its_first_operation_and_stores_the_codes_with_leading_zeros()
        Dim s = SignIn()
        s.Get("SVOPro.aspx")
        Assert.Contains("Данных не найдено!", s.Html)
        s.Click("BtAddPro")
        Assert.Contains("Ввод нового проекта справки о валютных операциях", s.Html)
        ' The first save creates both the draft and its first line, then the page switches to
        ' correcting that line.
        s.Click("BtSave", Fields())
        Assert.Contains("Проект справки успешно добавлен в базу данных", s.Html)
        Assert.Contains("Корректировка валютной операции проекта справки", s.Html)
        Dim draft = Db.Sql("SELECT SPR_ID_PROJECT FROM W3_SPR_VAL_OPR_PROJECT WHERE BANK_ID = " & u.BankId)
        Assert.Equal("WF", Status(draft))
        ' Db.Sql answers a row as tab-separated columns. The posted "100,50" and "010224" come
        ' back as 100.50 and 2024-02-01.
        Assert.Equal(String.Join(vbTab, "1", "U-1", "2024-02-01", "1", "01010", "036", "100.50", ps, "840", "70.25", "аванс"),
            Db.Sql("SELECT NPP, N_UVED, D_SPR, DIRECTION, KODOP, VALP, SUMP, PS_ID, VALK, SUMK, PRIM_CLIENT " &
                   "FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft))
        ' the saved line reloads: names of the currencies, and the codes chosen again in the lists
        Assert.Contains("Австралийский доллар", s.Html)
        Assert.Matches("<option selected=""selected"" value=""01010"">", s.Html)
        Assert.Matches("<option selected=""selected"" value=""1"">", s.Html)
    End Sub

    <Fact>
    Public Sub Second_operation_is_added_to_the_current_draft_and_close_goes_back_to_the_list()
        Dim s = SignIn()
        Dim draft = NewDraft("F", "2024-03-01 10:00", "1, 'U-1', NULL")
        s.Get("SVOPro.aspx")
        s.Click("BtAddSpr")
        Assert.Contains("Ввод новой валютной операции проекта справки", s.Html)
        Assert.Contains("№ " & draft & " от 01.03.2024", s.Html)
        ' Passport -1 with an empty contract currency and sum is stored as NULL, NULL and 0.00.
        s.Click("BtSave", Fields("NPP", "2", "NUved", "U-2", "DDNPS", "-1", "KodValK", "", "SumK", ""))
        Assert.Contains("Валютная операция проекта справки успешно добавлена в базу данных", s.Html)
        Assert.Equal("2", Lines(draft))
        Assert.Equal(String.Join(vbTab, "NULL", "NULL", "0.00"), Db.Sql("SELECT PS_ID, VALK, SUMK FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE NPP = 2 AND SPR_ID_PROJECT = " & draft))
        ' Adding a line moves the draft from F to WF.
        Assert.Equal("WF", Status(draft))
        ' Priz_Delete is posted as "1" with the close button. Send follows the redirect, so Url
        ' ends on the list.
        s.Click("BtClose", "Priz_Delete", "1")
        Assert.EndsWith("SVOPro.aspx", s.Url)
        Assert.Contains("U-2", s.Html)
    End Sub

    <Fact>
    Public Sub Operation_is_edited_and_renumbered_and_the_rejected_draft_goes_back_in_work()
        Dim s = SignIn()
        Dim draft = NewDraft("N", "2024-03-01 10:00", "1, 'U-1', NULL")
        s.Get("SVOPro.aspx")
        ' The list is opened first, as in every test here, before the edit page, which is
        ' addressed by NPP alone.
        s.Get("SVOProEdit.aspx?NPP=1")
        Assert.Contains("Корректировка валютной операции проекта справки", s.Html)
        Assert.Contains("value=""U-1""", s.Html)
        ' The stored 2024-02-01 and 50 are shown as 01.02.2024 and 50,00.
        Assert.Contains("value=""01.02.2024""", s.Html)
        Assert.Contains("value=""50,00""", s.Html)
        ' Only NPP and SumD change; direction 2 and code 10100 come back unchanged from the page's
        ' own fields. The rejected draft (N) becomes WS.
        s.Click("BtSave", "NPP", "5", "SumD", "75,5", "Priz_Changes", "1")
        Assert.Contains("Изменения успешно записаны в базу данных.", s.Html)
        Assert.Equal(String.Join(vbTab, "5", "75.50", "2", "10100"), Db.Sql("SELECT NPP, SUMP, DIRECTION, KODOP FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft))
        Assert.Equal("WS", Status(draft))
    End Sub

    <Fact>
    Public Sub Detail_page_shows_the_drafts_operations()
        Dim s = SignIn()
        Dim draft = NewDraft("WF", "2024-03-01 10:00", "1, 'U-DETAIL-1', NULL", "2, 'U-DETAIL-2', NULL")
        s.Get("SVOPro.aspx")
        Assert.Contains("href=""SVOProDetail.aspx""", s.Html)
        s.Get("SVOProDetail.aspx")
        Assert.Contains("№ " & draft & " от 01.03.2024", s.Html)
        Assert.Contains("U-DETAIL-1", s.Html)
        Assert.Contains("U-DETAIL-2", s.Html)
        Assert.Contains("40702840" & schet, s.Html)
    End Sub

    <Theory>
    <InlineData("Data", "320124", "Ошибка! Неверная Дата! Формат даты: ДДММГГ")>
    <InlineData("SumD", "сто", "Ошибка! Неверная Сумма платежа! Разделитель дробной части - запятая.")>
    <InlineData("DDKodValOper", "", "Ошибка! Необходимо выбрать Код вида валютной операции!")>
    Public Sub Invalid_line_is_refused_with_the_pages_message(ByVal field As String, ByVal value As String, ByVal message As String)
        Dim s = SignIn()
        s.Get("SVOProEdit.aspx?NewProject=1")
        ' Each case breaks one field of an otherwise valid line, for example day 32 in "320124",
        ' and no draft may be created.
        s.Click("BtSave", Fields(field, value))
        Assert.Contains(message, s.Html)
        Assert.Contains("Сохранить невозможно!", s.Html)
        Assert.Equal("0", Db.Sql("SELECT COUNT(*) FROM W3_SPR_VAL_OPR_PROJECT WHERE BANK_ID = " & u.BankId))
    End Sub

    <Theory>
    <InlineData("KodValD", "002", "Ошибка! Код валюты платежа не найден в справочнике!")>
    <InlineData("KodValK", "002", "Ошибка! Код валюты цены контракта не найден в справочнике!")>
    <InlineData("KodValK", "978", "Ошибка! Указанный Код валюты цены контракта не совпадает с кодом валюты цены контракта, указанным в Паспорте сделки!")>
    <InlineData("NPP", "1", "Ошибка! Дублирование порядковых номеров строк в справке!")>
    Public Sub Procedure_refuses_a_line_with_its_return_code(ByVal field As String, ByVal value As String, ByVal message As String)
        Dim s = SignIn()
        Dim draft = NewDraft("WF", "2024-03-01 10:00", "1, 'U-1', NULL")
        s.Get("SVOPro.aspx")
        s.Click("BtAddSpr")
        s.Click("BtSave", Fields("NPP", "2", field, value))
        Assert.Contains(message, s.Html)
        Assert.Equal("1", Lines(draft))
    End Sub

    <Fact>
    Public Sub Unknown_operation_code_and_accepted_draft_are_refused()
        Dim s = SignIn()
        ' The code falls in 20000 to 29999, so parallel tests are unlikely to share it. It is
        ' deleted only after the entry page has listed it, so the save reaches the server's own
        ' check.
        Dim code = (20000 + Db.NewId() Mod 10000).ToString()
        Db.Sql("INSERT IGNORE INTO VIDOP VALUES ('" & code & "', 'Код теста')")
        Dim draft = NewDraft("WF", "2024-03-01 10:00", "1, 'U-1', NULL")
        s.Get("SVOPro.aspx")
        s.Click("BtAddSpr")
        Db.Sql("DELETE FROM VIDOP WHERE KOD = '" & code & "'")
        s.Click("BtSave", Fields("NPP", "2", "DDKodValOper", code))
        Assert.Contains("Ошибка! Код валютной операции не найден в справочнике!", s.Html)
        ' Once the draft is accepted (A), saving is refused and the page switches to view mode
        ' with no save button.
        Db.Sql("UPDATE W3_SPR_VAL_OPR_PROJECT SET STATUS = 'A' WHERE SPR_ID_PROJECT = " & draft)
        s.Click("BtSave", Fields("NPP", "2"))
        Assert.Contains("Ошибка! Проект справки имеет статус ''ПРИНЯТ'', внесение изменений запрещено!", s.Html)
        Assert.Contains("Просмотр валютной операции проекта справки", s.Html)
        Assert.DoesNotContain("value=""Сохранить""", s.Html)
        Assert.Equal("1", Lines(draft))
    End Sub

    <Fact>
    Public Sub Line_is_deleted_after_confirmation_and_a_line_gone_meanwhile_cannot_be()
        Dim s = SignIn()
        Dim draft = NewDraft("S", "2024-03-01 10:00", "1, 'U-1', NULL", "2, 'U-2', NULL")
        s.Get("SVOPro.aspx")
        s.Get("SVOProEdit.aspx?NPP=2")
        ' Priz_Delete "0" stands for an unconfirmed delete, which leaves both lines in place.
        s.Click("BtDelete", "Priz_Delete", "0")
        Assert.Equal("2", Lines(draft))
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.EndsWith("SVOPro.aspx", s.Url)
        Assert.Equal("1", Lines(draft))
        ' Deleting a line of a draft in S puts it back in work as WS.
        Assert.Equal("WS", Status(draft))
        s.Get("SVOProEdit.aspx?NPP=1")
        ' The lines are removed behind the open edit page, so the confirmed delete finds nothing
        ' to remove.
        Db.Sql("DELETE FROM W3_SPR_VAL_OPR_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft)
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.Contains("Ошибка! Невозможно удалить запись!", s.Html)
    End Sub

    <Fact>
    Public Sub Draft_is_deleted_after_confirmation_but_not_once_accepted()
        Dim s = SignIn()
        Dim kept = NewDraft("WF", "2024-03-01 10:00", "1, 'U-1', NULL")
        Dim gone = NewDraft("WF", "2024-04-01 10:00", "1, 'U-2', NULL")
        s.Get("SVOPro.aspx")
        ' The April draft is the list's current one and is the one deleted. Once it is gone, the
        ' March draft becomes current.
        s.Click("BtDelete", "Priz_Delete", "0")
        Assert.Equal("WF", Status(gone))
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.Contains("Проект справки был успешно удалён из базы данных.", s.Html)
        Assert.Equal("", Status(gone))
        Assert.Equal("0", Lines(gone))
        Assert.Contains("Список проектов справок (1)", s.Html)
        Db.Sql("UPDATE W3_SPR_VAL_OPR_PROJECT SET STATUS = 'A' WHERE SPR_ID_PROJECT = " & kept)
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.Contains("Ошибка! Невозможно удалить проект.", s.Html)
        Assert.Equal("A", Status(kept))
    End Sub

    <Theory>
    <InlineData("WF", "F", "ПЕРВИЧНЫЙ")>
    <InlineData("WS", "S", "ПОВТОРНЫЙ")>
    Public Sub Draft_sent_to_the_bank_becomes_visible_to_the_operator(ByVal before As String, ByVal after As String, ByVal label As String)
        Dim s = SignIn()
        Dim draft = NewDraft(before, "2024-03-01 10:00", "1, 'U-1', NULL")
        s.Get("SVOPro.aspx")
        ' BtEndVvod moves WF to F and WS to S. The page then shows the matching label and no
        ' longer offers the send button.
        s.Click("BtEndVvod")
        Assert.Equal(after, Status(draft))
        Assert.Contains(label, s.Html)
        Assert.Contains("Проект доступен операционисту банка", s.Html)
        Assert.DoesNotContain("value=""Передать в банк""", s.Html)
    End Sub
End Class
