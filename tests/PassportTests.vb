' Deal passports (PS.aspx, PSDetail.aspx), payments (Plat.aspx) and the bank control statement (VBK.aspx,
' VBKDetail.aspx), through the started site as a signed-in client.
Imports System.Text.RegularExpressions

''' <summary>
''' xUnit creates a new instance for every test, so each test gets its own client and signed-in
''' session through the constructor.
''' </summary>
Public Class PassportTests
    Private u As WebUser
    Private s As New Site()

    ''' <summary>A client with its web user, signed in; its passports and payments are added by each test.</summary>
    Public Sub New()
        u = Db.NewWebUser()
        s.SignIn(u.Name, u.Password)
    End Sub

    ''' <summary>Adds a passport of the client (number NNNNNNNN/1481/0000/type/0); answers its PS_ID.</summary>
    Private Function NewPS(ByVal serial As String, ByVal type As String, ByVal dKontr As String, ByVal kvalk As String,
                           ByVal sumk As String, ByVal dEnd As String, Optional ByVal dClose As String = "NULL") As Integer
        ' PS is filled by position. The number is serial/1481/0000/type/0, for example "24010001",
        ' "1" gives 24010001/1481/0000/1/0, and the contract is "K-" plus serial. sumk and dClose
        ' go in unquoted, so a close date must be passed already quoted, as "'2025-02-01'". The
        ' default "NULL" leaves the passport open.
        Dim id = Db.NewId()
        Db.Sql(String.Format("INSERT INTO PS VALUES ({0}, {1}, {2}, '{3}/1481/0000/{4}/0', '{4}', 'K-{3}', '{5}', '{6}', {7}, '{8}', {9});",
            id, u.BankId, u.ResidentId, serial, type, dKontr, kvalk, sumk, dEnd, dClose))
        Return id
    End Function

    Private Sub NewPlat(ByVal psId As String, ByVal dPlat As String, ByVal direction As String, ByVal valp As String, ByVal sump As String)
        ' psId is unquoted, so "NULL" makes a payment with no passport. valp and sump each fill
        ' two columns.
        Db.Sql(String.Format("INSERT INTO OPLATA VALUES ({0}, {1}, {2}, {3}, '{4}', '{5}', '10100', '{6}', {7}, '{6}', {7}, '840');",
            Db.NewId(), u.BankId, u.ResidentId, psId, dPlat, direction, valp, sump))
    End Sub

    ''' <summary>The grid rows' passport numbers (or any 22-character numbers), in page order.</summary>
    Private Function Numbers() As String
        ' Only the first eight digits of each number are kept, joined by spaces, for example
        ' "24010011 24010010". The result is an empty string when the page has none.
        Return String.Join(" ", Regex.Matches(s.Html, "\d{8}/1481/0000/\d/0").Cast(Of Match)().Select(Function(m) m.Value.Substring(0, 8)))
    End Function

    ''' <summary>Selects the grid row holding the text, the way a click on the row does.</summary>
    Private Sub SelectRow(ByVal text As String)
        ' Singleline lets "." cross line breaks, and the lazy match stops at each row's own </tr>.
        ' First throws if no row holds the text.
        Dim row = Regex.Matches(s.Html, "<tr.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().First(Function(m) m.Value.Contains(text))
        ' The postback target may be written with ' or its HTML entity &#39;. The event argument
        ' is sent empty.
        s.PostBack(Regex.Match(row.Value, "__doPostBack\((?:'|&#39;)([^'&]+)").Groups(1).Value, "")
    End Sub

    <Fact>
    Public Sub Passports_are_listed_sorted_paged_and_one_is_made_current()
        ' Sums run 100 to 1100, so SUMK order matches serial order, and eleven rows need two
        ' pages.
        For i As Integer = 1 To 11
            NewPS(String.Format("240100{0:00}", i), "1", "2024-01-10", "840", CStr(i * 100), "2025-01-01")
        Next
        s.Get("PS.aspx")
        Assert.Contains("Найдено всего ПС: 11", s.Html)
        ' default sort: TYPE ascending, then N_PS descending; ten to a page
        Assert.Equal("24010011 24010010 24010009 24010008 24010007 24010006 24010005 24010004 24010003 24010002", Numbers())
        ' With SUMK ascending, the smallest sum (24010001) comes first.
        s.Click("BtnSrt", "DDSortName1", "SUMK", "Dir1", "ASC1", "DDSortName2", "N_PS")
        Assert.StartsWith("24010001 24010002 24010003", Numbers())
        ' The regex finds the pager link whose text is 2 and whose second argument is empty. That
        ' page holds only the eleventh passport.
        s.PostBack(Regex.Match(s.Html, "__doPostBack\((?:'|&#39;)([^'&]+)(?:'|&#39;),(?:'|&#39;)(?:'|&#39;)\)"">2</a>").Groups(1).Value, "")
        Assert.Equal("24010011", Numbers())
        SelectRow("24010011")
        ' the current passport is remembered: Plat offers its payments
        s.Get("Plat.aspx")
        ' sSel is offered once a passport has been made current.
        Assert.Contains("sSel", s.Html)
    End Sub

    <Theory>
    <InlineData("NPSS", "24020000", "24020002")>
    <InlineData("NPSPo", "24019999", "24010001")>
    <InlineData("DataKonS", "010224", "24020002")>
    <InlineData("DataKonPo", "310124", "24010001")>
    <InlineData("DataObS", "010625", "24020002")>
    <InlineData("DataObPo", "310525", "24010001")>
    <InlineData("DDTipKontr", "2", "24020002")>
    <InlineData("KodVal", "978", "24020002")>
    <InlineData("Close", "sO", "24020002")>
    <InlineData("Close", "sZ", "24010001")>
    Public Sub Filter_keeps_the_passports_that_match(ByVal field As String, ByVal value As String, ByVal kept As String)
        ' IGNORE lets every theory case run against a VID_KONTR that already holds these two rows.
        Db.Sql("INSERT IGNORE INTO VID_KONTR VALUES ('1', 'Экспорт'), ('2', 'Импорт');")
        ' The two passports differ in every filtered field (number, type, contract date, currency,
        ' end date, closed or open). Each case therefore keeps exactly one. For example, NPSS
        ' 24020000 drops 24010001, and Close sZ keeps the one with a close date.
        NewPS("24010001", "1", "2024-01-10", "840", "100", "2025-01-01", "'2025-02-01'")
        NewPS("24020002", "2", "2024-02-10", "978", "200", "2025-06-01")
        s.Get("PS.aspx")
        s.Click("BtFlt", field, value)
        Assert.Contains("Найдено всего ПС: 1", s.Html)
        Assert.Contains("Фильтр включен", s.Html)
        Assert.Equal(kept, Numbers())
    End Sub

    <Fact>
    Public Sub Date_in_a_wrong_format_is_refused_before_the_query()
        NewPS("24010001", "1", "2024-01-10", "840", "100", "2025-01-01")
        s.Get("PS.aspx")
        s.Click("BtFlt", "DataKonS", "10.01.24")
        Assert.Contains("Ошибка! Дата подписания контракта ''с'' должна быть по формату ДДММГГ !", s.Html)
        Assert.Contains("Ошибка при задании значений фильтра и(или) сортировки!", s.Html)
        ' The missing count shows that the passport query never ran.
        Assert.DoesNotContain("Найдено всего ПС", s.Html)
    End Sub

    <Fact>
    Public Sub Passport_detail_is_linked_except_for_types_5_and_6()
        Dim id = NewPS("24010001", "1", "2024-01-10", "840", "1500", "2025-01-01")
        ' A type-5 passport is listed but gets no detail link.
        Dim id5 = NewPS("24010005", "5", "2024-01-10", "840", "0", "2025-01-01")
        s.Get("PS.aspx")
        Assert.Contains("PSDetail.aspx?PS_ID=" & id, s.Html)
        Assert.DoesNotContain("PSDetail.aspx?PS_ID=" & id5, s.Html)
        s.Get("PSDetail.aspx?PS_ID=" & id)
        Assert.Contains("24010001/1481/0000/1/0", s.Html)
        Assert.Contains("K-24010001", s.Html)
        Assert.Contains("1500,00", s.Html)
        Assert.Contains("10.01.2024", s.Html)
    End Sub

    <Fact>
    Public Sub Payments_are_listed_filtered_and_sorted()
        Dim ps = NewPS("24010001", "1", "2024-01-10", "840", "100", "2025-01-01")
        NewPlat(CStr(ps), "2024-03-01", "1", "840", "500")
        ' Two payments have no passport and differ only in date, direction and sum. By default the
        ' newest date is listed first.
        NewPlat("NULL", "2024-04-01", "2", "978", "70")
        NewPlat("NULL", "2024-05-01", "1", "978", "30")
        s.Get("Plat.aspx")
        Assert.Contains("Найдено всего Платежей: 3", s.Html)
        Assert.Matches("(?s)01\.05\.2024.*01\.04\.2024.*01\.03\.2024", s.Html)
        ' Pl=sWPS with DDTip=2 leaves the April payment, the passport-less one with direction 2.
        s.Click("BtFlt", "Pl", "sWPS", "DDTip", "2")
        Assert.Contains("Найдено всего Платежей: 1", s.Html)
        Assert.Contains("01.04.2024", s.Html)
        ' BtnSrt also posts the filter fields. sAll with no DDTip widens the filter again,
        ' DataPlatS 15.03.24 drops March, and SUMP ascending puts May (30) before April (70).
        s.Click("BtnSrt", "Pl", "sAll", "DDTip", "", "DataPlatS", "150324", "DDSortName1", "SUMP", "Dir1", "ASC1")
        Assert.Contains("Найдено всего Платежей: 2", s.Html)
        Assert.Matches("(?s)01\.05\.2024.*01\.04\.2024", s.Html)
        Assert.DoesNotContain("01.03.2024", s.Html)
    End Sub

    <Fact>
    Public Sub Payments_of_the_current_passport_only()
        Dim ps = NewPS("24010001", "1", "2024-01-10", "840", "100", "2025-01-01")
        NewPlat(CStr(ps), "2024-03-01", "1", "840", "500")
        NewPlat("NULL", "2024-04-01", "2", "978", "70")
        s.Get("PS.aspx")
        SelectRow("24010001")
        s.Get("Plat.aspx")
        ' After the row is selected, sSel keeps only the payment tied to that passport.
        s.Click("BtFlt", "Pl", "sSel")
        Assert.Contains("Найдено всего Платежей: 1", s.Html)
        Assert.Contains("01.03.2024", s.Html)
    End Sub

    <Fact>
    Public Sub Statement_needs_a_current_passport()
        ' A fresh session has no current passport, so both pages show only the request to choose
        ' one.
        s.Get("VBK.aspx")
        Assert.Contains("Необходимо выбрать Паспорт сделки!", s.Html)
        s.Get("VBKDetail.aspx")
        Assert.Contains("Необходимо выбрать Паспорт сделки!", s.Html)
    End Sub

    <Theory>
    <InlineData("5")>
    <InlineData("6")>
    Public Sub Statement_for_types_5_and_6_is_in_development(ByVal type As String)
        NewPS("24010001", type, "2024-01-10", "840", "100", "2025-01-01")
        s.Get("PS.aspx")
        SelectRow("24010001")
        s.Get("VBK.aspx")
        Assert.Contains("''Ведомость банковского контроля'' в процессе разработки", s.Html)
    End Sub

    <Fact>
    Public Sub Statement_of_the_current_passport_shows_its_payments_and_documents()
        Dim ps = NewPS("24010001", "1", "2024-01-10", "840", "1000", "2025-01-01")
        NewPlat(CStr(ps), "2024-03-01", "1", "840", "500")
        ' The certificate references the passport, and its one line of 400 is the sum checked
        ' below. GTD carries the id so that the text is unique.
        Dim spr = Db.NewId()
        Db.Sql(String.Format("INSERT INTO SPR_CONFIRM (SPR_ID, BANK_ID, RESIDENT_ID, PS_ID, D_PRED) VALUES ({0}, {1}, {2}, {3}, '2024-03-20');" &
            "INSERT INTO SPR_CONFIRM_STR (SPR_ID, NPP, KODD, D_DOC, N_GTD, VALP, SUMP, VALK, SUMK) VALUES ({0}, 1, '01', '2024-03-15', 'GTD-{0}', '840', 400, '840', 400);",
            spr, u.BankId, u.ResidentId, ps))
        s.Get("PS.aspx")
        SelectRow("24010001")
        s.Get("VBK.aspx")
        ' With a current type-1 passport, VBK.aspx ends on VBKDetail.aspx.
        Assert.EndsWith("VBKDetail.aspx", s.Url)
        Assert.Contains("Ведомость банковского контроля по паспорту сделки № 24010001/1481/0000/1/0", s.Html)
        Assert.Contains("01.03.2024", s.Html)
        Assert.Contains("GTD-" & spr, s.Html)
        Assert.Contains("Сумма подтверждающих документов в валюте контракта: 400,00", s.Html)
    End Sub
End Class
