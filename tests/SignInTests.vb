' Sign-in at main.aspx (W3_LOGIN), the Welcome page and signing out, through the started site.
Public Class SignInTests
    ''' <summary>Adds a bank, a client and its web user (extra W3_USERS columns given as SQL); answers the user name (password "pw" + name).</summary>
    Private Function NewUser(Optional ByVal cols As String = "", Optional ByVal vals As String = "") As String
        Dim id = Db.NewId(), name = "u" & id
        ' One NewId value serves as the bank id, inside the user name and inside the client's INN
        ' and OGRN; for example, id 1234 gives user "u1234", password "pwu1234", INN "771234" and
        ' OGRN "101234". A non-empty cols and vals begin with their own comma, so the empty
        ' defaults leave a plain four-column user row with no D_BEG or D_END.
        Db.Sql(String.Format("INSERT INTO BANKS (BANK_ID, NAMEB) VALUES ({0}, 'Банк {0}');" &
            "INSERT INTO RESIDENTS (BANK_ID, RESIDENT_ID, NAMER, INN, OGRN) VALUES ({0}, 1, 'ООО Клиент {0}', '77{0}', '10{0}');" &
            "INSERT INTO W3_USERS (BANK_ID, RESIDENT_ID, W3_USER_ID, W3_USER_PW{1}) VALUES ({0}, 1, '{2}', 'pw{2}'{3});",
            id, cols, name, vals))
        Return name
    End Function

    <Fact>
    Public Sub Sign_in_shows_the_client_and_the_last_sign_in_on_Welcome()
        Dim name = NewUser(", D_LAST_LOGIN", ", '2024-03-05 09:07:05'")
        Dim s As New Site()
        s.SignIn(name, "pw" & name)
        Assert.EndsWith("Welcome.aspx", s.Url)
        ' Drops the leading "u" that NewUser put before the id, which gives back the number used
        ' in the client's name, INN and OGRN.
        Dim id = name.Substring(1)
        Assert.Contains("ООО Клиент " & id, s.Html)
        Assert.Contains(">10" & id & "<", s.Html)
        Assert.Contains(">77" & id & "<", s.Html)
        ' The stored last sign-in is expected as day.month.year with an hour that has no leading
        ' zero.
        Assert.Contains("05.03.2024 9:07:05", s.Html)
        ' this sign-in is recorded: the next one shows it
        Assert.Equal("1", Db.Sql("SELECT D_LAST_LOGIN > '2024-03-05 09:07:05' FROM W3_USERS WHERE W3_USER_ID = '" & name & "'"))
    End Sub

    <Theory>
    <InlineData("", "x", "Ошибка! Необходимо заполнить имя пользователя !")>
    <InlineData("x", "  ", "Ошибка! Необходимо заполнить пароль !")>
    <InlineData("x", "wrong", "Ошибка! Неверное имя пользователя или пароль!")>
    Public Sub Refused_sign_in_says_why(ByVal name As String, ByVal password As String, ByVal message As String)
        Dim s As New Site()
        ' Only the "x" rows get a real user. The empty-name row posts an empty name as it is, so
        ' its message cannot come from a user lookup.
        s.SignIn(If(name = "x", NewUser(), name), password)
        Assert.EndsWith("main.aspx", s.Url)
        Assert.Contains(message, s.Html)
    End Sub

    <Theory>
    <InlineData(", BLK_FLAG", ", '*'")>
    <InlineData(", D_END", ", CURDATE() - INTERVAL 1 DAY")>
    <InlineData(", D_BEG", ", CURDATE() + INTERVAL 1 DAY")>
    Public Sub Blocked_or_out_of_date_user_is_refused(ByVal cols As String, ByVal vals As String)
        ' The password is right in each row, and each row adds one bar: a blocked flag, an end
        ' date of yesterday, or a start date of tomorrow.
        Dim name = NewUser(cols, vals)
        Dim s As New Site()
        s.SignIn(name, "pw" & name)
        Assert.Contains("Ошибка! Неверное имя пользователя или пароль!", s.Html)
    End Sub

    <Fact>
    Public Sub Signed_in_visitor_of_main_goes_back_to_the_recorded_page()
        ' D_BEG and D_END are both today, so this sign-in is accepted only if the validity range
        ' includes both of its ends.
        Dim name = NewUser(", D_BEG, D_END", ", CURDATE(), CURDATE()")
        Dim s As New Site()
        s.SignIn(name, "pw" & name)
        ' The last page seen after sign-in is Welcome.aspx, and opening main.aspx again is
        ' expected to forward there.
        s.Get("main.aspx")
        Assert.EndsWith("Welcome.aspx", s.Url)
    End Sub

    <Fact>
    Public Sub Sign_out_returns_to_main_with_session_ended()
        Dim name = NewUser()
        Dim s As New Site()
        s.SignIn(name, "pw" & name)
        s.Get("EndSession.aspx")
        Assert.EndsWith("main.aspx?Aph=1", s.Url)
        Assert.Contains("Ваш сеанс завершён", s.Html)
        ' Once the session has ended, Welcome.aspx is expected to send the browser back to
        ' main.aspx?Aph=1 instead of showing the page.
        s.Get("Welcome.aspx")
        Assert.EndsWith("main.aspx?Aph=1", s.Url)
    End Sub

    <Fact>
    Public Sub Browser_without_MSIE_sees_the_warning_and_a_disabled_button()
        Dim s As New Site()
        ' A user agent that does not contain "MSIE".
        s.UserAgent = "Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0"
        s.Get("main.aspx")
        Assert.Contains("используйте MS Internet Explorer", s.Html)
        Assert.Matches("name=""BtLogin""[^>]*disabled=""disabled""", s.Html)
    End Sub
End Class
