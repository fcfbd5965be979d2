' Drafts of certificates of supporting documents (SPDPro, SPDProEdit, SPDProDetail), through the started site.
Public Class SpdDraftTests
    ''' <summary>A fresh web user with one deal passport (contract currency 840), the currencies and the document codes; answers the passport's id.</summary>
    Private Function NewPassport(ByRef u As WebUser) As Integer
        ' NewWebUser makes the user valid from yesterday for a year, so the sign-in below is
        ' accepted.
        u = Db.NewWebUser()
        Dim ps = Db.NewId()
        ' INSERT IGNORE lets every test add the shared currency and document-code rows without
        ' failing on keys that another test already inserted. The passport number begins with its
        ' own id, so the tests can find it in the page.
        Db.Sql(String.Format("INSERT IGNORE INTO VALW VALUES ('840', 'Доллар США'), ('978', 'Евро');" &
            "INSERT IGNORE INTO CONFIRM_DOC VALUES ('01', 'ГТД (вывоз)'), ('04', 'Акт');" &
            "INSERT INTO PS (PS_ID, BANK_ID, RESIDENT_ID, N_PS, TYPE, KVALK) VALUES ({0}, {1}, {2}, '{0}/0001/0001/1/1', '1', '840');",
            ps, u.BankId, u.ResidentId))
        Return ps
    End Function

    ''' <summary>The same, signed in with the passport chosen as the current one on PS.aspx.</summary>
    Private Function SignInWithPassport(ByRef u As WebUser, ByRef ps As Integer) As Site
        ps = NewPassport(u)
        Dim s As New Site()
        s.SignIn(u.Name, u.Password)
        s.Get("PS.aspx")
        ' Posts back the first grdPS link in the page. This makes the new passport the current
        ' one, which the SPD pages then work on.
        s.PostBack(s.PostBackTarget("grdPS\$[^'&]+"), "")
        Return s
    End Function

    ''' <summary>Inserts a draft of the passport (status, creation date, extra header columns) with lines (NPP, KODD, N_GTD, SUMP, PRIM_OPER); answers its id.</summary>
    Private Function NewDraft(ByVal u As WebUser, ByVal ps As Integer, ByVal status As String, ByVal created As String,
                              ByVal ParamArray lines() As String) As String
        Return Db.NewRows(String.Format("INSERT INTO W3_SPR_CONFIRM_PROJECT (BANK_ID, RESIDENT_ID, PS_ID, STATUS, D_INSERT) " &
            "VALUES ({0}, {1}, {2}, '{3}', '{4}')", u.BankId, u.ResidentId, ps, status, created),
            "INSERT INTO W3_SPR_CONFIRM_PROJECT_STR (SPR_ID_PROJECT, NPP, KODD, N_GTD, SUMP, PRIM_OPER, D_DOC, VALP, VALK, SUMK) " &
            "VALUES (@id, {0}, '2024-02-01', '840', '840', 0)", lines)
    End Function

    Private Function Status(ByVal draft As String) As String
        ' Returns an empty string once the draft row is gone; the delete tests compare against
        ' that.
        Return Db.Sql("SELECT STATUS FROM W3_SPR_CONFIRM_PROJECT WHERE SPR_ID_PROJECT = " & draft)
    End Function

    Private Function Lines(ByVal draft As String) As String
        Return Db.Sql("SELECT COUNT(*) FROM W3_SPR_CONFIRM_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft)
    End Function

    <Fact>
    Public Sub List_filters_by_dates_and_status_and_shows_lines_and_status_panel()
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        ' The march draft has status N and two lines, the first of them with an operator note. The
        ' may draft below has status WF and a single line.
        Dim march = NewDraft(u, ps, "N", "2024-03-01 10:00", "1, '01', 'GTD-MARCH', 10, 'Нет даты ГТД'", "2, '04', '', 20, NULL")
        ' These fields are the authorised person, position and time that the status panel of the
        ' march draft is expected to show.
        Db.Sql("UPDATE W3_SPR_CONFIRM_PROJECT SET UPOLNOMB_FIO = 'Иванов И.И.', UPOLNOMB_DOL = 'экономист', " &
               "UPOLNOMB_DATE = '2024-03-05 09:07:05' WHERE SPR_ID_PROJECT = " & march)
        Dim may = NewDraft(u, ps, "WF", "2024-05-01 10:00", "1, '04', '', 30, NULL")
        s.Get("SPDPro.aspx")
        ' Before any filter is applied, the passport line counts both drafts.
        Assert.Contains(ps & "/0001/0001/1/1 (проектов: 2)", s.Html)
        Assert.Contains("Список проектов справок (2)", s.Html)
        Assert.Contains("В РАБОТЕ (первичный)", s.Html)
        ' Unfiltered, the list opens on a draft with one line. Only may has one line, and its WF
        ' status goes with the send button.
        Assert.Contains("Найдено всего подтверждающих документов по текущему проекту справки: 1", s.Html)
        Assert.Contains("value=""Передать в банк""", s.Html)
        ' The dates are DDMMYY, so this filter runs from 1 Feb 2024 to 1 Mar 2024. It keeps march,
        ' created 2024-03-01 10:00, which shows that the upper day is included whole; it drops
        ' may.
        s.Click("BtFlt", "DataS", "010224", "DataPo", "010324")
        Assert.Contains("Фильтр включен", s.Html)
        Assert.Contains("Список проектов справок (1)", s.Html)
        Assert.Contains("№ " & march & " от 01.03.2024", s.Html)
        Assert.Contains("GTD-MARCH", s.Html)
        Assert.Contains("ОТКЛОНЁН", s.Html)
        Assert.Contains("<b>есть</b>", s.Html)
        Assert.Contains("Отметка операциониста: &#39;&#39; Нет даты ГТД", s.Html)
        Assert.Contains("Иванов И.И.", s.Html)
        Assert.Contains("05.03.2024 9:07:05", s.Html)
        ' With status N in front, the send button is expected to be gone.
        Assert.DoesNotContain("value=""Передать в банк""", s.Html)
        ' Clearing both dates and choosing WF leaves only may.
        s.Click("BtFlt", "DataS", "", "DataPo", "", "DDStatusPro", "WF")
        Assert.Contains("Список проектов справок (1)", s.Html)
        Assert.Contains("№ " & may & " от 01.05.2024", s.Html)
        ' "0103" has four digits, not the six of DDMMYY, so the filter is refused with the message
        ' for the "from" date.
        s.Click("BtFlt", "DataS", "0103", "DDStatusPro", "")
        Assert.Contains("Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !", s.Html)
    End Sub

    <Fact>
    Public Sub New_draft_first_line_second_line_edit_and_detail_page()
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        s.Get("SPDPro.aspx")
        ' The new passport has no drafts yet.
        Assert.Contains("Данных не найдено!", s.Html)
        s.Click("BtAddPro")
        Assert.Contains("Ввод нового проекта справки о подтверждающих документах", s.Html)
        ' The sums use a comma as the decimal separator. Saving this first line also creates the
        ' draft header.
        s.Click("BtSave", "NPP", "1", "Data", "010224", "DDKodDoc", "04", "KodValD", "840", "SumD", "100,50", "SumK", "100,50")
        Assert.Contains("Проект справки успешно добавлен в базу данных", s.Html)
        ' The bank and passport are fresh, so this returns the single draft that the page just
        ' made.
        Dim draft = Db.Sql(String.Format("SELECT SPR_ID_PROJECT FROM W3_SPR_CONFIRM_PROJECT WHERE BANK_ID = {0} AND PS_ID = {1}", u.BankId, ps))
        ' A draft made through the page starts as WF.
        Assert.Equal("WF", Status(draft))
        s.Get("SPDPro.aspx")
        Assert.Contains("Список проектов справок (1)", s.Html)
        Assert.Contains("100,50", s.Html)
        s.Click("BtAddSpr")
        Assert.Contains("Ввод нового подтверждающего документа проекта справки", s.Html)
        ' Code 01 requires a customs declaration number. The date is given with dots here, unlike
        ' the six-digit form used elsewhere.
        s.Click("BtSave", "NPP", "2", "Data", "02.02.2024", "DDKodDoc", "01", "NGTD", "10000010/020224/0000001",
                "KodValD", "978", "SumD", "90", "SumK", "100")
        Assert.Contains("Документ проекта справки успешно добавлен в базу данных", s.Html)
        s.Get("SPDProEdit.aspx?NPP=2")
        Assert.Contains("Корректировка подтверждающего документа проекта справки", s.Html)
        Assert.Contains("10000010/020224/0000001", s.Html)
        ' Only NPP and SumD are changed, so the line moves from number 2 to 3 and its sum from 90
        ' to 95.
        s.Click("BtSave", "NPP", "3", "SumD", "95")
        Assert.Contains("Изменения успешно записаны в базу данных.", s.Html)
        ' mysql prints the columns separated by tabs, the rows separated by newlines and decimals
        ' with a point: the first line keeps 100.50 at NPP 1, and the edited line is now NPP 3
        ' with 95.00.
        Assert.Equal("1" & vbTab & "100.50" & vbLf & "3" & vbTab & "95.00",
                     Db.Sql("SELECT NPP, SUMP FROM W3_SPR_CONFIRM_PROJECT_STR WHERE SPR_ID_PROJECT = " & draft & " ORDER BY NPP"))
        ' Closing with Priz_Delete 1 is expected to leave the edit page for the list.
        s.Click("BtClose", "Priz_Delete", "1")
        Assert.EndsWith("SPDPro.aspx", s.Url)
        s.Get("SPDProDetail.aspx")
        ' The header was made by the page during this test, so its date is today.
        Assert.Contains("№ " & draft & " от " & DateTime.Now.ToString("dd.MM.yyyy"), s.Html)
        Assert.Contains("10000010/020224/0000001", s.Html)
        Assert.Contains("02.02.2024", s.Html)
        ' signing in again leads back to the page last seen
        s.Get("main.aspx")
        ' The page last seen is recorded, and main.aspx is expected to forward to it.
        Assert.EndsWith("SPDProDetail.aspx", s.Url)
    End Sub

    <Theory>
    <InlineData("320124", "04", "", "10", "Ошибка! Неверная Дата! Формат даты: ДДММГГ")>
    <InlineData("010224", "01", "", "10", "Ошибка! Необходимо заполнить поле Номер таможенной декларации!")>
    <InlineData("010224", "04", "", "1O", "Ошибка! Неверная Сумма документа! Разделитель дробной части - запятая.")>
    Public Sub Invalid_line_is_refused_with_the_message(ByVal data As String, ByVal kodd As String, ByVal gtd As String,
                                                        ByVal sum As String, ByVal message As String)
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        ' NewProject=1 opens the form for a new draft without going through the list.
        s.Get("SPDProEdit.aspx?NewProject=1")
        ' Each row has exactly one bad field: day 32, code 01 with no declaration number, or a
        ' letter O inside the sum "1O".
        s.Click("BtSave", "NPP", "1", "Data", data, "DDKodDoc", kodd, "NGTD", gtd, "KodValD", "840", "SumD", sum, "SumK", "10")
        Assert.Contains(message, s.Html)
        Assert.Contains("Сохранить невозможно!", s.Html)
        ' A refused first line leaves no draft header behind either.
        Assert.Equal("0", Db.Sql("SELECT COUNT(*) FROM W3_SPR_CONFIRM_PROJECT WHERE PS_ID = " & ps))
    End Sub

    <Theory>
    <InlineData("1", "840", "WF", "Ошибка! Дублирование порядковых номеров строк в справке!")>
    <InlineData("2", "999", "WF", "Ошибка! Код валюты документа не найден в справочнике!")>
    <InlineData("2", "840", "A", "Ошибка! Проект справки имеет статус ''ПРИНЯТ'', внесение изменений запрещено!")>
    Public Sub Line_refused_by_the_database_says_why(ByVal npp As String, ByVal valp As String, ByVal statusMeanwhile As String, ByVal message As String)
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        ' The draft starts with line NPP 1, so NPP 1 in the first row is a duplicate.
        Dim draft = NewDraft(u, ps, "WF", "2024-05-01", "1, '04', '', 30, NULL")
        s.Get("SPDPro.aspx")
        s.Click("BtAddSpr")
        ' The status changes after the form has opened, so the accepted-status refusal in the
        ' third row must happen at save time; the other rows keep WF.
        Db.Sql(String.Format("UPDATE W3_SPR_CONFIRM_PROJECT SET STATUS = '{0}' WHERE SPR_ID_PROJECT = {1}", statusMeanwhile, draft))
        ' SumK equals SumD when the document currency is 840, like the passport's, and differs
        ' otherwise, so only the column named in the row is wrong.
        s.Click("BtSave", "NPP", npp, "Data", "010224", "DDKodDoc", "04", "KodValD", valp, "SumD", "5", "SumK", If(valp = "840", "5", "6"))
        Assert.Contains(message, s.Html)
        ' Whichever check refuses the line, the draft keeps its single original line.
        Assert.Equal("1", Lines(draft))
    End Sub

    <Fact>
    Public Sub Delete_a_line_after_confirmation_and_the_draft_with_its_last_line()
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        ' The draft has status F and two lines.
        Dim draft = NewDraft(u, ps, "F", "2024-05-01", "1, '04', '', 30, NULL", "2, '04', '', 40, NULL")
        s.Get("SPDPro.aspx")
        s.Get("SPDProEdit.aspx?NPP=2")
        ' Priz_Delete 0 is posted as a declined confirmation, and both lines remain.
        s.Click("BtDelete", "Priz_Delete", "0")
        Assert.Equal("2", Lines(draft))
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.EndsWith("SPDPro.aspx", s.Url)
        Assert.Contains("Найдено всего подтверждающих документов по текущему проекту справки: 1", s.Html)
        ' Removing a line from an F draft puts it back to WF.
        Assert.Equal("WF", Status(draft))
        ' the draft goes with its last line
        s.Get("SPDProEdit.aspx?NPP=1")
        ' Deleting the only remaining line also removes the header, so the passport shows no
        ' drafts and Status returns an empty string.
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.Contains(ps & "/0001/0001/1/1 (проектов: 0)", s.Html)
        Assert.Equal("", Status(draft))
    End Sub

    <Fact>
    Public Sub Delete_a_draft_after_confirmation()
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        Dim draft = NewDraft(u, ps, "N", "2024-05-01", "1, '04', '', 30, NULL")
        s.Get("SPDPro.aspx")
        ' As with lines, a declined confirmation leaves the draft with its status unchanged.
        s.Click("BtDelete", "Priz_Delete", "0")
        Assert.Equal("N", Status(draft))
        s.Click("BtDelete", "Priz_Delete", "1")
        Assert.Contains("Проект справки был успешно удалён из базы данных.", s.Html)
        Assert.Contains("Список проектов справок (0)", s.Html)
        ' The passport list still holds its one passport after its draft is gone.
        Assert.Contains(">Список ПС (1)<", s.Html)
        Assert.Contains(ps & "/0001/0001/1/1 (проектов: 0)", s.Html)
        Assert.Equal("", Status(draft))
    End Sub

    <Fact>
    Public Sub Send_to_bank_then_accepted_draft_opens_read_only()
        Dim u As WebUser = Nothing, ps As Integer
        Dim s = SignInWithPassport(u, ps)
        Dim draft = NewDraft(u, ps, "WF", "2024-05-01", "1, '04', '', 30, NULL")
        s.Get("SPDPro.aspx")
        ' Sending the WF draft moves it to F, which is shown as the primary label with no send
        ' button.
        s.Click("BtEndVvod")
        Assert.Equal("F", Status(draft))
        Assert.Contains("ПЕРВИЧНЫЙ", s.Html)
        Assert.DoesNotContain("value=""Передать в банк""", s.Html)
        ' the operator (003) accepts it
        Db.Sql("UPDATE W3_SPR_CONFIRM_PROJECT SET STATUS = 'A' WHERE SPR_ID_PROJECT = " & draft)
        s.Get("SPDPro.aspx")
        Assert.Contains("ПРИНЯТ", s.Html)
        ' An accepted draft is expected to show the detail icon and to offer no delete button.
        Assert.Contains("IMG/Detail2.gif", s.Html)
        Assert.DoesNotContain("value=""Удалить проект""", s.Html)
        s.Get("SPDProEdit.aspx?NPP=1")
        Assert.Contains("Просмотр подтверждающего документа проекта справки", s.Html)
        Assert.DoesNotContain("value=""Сохранить""", s.Html)
        ' The view-only page has no save button and is expected to include the call that submits
        ' without asking first.
        Assert.Contains("Dont_Ask_Before_Submit()", s.Html)
    End Sub

    <Theory>
    <InlineData("'04', '840', '111', 5", 50)>
    <InlineData("'Z9', '840', '840', 5", 60)>
    <InlineData("'04', '840', '978', 5", 200)>
    <InlineData("'04', '840', '840', NULL", 210)>
    Public Sub Insert_checks_codes_against_dictionaries_and_passport(ByVal koddValpValkSumk As String, ByVal rc As Integer)
        Dim u As WebUser = Nothing
        Dim ps = NewPassport(u)
        ' Splits at the first ", " only: v(0) is the KODD, such as "'04'", and v(1) keeps "'840',
        ' '111', 5", which fills the last three arguments as one piece of SQL.
        Dim v = koddValpValkSumk.Split({", "}, 2, StringSplitOptions.None)
        ' Calls the procedure without the site. Each row changes one value from a valid call and
        ' expects its own code: VALK 111 gives 50, KODD Z9 gives 60, VALK 978 against the
        ' passport's 840 gives 200, and a NULL SUMK gives 210.
        Assert.Equal(rc.ToString(), Db.Sql(String.Format("CALL W3_SPR_CONFIRM_PROJECT_INSERT({0}, {1}, {2}, NULL, 1, {3}, NOW(), '', 5, {4}, NULL, NULL, NULL, @rc, @id); SELECT @rc;",
            u.BankId, u.ResidentId, ps, v(0), v(1))))
    End Sub
End Class
