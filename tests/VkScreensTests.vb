' W3VK (003): the screens the main window's menus open besides the draft lists: search in a grid column, the global
' search of supporting-documents drafts, the connection settings, the calendar and the sort criteria.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports W3_VK

Public Class VkScreensTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh id per test keeps the bank, its user vk&lt;id&gt; and the Windows directory apart
    ''' between tests.
    ''' </summary>
    Private ReadOnly bank As Integer = Db.NewId()
    Private ReadOnly windir As String = Path.Combine(Path.GetTempPath(), "w3vk" & bank)
    Private ReadOnly d As Dialogs
    Private ReadOnly main As FrmMain

    ''' <summary>A bank (no program key) with two clients and its operator; BCCAS.INI in a Windows directory of the test's
    ''' own; what the start leaves behind the program key check (which refuses every key): the operator signed in, the
    ''' bank chosen, the working connection; then the main window as AppMain opens it.</summary>
    Public Sub New()
        ' Set on the thread that builds the forms, so dates such as "01.04.2024" and comma
        ' decimals are read in the Russian format.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ru-RU")
        ' Must come before ReadBCCASINI so that the program reads this test's file and connection.
        Desktop.UseWindir(windir)
        Desktop.NewBank(bank)
        Db.Sql(String.Format("INSERT INTO USERS (USER_NAME, USER_PW, ROLE, BANK_ID) VALUES ('vk{0}', 'pw', 'USER', {0});", bank))
        ' Made before the start-up calls, so any message box they open modally is answered rather
        ' than left blocking the test.
        d = New Dialogs()
        Assert.Equal(0, W3_VK.Common.ReadBCCASINI())
        gAppUserName = "vk" & bank : gAppUserPassword = "pw"
        Assert.Equal(0, W3_VK.Common.CheckSecurity())
        W3_VK.Common.MakeConnectionString()
        ' The first entry of g_Array_BANK_ID is taken as the chosen bank, and SelectInfBank loads
        ' it; each step answers 0 when it succeeds.
        gBANK_ID = g_Array_BANK_ID(0)
        Assert.Equal(0, SelectInfBank(gBANK_ID))
        main = New FrmMain()
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The MDI children are closed while the main window still exists. Then every open form is
        ' disposed, and last d.Dispose rethrows any failure inside a dialog.
        For Each f In main.MdiChildren : f.Close() : Next
        For Each f In Application.OpenForms.Cast(Of Form)().ToList() : f.Dispose() : Next
        d.Dispose()
    End Sub

    ''' <summary>A supporting-documents draft (status F) of the client, with lines "(NPP, 'N_GTD', SUMP, 'D_DOC')".</summary>
    Private Function Draft(ByVal resident As Integer, ByVal ParamArray lines() As String) As Integer
        Dim ps = Db.NewId(), id = Db.NewId()
        ' Each line loses its outer parentheses and gets fixed columns. For example, "(1, 'A-17',
        ' 1, '2024-03-01')" becomes "({3}, 1, 'A-17', 1, '2024-03-01', '01', '840', '840', 0)",
        ' and String.Format then puts the draft id in {3}.
        Db.Sql(String.Format("INSERT INTO PS (PS_ID, BANK_ID, RESIDENT_ID, N_PS, TYPE) VALUES ({0}, {1}, {2}, '24030001/1481/0000/2/0', '0');" &
            "INSERT INTO W3_SPR_CONFIRM_PROJECT (SPR_ID_PROJECT, BANK_ID, RESIDENT_ID, PS_ID, STATUS, D_INSERT) VALUES ({3}, {1}, {2}, {0}, 'F', NOW());" &
            "INSERT INTO W3_SPR_CONFIRM_PROJECT_STR (SPR_ID_PROJECT, NPP, N_GTD, SUMP, D_DOC, KODD, VALP, VALK, SUMK) VALUES " &
            String.Join(", ", lines.Select(Function(l) "({3}, " & l.Trim("("c, ")"c) & ", '01', '840', '840', 0)")) & ";", ps, bank, resident, id))
        Return id
    End Function

    ''' <summary>Clicks a menu item of the main window; the dialog it opens gets the action, then is closed.</summary>
    Private Sub OnDialog(Of T As Form)(ByVal item As MenuItem, ByVal action As Action(Of T))
        Dim shown = False
        d.OnShown(Of T)(Sub(f)
                            shown = True
                            action(f)
                            If Not f.IsDisposed Then f.Close()
                        End Sub)
        ' For a modal dialog, the Dialogs timer runs inside ShowDialog's own loop, so shown is
        ' already true when this returns.
        item.PerformClick()
        ' a window shown without ShowDialog gets its action from the message loop
        Dim until = DateTime.Now.AddSeconds(10)
        While Not shown AndAlso DateTime.Now < until : Application.DoEvents() : End While
        Assert.True(shown)
    End Sub

    ''' <summary>Where the lists stand: client, draft (its SPR_ID_PROJECT) and grid row.</summary>
    Private Shared Function Place() As String
        ' The draft id is looked up in aSPR_ID by the draft list's selected index, so the result
        ' compares with the ids Draft answers.
        Return FrmMain.FCmbResidents.Text & "|" & aSPR_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex) & "|" & FrmSPR_CONFIRM.FGrid.CurrentRowIndex
    End Function

    <Fact>
    Public Sub FindInColumn_DownAndUp_EmptyTextAndMissingValueGiveMessages()
        Draft(2, "(1, 'A-17', 1, '2024-03-01')", "(2, 'B-28', 1, '2024-03-01')", "(3, 'a-39', 1, '2024-03-01')")
        main.MnuSPR_CONFIRM.PerformClick()
        ' The search starts from row 0 of the grid.
        FrmSPR_CONFIRM.FGrid.CurrentCell = New DataGridCell(0, 3)
        Dim rows As New List(Of Integer)
        OnDialog(Of FrmFindInCol)(main.MnFindInCol,
            Sub(f)
                f.tbFindText.Text = "A-"
                ' Searching down for "A-" skips "B-28" and stops on "a-39" at row 2, so the match
                ' ignores case. Searching up then returns to "A-17" at row 0.
                f.btnFindDown.PerformClick() : rows.Add(FrmSPR_CONFIRM.FGrid.CurrentRowIndex)
                f.btnFindUp.PerformClick() : rows.Add(FrmSPR_CONFIRM.FGrid.CurrentRowIndex)
                f.tbFindText.Text = "C-"
                f.btnFindDown.PerformClick()
                f.tbFindText.Text = " "
                ' A blank search text gives the second message, just as "C-" gave the first.
                f.btnFindUp.PerformClick()
            End Sub)
        Assert.Equal({2, 0}, rows.ToArray())
        Assert.Equal({"Информация не найдена." & vbCrLf & "Проверьте контекст поиска.", "Контекст поиска не указан."}, d.Messages.ToArray())
    End Sub

    <Fact>
    Public Sub FindConfirm_ByDeclarationNumber_StepsThroughClientsDraftsAndRows()
        Dim gtd = "10702020/010324/" & bank
        Dim a = Draft(1, "(1, '" & gtd & "', 1, '2024-03-01')", "(2, 'x', 1, '2024-03-01')")
        Draft(2, "(1, 'y', 1, '2024-03-01')")
        Dim b = Draft(2, "(1, 'z', 1, '2024-03-01')", "(2, '" & gtd & "', 1, '2024-03-01')")
        main.MnuSPR_CONFIRM.PerformClick()
        Dim places As New List(Of String)
        OnDialog(Of FrmFindConfirm)(main.MenuFindGTD,
            Sub(f)
                f.tbN_GTD.Text = gtd
                f.btnFind.PerformClick() : places.Add(Place())
                f.btnFindDown.PerformClick() : places.Add(Place() & "|" & f.btnFindDown.Enabled)
                f.btnFindUp.PerformClick() : places.Add(Place() & "|" & f.btnFindUp.Enabled)
            End Sub)
        ' The hits are visited as b at row 1, then a at row 0, then b again. Down is disabled at
        ' a, and Up is disabled once back at b, because there are only two hits.
        Assert.Equal({"ЗАО Бета " & bank & "|" & b & "|1", "ООО Альфа " & bank & "|" & a & "|0|False", "ЗАО Бета " & bank & "|" & b & "|1|False"}, places.ToArray())
        Assert.Empty(d.Messages)
    End Sub

    <Fact>
    Public Sub FindConfirm_BySumAndByDateRange_WrongRangeAndNoHitGiveMessages()
        Dim a = Draft(1, "(1, 'g1', 1500, '2024-03-05')", "(2, 'g2', 2500, '2024-04-10')", "(3, 'g3', 1500, '2024-05-20')")
        main.MnuSPR_CONFIRM.PerformClick()
        Dim places As New List(Of String)
        OnDialog(Of FrmFindConfirm)(main.MenuFindGTD,
            Sub(f)
                f.tbSUMP.Text = "1500"
                f.btnFind.PerformClick() : places.Add(Place())
                ' Sum 1500 matches rows 0 and 2. April alone then matches row 2024-04-10 at row 1,
                ' so Down is disabled.
                f.btnFindDown.PerformClick() : places.Add(Place())
                f.tbSUMP.Text = ""
                f.tbD_DOC_BEG.Text = "01.04.2024" : f.tbD_DOC_END.Text = "30.04.2024"
                f.btnFind.PerformClick() : places.Add(Place() & "|" & f.btnFindDown.Enabled)
                ' The range 01.05.2024 to 30.04.2024 starts after it ends and is refused. Sum 7
                ' then matches no line.
                f.tbD_DOC_BEG.Text = "01.05.2024"
                f.btnFind.PerformClick()
                f.tbD_DOC_END.Text = "" : f.tbSUMP.Text = "7"
                f.btnFind.PerformClick()
            End Sub)
        Dim c = "ООО Альфа " & bank & "|" & a
        Assert.Equal({c & "|0", c & "|2", c & "|1|False"}, places.ToArray())
        Assert.Equal({"Неверный диапазон дат.", "Подтверждающий документ не найден. Проверьте контекст поиска."}, d.Messages.ToArray())
    End Sub

    <Fact>
    Public Sub Connection_SavedInBccasIni()
        OnDialog(Of FrmConnection)(main.MnuConnection,
            Sub(f)
                f.tbSQLServerName.Text = "srv" & bank : f.tbDataBaseName.Text = "W3BANK"
                f.tbUserTmp_ID.Text = "login" : f.tbUserTmp_PW.Text = "pw" & bank
                f.btnSave.PerformClick()
                f.btnExit.PerformClick()
            End Sub)
        Assert.Equal({"Информация сохранена."}, d.Messages.ToArray())
        Dim ini = File.ReadAllLines(Path.Combine(windir, "BCCAS.INI"))
        ' The form rewrites the file in the directory named by WINDIR, one key per line, in this
        ' order.
        Assert.Equal({"[CONNECTION]", "SQLServerName=srv" & bank, "DataBaseName=W3BANK", "UserTmp_ID=login", "UserTmp_PW=pw" & bank}, ini)
    End Sub

    <Fact>
    Public Sub Calendar_Opens()
        Dim firstDay As Day
        ' The action only reads the calendar; OnDialog closes it afterwards.
        OnDialog(Of FrmCalendar)(main.MnuCalendar, Sub(f) firstDay = f.MonthCalendar.FirstDayOfWeek)
        Assert.Equal(Day.Monday, firstDay)
    End Sub

    <Fact>
    Public Sub SortCriteria_FieldChosenTwiceRefused_ClosingHandsBackTheMainWindowAndKeepsTheChoices()
        Dim sort As FrmVAL_OPR_Sort = Nothing
        OnDialog(Of FrmVAL_OPR_Sort)(main.MnuSort,
            Sub(f)
                sort = f
                ' Both boxes choose index 2, so the first print is refused with the message.
                ' Indices 2, 3 and 1 are then accepted.
                f.cmbFieldFoSort1.SelectedIndex = 2 : f.cmbFieldFoSort2.SelectedIndex = 2
                f.btnPrint.PerformClick()
                f.cmbFieldFoSort2.SelectedIndex = 3 : f.cmbFieldFoSort3.SelectedIndex = 1
                f.btnPrint.PerformClick()
            End Sub)
        Assert.Equal({"Проверьте, что поле 'Сортировать по' не является тем же."}, d.Messages.ToArray())
        ' After the sort form closes, the main window must be enabled again.
        Assert.True(main.Enabled, "the main window stays disabled")
        main.MnuSort.PerformClick()
        ' The form object captured in the action still holds 2, 3 and 1 after it is closed and the
        ' menu is clicked again.
        Assert.Equal({2, 3, 1}, {sort.cmbFieldFoSort1.SelectedIndex, sort.cmbFieldFoSort2.SelectedIndex, sort.cmbFieldFoSort3.SelectedIndex})
    End Sub
End Class
