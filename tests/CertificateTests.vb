' Registered certificates as the client sees them (SPD, SVO, SRF and their detail and help pages), through the started site.
Imports System.Text.RegularExpressions

Public Class CertificateTests
    ''' <summary>
    ''' Each call builds a new Site, so every caller gets its own signed-in session that no other
    ''' test shares.
    ''' </summary>
    Private Function SignIn(ByVal u As WebUser) As Site
        Dim s As New Site()
        s.SignIn(u.Name, u.Password)
        Return s
    End Function

    ''' <summary>Inserts a registered certificate (header given as table, extra columns and values) with its lines; answers its SPR_ID.</summary>
    Private Function NewCertificate(ByVal table As String, ByVal cols As String, ByVal vals As String,
                                    ByVal lineCols As String, ByVal ParamArray lines() As String) As String
        ' The header statement always names BANK_ID, RESIDENT_ID and D_PRED first and appends cols
        ' right after D_PRED, so cols must be empty or start with a comma (", PS_ID"), and vals
        ' must list values in that same order. The line statement refers to SPR_ID through @id and
        ' leaves {0} for each entry of lines. The id comes back as a string because callers use it
        ' as a DDListSPD value and inside "№ … от" texts.
        Return Db.NewRows(String.Format("INSERT INTO {0} (BANK_ID, RESIDENT_ID, D_PRED{1}) VALUES ({2})", table, cols, vals),
            "INSERT INTO " & table & "_STR (SPR_ID, " & lineCols & ") VALUES (@id, {0})", lines)
    End Function

    <Fact>
    Public Sub Spd_choose_passport_and_certificate_see_paged_lines_and_print_view()
        Dim u = Db.NewWebUser()
        Dim psA = Db.NewId(), psB = Db.NewId()
        ' Both passports belong to the signed-in client and build N_PS from their own id, so the
        ' dropdown texts can be asserted exactly.
        Db.Sql(String.Format("INSERT INTO PS (PS_ID, BANK_ID, RESIDENT_ID, N_PS, TYPE, KVALK) VALUES " &
            "({0}, {2}, {3}, '{0}/0001/0001/1/1', '1', '840'), ({1}, {2}, {3}, '{1}/0001/0001/1/1', '1', '840');",
            psA, psB, u.BankId, u.ResidentId))
        Dim lines As New List(Of String)
        For i = 1 To 12
            ' i sets NPP, the day and both sums. For i = 12 this gives 2024-02-12 and 1200.50,
            ' which the later "1200,50" and "12.02.2024" checks rely on.
            lines.Add(String.Format("{0}, '01', '2024-02-{0:00}', 'GTD-{0}', '840', {0}00.50, '840', {0}00.50", i))
        Next
        Dim strCols = "NPP, KODD, D_DOC, N_GTD, VALP, SUMP, VALK, SUMK"
        ' Passport A gets one certificate and passport B gets two (April with twelve lines, May
        ' with one), which gives the counts "справок: 1" and "справок: 2".
        NewCertificate("SPR_CONFIRM", ", PS_ID", String.Format("{0}, {1}, '2024-03-01', {2}", u.BankId, u.ResidentId, psA), strCols,
                       "1, '01', '2024-02-01', 'ONLY-A', '840', 5, '840', 5")
        Dim big = NewCertificate("SPR_CONFIRM", ", PS_ID", String.Format("{0}, {1}, '2024-04-01', {2}", u.BankId, u.ResidentId, psB), strCols, lines.ToArray())
        NewCertificate("SPR_CONFIRM", ", PS_ID", String.Format("{0}, {1}, '2024-05-01', {2}", u.BankId, u.ResidentId, psB), strCols,
                       "1, '02', '2024-04-01', 'LATEST-B', '840', 7, '840', 7")
        Dim s = SignIn(u)
        s.Get("SPD.aspx")
        Assert.Contains("Необходимо выбрать Паспорт сделки!", s.Html)
        ' the current passport is chosen on PS.aspx; SPD.aspx then switches between passports
        s.Get("PS.aspx")
        ' Posting back a grdPS target taken from PS.aspx selects a passport row, which gives
        ' SPD.aspx a current passport.
        s.PostBack(s.PostBackTarget("grdPS\$[^'&]+"), "")
        s.Get("SPD.aspx")
        Assert.Contains(psA & "/0001/0001/1/1 (справок: 1)", s.Html)
        Assert.Contains(psB & "/0001/0001/1/1 (справок: 2)", s.Html)
        s.PostBack("DDListPS", "", "DDListPS", psA.ToString())
        Assert.Contains("ONLY-A", s.Html)
        Assert.Contains("PSDetail.aspx?PS_ID=" & psA & """", s.Html)
        s.PostBack("DDListPS", "", "DDListPS", psB.ToString())
        Assert.Contains("PSDetail.aspx?PS_ID=" & psB & """", s.Html)
        ' After switching to B and before any certificate is chosen, the May certificate's line
        ' LATEST-B is already shown.
        Assert.Contains("Список справок (2)", s.Html)
        Assert.Contains("LATEST-B", s.Html)
        ' The twelve lines are paged, so the first page ends at GTD-10 and GTD-11 is not yet
        ' shown.
        s.PostBack("DDListSPD", "", "DDListSPD", big)
        Assert.Contains("Найдено всего подтверждающих документов по текущей справке: 12", s.Html)
        Assert.Contains("GTD-10", s.Html)
        Assert.DoesNotContain("GTD-11", s.Html)
        ' On SPD.aspx the lines grid also matches grdPS. Posting back its target brings the next
        ' page, where the twelfth line and its sum appear with a decimal comma.
        s.PostBack(s.PostBackTarget("grdPS\$[^'&]+"), "")
        Assert.Contains("GTD-12", s.Html)
        Assert.Contains("1200,50", s.Html)
        ' No query string is passed, so the detail page shows the certificate chosen on SPD.aspx,
        ' with all twelve lines on one page.
        s.Get("SPDDetail.aspx")
        Assert.Contains("№ " & big & " от 01.04.2024", s.Html)
        Assert.Contains(psB & "/0001/0001/1/1", s.Html)
        ' The trailing "<" keeps this check from being met by GTD-10, GTD-11 or GTD-12.
        Assert.Contains("GTD-1<", s.Html)
        Assert.Contains("GTD-12", s.Html)
        Assert.Contains("12.02.2024", s.Html)
    End Sub

    <Fact>
    Public Sub Svo_filter_by_date_choose_certificate_see_lines_and_print_view()
        Dim u = Db.NewWebUser()
        Dim schet = Db.NewId()
        ' SCHET is filled by position. The account number ends in the new id, so the final check
        ' finds exactly this account.
        Db.Sql(String.Format("INSERT INTO SCHET VALUES ({0}, {1}, {2}, '4070284000000{0}', '840');", schet, u.BankId, u.ResidentId))
        Dim strCols = "NPP, N_UVED, SCHET_ID, D_SPR, DIRECTION, KODOP, VALP, SUMP"
        ' head supplies BANK_ID and RESIDENT_ID; each call then appends D_PRED. cols stays empty
        ' because these certificates carry no PS_ID.
        Dim head = String.Format("{0}, {1}, ", u.BankId, u.ResidentId)
        Dim march = NewCertificate("SPR_VAL_OPR", "", head & "'2024-03-01'", strCols,
                                   String.Format("1, 'UV-MAR-1', {0}, '2024-02-20', '1', '10100', '840', 1000", schet),
                                   String.Format("2, 'UV-MAR-2', {0}, '2024-02-21', '2', '11100', '978', 250.25", schet))
        Dim april = NewCertificate("SPR_VAL_OPR", "", head & "'2024-04-01'", strCols, String.Format("1, 'UV-APR', {0}, '2024-03-20', '1', '10100', '840', 5", schet))
        NewCertificate("SPR_VAL_OPR", "", head & "'2024-05-01'", strCols, String.Format("1, 'UV-MAY', {0}, '2024-04-20', '1', '10100', '840', 6", schet))
        Dim s = SignIn(u)
        s.Get("SVO.aspx")
        Assert.Contains("Список справок (3)", s.Html)
        Assert.Contains("UV-MAY", s.Html)
        ' Dates are typed as ddMMyy. The range 15.03.24–15.04.24 holds only the April certificate,
        ' which dropped March and May.
        s.Click("BtFlt", "DataS", "150324", "DataPo", "150424")
        Assert.Contains("Список справок (1)", s.Html)
        Assert.Contains("Фильтр включен", s.Html)
        Assert.Contains("№ " & april & " от 01.04.2024", s.Html)
        Assert.Contains("UV-APR", s.Html)
        ' Empty dates turn the filter off, and Sort ASC orders by date, so March's heading comes
        ' before April's.
        s.Click("BtFlt", "DataS", "", "DataPo", "", "Sort", "ASC")
        Assert.Contains("Список справок (3)", s.Html)
        Assert.True(s.Html.IndexOf("№ " & march & " от") < s.Html.IndexOf("№ " & april & " от"))
        s.PostBack("DDListSPD", "", "DDListSPD", march)
        Assert.Contains("Найдено всего валютных операций по текущей справке: 2", s.Html)
        s.Get("SVODetail.aspx")
        Assert.Contains("№ " & march & " от 01.03.2024", s.Html)
        Assert.Contains("UV-MAR-2", s.Html)
        Assert.Contains("250,25", s.Html)
        Assert.Contains("4070284000000" & schet, s.Html)
        ' a filter that finds nothing disables the list; the next one, whose first certificate has no lines, enables it again
        NewCertificate("SPR_VAL_OPR", "", head & "'2024-06-01'", strCols)
        s.Get("SVO.aspx")
        ' 01.01.20–02.01.20 matches no certificate.
        s.Click("BtFlt", "DataS", "010120", "DataPo", "020120", "Sort", "DESC")
        Assert.Matches("<select[^>]*DDListSPD[^>]*disabled", s.Html)
        s.Click("BtFlt", "DataS", "", "DataPo", "")
        Assert.Contains("По текущей справке данных не найдено!", s.Html)
        Assert.DoesNotMatch("<select[^>]*DDListSPD[^>]*disabled", s.Html)
    End Sub

    <Fact>
    Public Sub Srf_filter_by_date_choose_certificate_see_lines_and_print_view()
        Dim u = Db.NewWebUser()
        Dim schet = Db.NewId()
        ' The account is in currency 810 and again ends in the new id.
        Db.Sql(String.Format("INSERT INTO SCHET VALUES ({0}, {1}, {2}, '4070281000000{0}', '810');", schet, u.BankId, u.ResidentId))
        Dim strCols = "NPP, SCHET_ID, D_ZACH, KODOP, SUM_RUB, PRIM_CLIENT"
        Dim head = String.Format("{0}, {1}, ", u.BankId, u.ResidentId)
        Dim march = NewCertificate("SPR_RUB", "", head & "'2024-03-01'", strCols,
                                   String.Format("1, {0}, '2024-02-20', '10100', 1500.75, 'RUB-MAR-1'", schet),
                                   String.Format("2, {0}, '2024-02-21', '10100', 20, 'RUB-MAR-2'", schet))
        NewCertificate("SPR_RUB", "", head & "'2024-04-01'", strCols, String.Format("1, {0}, '2024-03-20', '10100', 5, 'RUB-APR'", schet))
        Dim s = SignIn(u)
        s.Get("SRF.aspx")
        Assert.Contains("Список справок (2)", s.Html)
        Assert.Contains("RUB-APR", s.Html)
        ' The list first shows April's line RUB-APR, so March must be chosen explicitly before its
        ' two lines are shown.
        s.PostBack("DDListSPD", "", "DDListSPD", march)
        Assert.Contains("Найдено всего поступлений валюты РФ по текущей справке: 2", s.Html)
        Assert.Contains("RUB-MAR-2", s.Html)
        s.Get("SRFDetail.aspx")
        Assert.Contains("№ " & march & " от 01.03.2024", s.Html)
        Assert.Contains("RUB-MAR-1", s.Html)
        Assert.Contains("1500,75", s.Html)
        Assert.Contains("20.02.2024", s.Html)
        s.Get("SRF.aspx")
        ' Only the lower bound is given. 01.04.24 drops March and keeps April.
        s.Click("BtFlt", "DataS", "010424")
        Assert.Contains("Список справок (1)", s.Html)
        Assert.Contains("Фильтр включен", s.Html)
        Assert.Contains("RUB-APR", s.Html)
    End Sub

    <Theory>
    <InlineData("SVO.aspx")>
    <InlineData("SRF.aspx")>
    Public Sub Wrong_filter_date_gives_the_error_and_keeps_the_filter(ByVal page As String)
        Dim s = SignIn(Db.NewWebUser())
        s.Get(page)
        ' 310224 is six digits but not a real date, while 150324 is valid, so only the "с" field
        ' is reported. The filter stays off because the pair is refused as a whole.
        s.Click("BtFlt", "DataS", "310224", "DataPo", "150324")
        Assert.Contains("Ошибка! Дата представления справки ''с'' должна быть по формату ДДММГГ !", s.Html)
        Assert.DoesNotContain("''по'' должна", s.Html)
        Assert.Contains("Ошибка при задании значений фильтра и(или) сортировки!", s.Html)
        Assert.DoesNotContain("Фильтр включен", s.Html)
    End Sub

    <Fact>
    Public Sub Help_pages_open_from_their_list_pages()
        Dim s = SignIn(Db.NewWebUser())
        s.Get("SRF.aspx")
        ' The help URL is read from the list page's own link, so the test fails if the link is
        ' missing.
        s.Get(Regex.Match(s.Html, "href=""(SRF_H\.aspx)""").Groups(1).Value)
        Assert.EndsWith("SRF_H.aspx", s.Url)
        Assert.Contains("Помощь: справки о поступлении валюты РФ", s.Html)
        s.Get("SRFPro.aspx")
        s.Get(Regex.Match(s.Html, "href=""(SRFPro_H\.aspx)""").Groups(1).Value)
        Assert.EndsWith("SRFPro_H.aspx", s.Url)
        Assert.Contains("Помощь: проекты справок о поступлении валюты РФ", s.Html)
    End Sub

    <Theory>
    <InlineData("SPD.aspx")> <InlineData("SPDDetail.aspx")> <InlineData("SVO.aspx")> <InlineData("SVODetail.aspx")>
    <InlineData("SRF.aspx")> <InlineData("SRFDetail.aspx")> <InlineData("SRF_H.aspx")> <InlineData("SRFPro_H.aspx")>
    Public Sub Visitor_not_signed_in_is_sent_to_EndSession(ByVal page As String)
        ' No SignIn is done, and each listed page ends on main.aspx?Aph=1.
        Dim s As New Site()
        s.Get(page)
        Assert.EndsWith("main.aspx?Aph=1", s.Url)
    End Sub
End Class
