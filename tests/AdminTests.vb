' W3ADMIN (002): sign-in, the bank choice and the web users' jobs of its main window, through the program's forms.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports W3_ADMIN

''' <summary>
''' xUnit builds a new instance for each Fact and disposes it afterwards, so every test gets its own
''' bank id, ADMIN user and temporary Windows directory.
''' </summary>
Public Class AdminTests
    Implements IDisposable

    ''' <summary>
    ''' The admin's name, the temporary directory and the client names the asserts expect ("ЗАО Бета
    ''' " &amp; bank, "ООО Альфа " &amp; bank) all carry this id as their suffix.
    ''' </summary>
    Private ReadOnly bank As Integer = Db.NewId()
    Private ReadOnly admin As String = "adm" & bank
    Private ReadOnly windir As String = Path.Combine(Path.GetTempPath(), "w3admin" & bank)
    Private ReadOnly d As Dialogs
    ''' <summary>
    ''' Read before the constructor runs, so Dispose can put WINDIR back once the test's directory
    ''' is gone.
    ''' </summary>
    Private ReadOnly oldWindir As String = Environment.GetEnvironmentVariable("WINDIR")

    ''' <summary>A bank with two clients and its ADMIN; BCCAS.INI in a Windows directory of the test's own.</summary>
    Public Sub New()
        ' With ru-RU the program's forms parse and show dates as dd.MM.yyyy. The card inputs such
        ' as "01.01.2024" and the view test's expected "10.01.2024" depend on this.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ru-RU")
        Desktop.UseWindir(windir)
        Desktop.NewBank(bank)
        ' The ADMIN user's password is "pw" & bank, which every SignIn call in this class passes.
        ' A_USER_is_refused adds a USER-role counterpart to this row.
        Db.Sql(String.Format("INSERT INTO USERS (USER_NAME, USER_PW, ROLE, BANK_ID) VALUES ('{1}', 'pw{0}', 'ADMIN', {0});", bank, admin))
        d = New Dialogs()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the collection first, because disposing a form removes it from
        ' Application.OpenForms, and changing that collection during the loop would throw.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Environment.SetEnvironmentVariable("WINDIR", oldWindir)
        Directory.Delete(windir, True)
        d.Dispose()
    End Sub

    ''' <summary>
    ''' Fixed dates 2024-01-10 and 2031-05-20 come back in the asserts: 10.01.2024 and 20.05.2031 on
    ''' the view card, and 2031-05-20 as the unchanged D_END. blk goes into the SQL text verbatim,
    ''' so a blocked user is passed as the quoted "'*'".
    ''' </summary>
    Private Function WebUser(ByVal resident As Integer, Optional ByVal blk As String = "NULL") As String
        Dim name = "w" & Db.NewId()
        Db.Sql(String.Format("INSERT INTO W3_USERS (BANK_ID, RESIDENT_ID, W3_USER_ID, W3_USER_PW, D_BEG, D_END, BLK_FLAG) " &
            "VALUES ({0}, {1}, '{2}', 'p{2}', '2024-01-10', '2031-05-20', {3});", bank, resident, name, blk))
        Return name
    End Function

    ''' <summary>Signs in through the sign-in form (FrmPassword, as the program starts); answers the main window.</summary>
    Private Function SignIn(ByVal name As String, ByVal password As String) As FrmMain
        ' Show keeps the form modeless, so the test can fill its boxes and click. Single throws
        ' when no main window, or more than one, is open, so a refused sign-in fails the calling
        ' test here.
        Dim p As New FrmPassword()
        p.Show()
        Dialogs.Ctl(Of TextBox)(p, "tbUserName").Text = name
        Dialogs.Ctl(Of TextBox)(p, "tbUserPassword").Text = password
        Dialogs.Ctl(Of Button)(p, "btnGo").PerformClick()
        Return Application.OpenForms.OfType(Of FrmMain)().Single()
    End Function

    Private Shared Function Rows() As Integer
        ' Reads the shared FGRID of FrmMain, so it only gives a count after a sign-in has bound
        ' the KLIENTS table.
        Return DirectCast(FrmMain.FGRID.DataSource, DataSet).Tables("KLIENTS").Rows.Count
    End Function

    ''' <summary>Makes the grid row of this web user current; answers its index.</summary>
    Private Shared Function SelectUser(ByVal name As String) As Integer
        ' Column 1 holds the web user's id. Making its row current is what BtnEDIT, BtnDEL and
        ' BtnVIEW act on. The edit test indexes FGRID with the result, so a missing user (-1)
        ' fails there.
        For i = 0 To Rows() - 1
            If CStr(FrmMain.FGRID(i, 1)) = name Then FrmMain.FGRID.CurrentRowIndex = i : Return i
        Next
        Return -1
    End Function

    Private Function Ini(ByVal key As String) As String
        ' The line must begin exactly with "key=". When none does, If gives "" and Substring
        ' throws ArgumentOutOfRangeException, so a missing key fails the test.
        Dim line = File.ReadAllLines(Path.Combine(windir, "BCCAS.INI")).FirstOrDefault(Function(l) l.StartsWith(key & "="))
        Return If(line, "").Substring(key.Length + 1)
    End Function

    ''' <summary>Clicks a command of the main window; the user card it opens gets the action, then is closed.</summary>
    Private Sub OnCard(ByVal main As FrmMain, ByVal command As String, ByVal action As Action(Of FrmUserD))
        ' The handler is registered before the click so it is in place when the click shows the
        ' card. Closing the card after the action means a later OnCard in the same test starts
        ' again from the main window.
        d.OnShown(Of FrmUserD)(Sub(f)
                                   action(f)
                                   f.Close()
                               End Sub)
        Dialogs.Ctl(Of Button)(main, command).PerformClick()
    End Sub

    ''' <summary>Fills the card as a user would (the password box is left for the confirmation box) and saves.</summary>
    Private Shared Sub FillAndSave(ByVal f As FrmUserD, ByVal client As String, ByVal name As String, ByVal pw As String,
                                   ByVal dBeg As String, ByVal dEnd As String, Optional ByVal confirm As Boolean = True)
        Dim cmb = Dialogs.Ctl(Of ComboBox)(f, "CmbResidents")
        ' Nothing leaves the card's client as it stands, which the edit tests use. A name with no
        ' exact match gives index -1, which clears the selection.
        If client IsNot Nothing Then cmb.SelectedIndex = cmb.FindStringExact(client)
        Dialogs.Ctl(Of TextBox)(f, "TBUserName").Text = name
        Dim pass = Dialogs.Ctl(Of TextBox)(f, "TBPass")
        ' Focus goes to the password box, then to the confirmation box, as a user would move,
        ' before each text is set. The confirmation is filled only when the card has enabled it,
        ' and confirm False leaves it empty for the mismatch test.
        pass.Focus()
        pass.Text = pw
        Dim conf = Dialogs.Ctl(Of TextBox)(f, "TBConfirm")
        If conf.Enabled Then
            conf.Focus()
            If confirm Then conf.Text = pw
        End If
        Dialogs.Ctl(Of TextBox)(f, "TBD_beg").Text = dBeg
        Dialogs.Ctl(Of TextBox)(f, "TBD_end").Text = dEnd
        Dialogs.Ctl(Of Button)(f, "BtnSave").PerformClick()
    End Sub

    ''' <summary>
    ''' The asserts expect the selected columns joined by tabs, with NULL spelled out, and "" when
    ''' no row has this name.
    ''' </summary>
    Private Function Stored(ByVal name As String, ByVal columns As String) As String
        Return Db.Sql("SELECT " & columns & " FROM W3_USERS WHERE W3_USER_ID = '" & name & "'")
    End Function

    ' ---- sign-in and bank ----

    <Fact>
    Public Sub Admin_of_a_bank_signs_in_and_sees_its_web_users()
        ' Resident 2 is paired with "ЗАО Бета " & bank throughout, resident 1 with "ООО Альфа " &
        ' bank. The grid must list only this bank's single web user, and sign-in must record the
        ' bank as LastBANK_ID in BCCAS.INI.
        Dim w = WebUser(2)
        SignIn(admin, "pw" & bank)
        Assert.Equal(1, Rows())
        Assert.Equal(w, FrmMain.FGRID(0, 1))
        Assert.Equal("ЗАО Бета " & bank, FrmMain.FGRID(0, 2))
        ' Compared with a Date, so the grid's end-date column holds a date value, not text.
        Assert.Equal(CDate("2031-05-20"), FrmMain.FGRID(0, 4))
        Assert.Equal(bank.ToString(), Ini("LastBANK_ID"))
    End Sub

    <Fact>
    Public Sub Admin_without_a_bank_chooses_one_in_the_bank_list()
        Dim other = Db.NewId()
        ' Clearing the admin's BANK_ID is what makes the sign-in ask for a bank. The extra bank
        ' checks that the list offers more than the test's own bank.
        Db.Sql(String.Format("INSERT INTO BANKS (BANK_ID, NAMEB) VALUES ({0}, 'Банк {0}');" &
            "UPDATE USERS SET BANK_ID = NULL WHERE USER_NAME = '{1}';", other, admin))
        Dim w = WebUser(1)
        Dim listed As New List(Of Integer)
        d.OnShown(Of frmselbank)(Sub(f)
                                     Dim grid = Dialogs.Ctl(Of DataGrid)(f, "grdBANKS")
                                     For i = 0 To CInt(f.lngBANKSCount) - 1
                                         listed.Add(CInt(grid(i, 0)))
                                         If CInt(grid(i, 0)) = bank Then grid.CurrentRowIndex = i
                                     Next
                                     Dialogs.Ctl(Of Button)(f, "btnSelect").PerformClick()
                                 End Sub)
        ' The bank-list handler was registered before this call, because the list appears while
        ' btnGo's click is still running.
        Dim main = SignIn(admin, "pw" & bank)
        Assert.Contains(other, listed)
        Assert.Contains(bank, listed)
        Assert.Equal(w, FrmMain.FGRID(0, 1))
        Assert.Contains("Банк " & bank, main.Text)
        Assert.Equal(bank.ToString(), Ini("LastBANK_ID"))
    End Sub

    ''' <summary>Starts the program itself under the test's Windows directory; answers the titles of the windows it showed.</summary>
    Private Function RunProgram(ByVal name As String, ByVal password As String) As List(Of String)
        ' Runs the program as its own mono process with the test's WINDIR and a Russian locale,
        ' for cases where it reports an error and stops instead of opening the main window.
        Dim psi As New ProcessStartInfo("mono", """" & GetType(FrmMain).Assembly.Location & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("WINDIR") = windir
        psi.EnvironmentVariables("LANG") = "ru_RU.UTF-8"
        psi.EnvironmentVariables("LC_CTYPE") = "C.UTF-8"
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Return Desktop.RunProgram(psi, name, password)
    End Function

    <Fact>
    Public Sub A_last_user_name_that_cannot_be_written_keeps_the_sign_in_form_shown()
        ' A directory named SOLTENOR.INI makes writing that file fail. The sign-in must then
        ' report the write error, stay visible and open no main window.
        Directory.CreateDirectory(Path.Combine(windir, "SOLTENOR.INI"))
        Dim p As New FrmPassword()
        p.Show()
        Dialogs.Ctl(Of TextBox)(p, "tbUserName").Text = admin
        Dialogs.Ctl(Of TextBox)(p, "tbUserPassword").Text = "pw" & bank
        Dialogs.Ctl(Of Button)(p, "btnGo").PerformClick()
        Assert.NotNull(d.Message("Ошибка записи информации в файл"))
        Assert.True(p.Visible)
        Assert.Empty(Application.OpenForms.OfType(Of FrmMain)())
    End Sub

    <Fact>
    Public Sub A_USER_is_refused()
        Dim user = "usr" & bank
        Db.Sql("INSERT INTO USERS (USER_NAME, USER_PW, ROLE, BANK_ID) VALUES ('" & user & "', 'pw', 'USER', " & bank & ");")
        Dim titles = RunProgram(user, "pw")
        ' Exactly two windows: the sign-in form, then the error message. The main window never
        ' appears.
        Assert.Equal({"Регистрация Пользователя", "Сообщение об ошибке"}, titles)
    End Sub

    <Fact>
    Public Sub A_wrong_password_is_refused()
        Dim titles = RunProgram(admin, "wrong")
        ' the sign-in form, then its own message (the closing one may be gone with the key that closed this one)
        Assert.Equal({"Регистрация Пользователя", "Регистрация Пользователя"}, titles.Take(2))
        ' No window titled like the administrator's main window may appear at any point.
        Assert.DoesNotContain(titles, Function(t) t.StartsWith("Администратор"))
    End Sub

    ' ---- the web users ----

    <Fact>
    Public Sub Add_a_web_user_who_then_signs_in_to_the_site()
        Dim main = SignIn(admin, "pw" & bank)
        Dim name = "n" & Db.NewId()
        OnCard(main, "BtnINS", Sub(f) FillAndSave(f, "ЗАО Бета " & bank, name, "pw1", "01.01.2024", "31.12.2030"))
        Assert.NotNull(d.Message("Информация сохранена."))
        ' The card's dd.MM.yyyy dates are stored as 2024-01-01 and 2030-12-31. An unblocked user
        ' keeps BLK_FLAG NULL.
        Assert.Equal(bank & vbTab & "2" & vbTab & "pw1" & vbTab & "2024-01-01" & vbTab & "2030-12-31" & vbTab & "NULL",
                     Stored(name, "BANK_ID, RESIDENT_ID, W3_USER_PW, D_BEG, D_END, BLK_FLAG"))
        Assert.True(SelectUser(name) >= 0)
        Dim s As New Site()
        s.SignIn(name, "pw1")
        ' The new user must get through the site's sign-in to Welcome.aspx, and the page must show
        ' the user's client.
        Assert.EndsWith("Welcome.aspx", s.Url)
        Assert.Contains("ЗАО Бета " & bank, s.Html)
    End Sub

    <Fact>
    Public Sub Adding_a_taken_name_gives_the_RC_10_message()
        Dim w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        OnCard(main, "BtnINS", Sub(f) FillAndSave(f, "ООО Альфа " & bank, w, "x", "01.01.2024", "31.12.2030"))
        Assert.NotNull(d.Message("Повторный ввод (дублирование) реквизитов пользователя."))
        ' The password is still the one WebUser stored ("p" & name), which shows the duplicate
        ' save changed nothing.
        Assert.Equal("p" & w, Stored(w, "W3_USER_PW"))
    End Sub

    <Fact>
    Public Sub The_card_checks_show_their_messages_and_save_nothing()
        Dim main = SignIn(admin, "pw" & bank)
        Dim name = "n" & Db.NewId()
        OnCard(main, "BtnINS", Sub(f)
                                   ' Five saves on one card, each with one kind of bad input: an
                                   ' empty name, empty dates, an impossible date, an end before
                                   ' the begin, and a begin after the end. The expected messages
                                   ' below follow them in order, and one save can raise more than
                                   ' one message.
                                   FillAndSave(f, "ООО Альфа " & bank, "", "pw", "01.01.2024", "31.12.2030")
                                   FillAndSave(f, "ООО Альфа " & bank, name, "pw", "", "")
                                   FillAndSave(f, "ООО Альфа " & bank, name, "pw", "32.13.2024", "31.12.2030")
                                   FillAndSave(f, "ООО Альфа " & bank, name, "pw", "01.01.2024", "01.01.2020")
                                   FillAndSave(f, "ООО Альфа " & bank, name, "pw", "01.01.2031", "31.12.2030")
                               End Sub)
        Assert.Equal({"Не введено имя пользователя.",
                      "Не введена дата начала работы  пользователя.", "Не введена дата окончания работы  пользователя.",
                      "Неверное значение для даты начала работы  пользователя.", "Неверное значение для даты окончания работы  пользователя.",
                      "Дата окончания работы  пользователя должна" & vbCrLf & " быть больше текущей даты .",
                      "Неверное значение для даты начала работы  пользователя.",
                      "Дата окончания работы  пользователя должна" & vbCrLf & " быть больше текущей даты .",
                      "Дата окончания работы  пользователя должна" & vbCrLf & " быть больше даты начала работы пользователя.",
                      "Дата окончания работы  пользователя должна" & vbCrLf & " быть больше даты начала работы пользователя."}, d.Messages)
        ' None of the five saves may leave a row with the name used.
        Assert.Equal("", Stored(name, "W3_ID"))
    End Sub

    <Fact>
    Public Sub Edit_a_web_user_and_block_it_then_save_the_same_card_again()
        ' Two users of the same client, so the check on other shows that the edit touched only the
        ' selected row.
        Dim other = WebUser(1), w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w)
        OnCard(main, "BtnEDIT", Sub(f)
                                    Dialogs.Ctl(Of CheckBox)(f, "ChBBLK").Checked = True
                                    FillAndSave(f, "ЗАО Бета " & bank, w, "p" & w, "10.01.2024", "20.06.2032")
                                    ' The second save on the same card renames the user to w & "r"
                                    ' and moves the end date. The client chosen by the first save
                                    ' and the block flag stay, giving resident 2 and BLK_FLAG "*".
                                    FillAndSave(f, Nothing, w & "r", "p" & w, "10.01.2024", "20.07.2032")
                                End Sub)
        Assert.Equal({"Изменения сохранены.", "Изменения сохранены."}, d.Messages.Select(Function(m) m.Trim()).ToArray())
        Assert.Equal("2" & vbTab & "2032-07-20" & vbTab & "*", Stored(w & "r", "RESIDENT_ID, D_END, BLK_FLAG"))
        Assert.Equal("1" & vbTab & "2031-05-20" & vbTab & "NULL", Stored(other, "RESIDENT_ID, D_END, BLK_FLAG"))
        ' Column 6 of the grid shows "Блокирован" for a user whose BLK_FLAG is "*".
        Assert.Equal("Блокирован", FrmMain.FGRID(SelectUser(w & "r"), 6))
    End Sub

    <Fact>
    Public Sub A_new_or_changed_password_is_saved_only_when_its_confirmation_matches()
        Dim w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        Dim name = "n" & Db.NewId()
        OnCard(main, "BtnINS", Sub(f)
                                   ' The confirmation is left empty, then set to "pw2", so the
                                   ' password never matches and no row may appear.
                                   FillAndSave(f, "ЗАО Бета " & bank, name, "pw1", "01.01.2024", "31.12.2030", False)
                                   Dialogs.Ctl(Of TextBox)(f, "TBConfirm").Text = "pw2"
                                   Dialogs.Ctl(Of Button)(f, "BtnSave").PerformClick()
                               End Sub)
        Assert.Equal("", Stored(name, "W3_ID"))
        SelectUser(w)
        OnCard(main, "BtnEDIT", Sub(f)
                                    Dim pass = Dialogs.Ctl(Of TextBox)(f, "TBPass")
                                    pass.Focus()
                                    pass.Text = "new"
                                    ' The password is changed and focus moved on, but the
                                    ' confirmation stays empty, so the first save must give the
                                    ' mismatch message. That makes two mismatch messages with the
                                    ' insert card's one. The save with "new" confirmed then
                                    ' succeeds.
                                    Dialogs.Ctl(Of TextBox)(f, "TBD_beg").Focus()
                                    Dialogs.Ctl(Of Button)(f, "BtnSave").PerformClick()
                                    Dialogs.Ctl(Of TextBox)(f, "TBConfirm").Text = "new"
                                    Dialogs.Ctl(Of Button)(f, "BtnSave").PerformClick()
                                End Sub)
        Assert.Equal(2, d.Messages.Where(Function(m) m = "Неверное подтверждение пароля пользователя.").Count())
        Assert.Equal("Изменения сохранены.", d.Messages.Last().Trim())
        Assert.Equal("new", Stored(w, "W3_USER_PW"))
    End Sub

    <Fact>
    Public Sub Editing_to_a_taken_name_gives_the_RC_20_message()
        Dim w1 = WebUser(1), w2 = WebUser(2)
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w2)
        ' The edit gives w2 the taken name w1. w2's D_END must keep WebUser's 2031-05-20.
        OnCard(main, "BtnEDIT", Sub(f) FillAndSave(f, Nothing, w1, "p" & w2, "10.01.2024", "20.06.2032"))
        Assert.NotNull(d.Message("Дублирование информационных реквизитов при коррекции."))
        Assert.Equal("2031-05-20", Stored(w2, "D_END"))
    End Sub

    <Fact>
    Public Sub View_a_web_user()
        ' Resident 2 is stored blocked. The view card must show it checked, with the name box
        ' disabled and the save button hidden.
        Dim w = WebUser(2, "'*'")
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w)
        Dim seen As String = Nothing
        OnCard(main, "BtnVIEW", Sub(f)
                                    seen = String.Join("|", f.Text, Dialogs.Ctl(Of ComboBox)(f, "CmbResidents").Text, Dialogs.Ctl(Of TextBox)(f, "TBUserName").Text,
                                        Dialogs.Ctl(Of TextBox)(f, "TBD_beg").Text, Dialogs.Ctl(Of TextBox)(f, "TBD_end").Text,
                                        Dialogs.Ctl(Of CheckBox)(f, "ChBBLK").Checked, Dialogs.Ctl(Of TextBox)(f, "TBUserName").Enabled,
                                        Dialogs.Ctl(Of Button)(f, "BtnSave").Visible)
                                End Sub)
        Assert.Equal("Просмотр учетной информации пользователя Клиент-Банк|ЗАО Бета " & bank & "|" & w & "|10.01.2024|20.05.2031|True|False|False", seen)
    End Sub

    <Fact>
    Public Sub Delete_a_web_user_after_the_confirmation()
        Dim w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w)
        ' The card's own BtnDEL asks for confirmation. With the default answer the row goes and
        ' the grid is left empty.
        OnCard(main, "BtnDEL", Sub(f) Dialogs.Ctl(Of Button)(f, "BtnDEL").PerformClick())
        Assert.NotNull(d.Message("Вы действительно хотите удалить пользователя?"))
        Assert.Equal("", Stored(w, "W3_ID"))
        Assert.Equal(0, Rows())
    End Sub

    <Fact>
    Public Sub Cancelling_the_confirmation_keeps_the_user()
        Dim w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w)
        ' Answering Cancel to the confirmation must leave the row in W3_USERS.
        d.Answer = DialogResult.Cancel
        OnCard(main, "BtnDEL", Sub(f) Dialogs.Ctl(Of Button)(f, "BtnDEL").PerformClick())
        Assert.NotNull(d.Message("Вы действительно хотите удалить пользователя?"))
        Assert.Equal(w, Stored(w, "W3_USER_ID"))
    End Sub

    <Fact>
    Public Sub A_user_gone_from_the_database_gives_the_RC_10_messages()
        Dim w = WebUser(1)
        Dim main = SignIn(admin, "pw" & bank)
        SelectUser(w)
        ' The row is removed after the grid was loaded. Both the delete and the edit must then
        ' report the user as missing, and the grid must be left empty.
        Db.Sql("DELETE FROM W3_USERS WHERE W3_USER_ID = '" & w & "';")
        OnCard(main, "BtnDEL", Sub(f) Dialogs.Ctl(Of Button)(f, "BtnDEL").PerformClick())
        OnCard(main, "BtnEDIT", Sub(f) FillAndSave(f, Nothing, w, "p" & w, "10.01.2024", "20.06.2032"))
        Assert.NotNull(d.Message("Удаление невозможно. Пользователя нет в базе данных."))
        Assert.NotNull(d.Message("Ошибка при сохранении изменений"))
        Assert.Equal(0, Rows())
    End Sub

    <Fact>
    Public Sub Find_a_client_by_part_of_its_name()
        Dim main = SignIn(admin, "pw" & bank)
        Dim found As New List(Of String)
        ' The search form is opened from the insert card's Button1. "бета" must put the matching
        ' client into the card's FBOX, and "гамма" must match no client and give the not-found
        ' message.
        d.OnShown(Of FrmFind)(Sub(f)
                                  Dialogs.Ctl(Of TextBox)(f, "tbFindText").Text = "бета"
                                  Dialogs.Ctl(Of Button)(f, "btnFind").PerformClick()
                                  found.Add(FrmUserD.FBOX.Text)
                                  Dialogs.Ctl(Of TextBox)(f, "tbFindText").Text = "гамма"
                                  Dialogs.Ctl(Of Button)(f, "btnFind").PerformClick()
                                  f.Close()
                              End Sub)
        OnCard(main, "BtnINS", Sub(f) Dialogs.Ctl(Of Button)(f, "Button1").PerformClick())
        Assert.Equal({"ЗАО Бета " & bank}, found)
        Assert.NotNull(d.Message("Клиент Банка не найден. Проверьте контекст поиска."))
    End Sub
End Class
