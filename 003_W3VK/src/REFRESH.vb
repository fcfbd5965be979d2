''' <summary>
''' Keeps the shared state and helpers for three project windows (SPR_VAL_OPR, SPR_RUB and
''' SPR_CONFIRM) and for the resident combobox on FrmMain. Choosing a resident runs
''' ChangeResidentInComboBox, which clears the child IDs in gCurID, moves the combobox and calls
''' ChangeResidentFromComboBox. That calls All_SPR_Refresh, which refills each open window through
''' its Fill method. Each Fill method runs a stored procedure, keeps the rows that pass the
''' FiltrProject status filter, and builds combobox items together with a parallel ID array. The
''' accept and reject routines read those arrays at the combobox SelectedIndex, so items and arrays
''' must stay aligned. All database calls share gConString, and each routine closes it in Finally.
''' </summary>
Module REFRESH


#Region "Описание глобальных переменных REFRESH"

    ''' <summary>
    ''' Scratch flag shared by the three Fill methods. Each row resets it and the FiltrProject
    ''' Select Case sets it, to decide whether that row becomes a combobox item.
    ''' </summary>
    Public FlagAdd As Boolean
    ''' <summary>
    ''' Holds the STATUS column of the row being filtered. It is overwritten for each row and only
    ''' means something inside the current loop pass.
    ''' </summary>
    Public strStatus As String

    'Переменная для хранения строки последней открытой MDI формы
    Public strLastMDIForm As String
    'Переменные для хранения состояния открытий форм
    Public intStateFrmScheta As Integer = gWinStateNothing
    ''' <summary>
    ''' Each of these fields starts at gWinStateNothing. Code here compares a field with
    ''' gWinStateNormal to treat its window as open. Only the SPR_VAL_OPR, SPR_RUB and SPR_CONFIRM
    ''' fields are read in this module.
    ''' </summary>
    Public intStateFrmUpolnomR As Integer = gWinStateNothing
    Public intStateFrmIn_Partner As Integer = gWinStateNothing
    Public intStateFrmResidents As Integer = gWinStateNothing
    ''' <summary>
    ''' FillSPR_VAL_OPR does nothing unless this equals gWinStateNormal. All_SPR_Refresh and
    ''' MDIChildsExist test it too.
    ''' </summary>
    Public intStateFrmSPR_VAL_OPR As Integer = gWinStateNothing
    ''' <summary>
    ''' Guard for FillSPR_RUB, All_SPR_Refresh and MDIChildsExist. The RUB window is refilled only
    ''' while this equals gWinStateNormal.
    ''' </summary>
    Public intStateFrmSPR_RUB As Integer = gWinStateNothing
    Public intStateFrmListPS_Contract As Integer = gWinStateNothing
    Public intStateFrmListPS_Credit As Integer = gWinStateNothing
    ''' <summary>
    ''' Guard for FillSPR_CONFIRM_Project and ChangeSPR_CONFIRM_InGrid, and one of the three states
    ''' MDIChildsExist checks.
    ''' </summary>
    Public intStateFrmSPR_CONFIRM As Integer = gWinStateNothing
    Public intStateFrmOplata As Integer = gWinStateNothing
    Public intStateFrmOBESPECH As Integer = gWinStateNothing
    Public intStateFrmREZERV As Integer = gWinStateNothing
    Public intStateFrmKREDIT As Integer = gWinStateNothing

    Public aRESIDENT_ID() As Integer
    Public aPS_ID() As Integer
    ''' <summary>
    ''' SPR_ID_PROJECT of each FrmSPR_CONFIRM combobox item, by item index. The same index in
    ''' aSPR_ID_PS_ID gives that item's PS_ID. Both are sent together by the confirm accept and
    ''' reject routines.
    ''' </summary>
    Public aSPR_ID() As Integer
    ''' <summary>
    ''' PS_ID paired by index with aSPR_ID. FillSPR_CONFIRM_Project grows both arrays in the same
    ''' step, so their UBound values stay equal.
    ''' </summary>
    Public aSPR_ID_PS_ID() As Integer
    ''' <summary>
    ''' SPR_ID_PROJECT of each FrmSPR_RUB combobox item. Like the other ID arrays, its last slot is
    ''' spare, so UBound equals the item count. With two items it runs 0 To 2, and the IDs sit in 0
    ''' and 1.
    ''' </summary>
    Public aSPR_RUB_ID() As Integer
    ''' <summary>
    ''' SPR_ID_PROJECT of each FrmSPR_VAL_OPR combobox item, in the same item order. AgrSpr_Val_Opr
    ''' and UnAgrSpr_Val_Opr index it with FCombobox.SelectedIndex.
    ''' </summary>
    Public aSPR_VAL_ID() As Integer
    Public aFindRESIDENT_ID() As Integer
    Public aFindPS_ID() As Integer
    Public aFindSPR_ID() As Integer
    Public aFindNPP() As Integer
    Public intCurFindINDX As Integer

#End Region

    ''' <summary>
    ''' Reloads the resident list from W3_SELECT_RESIDENTS_VK into FrmMain.FCmbResidents and
    ''' rebuilds aRESIDENT_ID alongside it. Afterwards the filter toolbar button is enabled.
    ''' </summary>
    Public Sub FillCmbResidents()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_Residents As New DataSet
        Dim I As Integer

        ' The combobox is cleared and the array reset before the query. After a failed read, both
        ' are left empty and still in step.
        FrmMain.FCmbResidents.Items.Clear()
        ReDim aRESIDENT_ID(0)

        Try
            ' The connection is opened explicitly. DataAdapter.Fill then leaves it open instead of
            ' opening and closing it itself, so the Finally block must close it.
            gConString.Open()

            ' BANK_ID is written into the command text, while NSET goes through the @UserNSet
            ' parameter added on the next line.
            Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SELECT_RESIDENTS_VK         @BANK_ID = " & gBANK_ID & ",         @NSET = @UserNSet", gConString)
            ' Appending "" makes the parameter value a String even when gUserNSet is Nothing.
            Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UserNSet", gUserNSet & ""))

            ' The procedure's first result set becomes Tables(0). Each of its rows must carry
            ' NAMER and RESIDENT_ID columns.
            Davtor.Fill(DS_Residents)

            For I = 0 To DS_Residents.Tables(0).Rows.Count - 1

                'Заполняем Combobox
                FrmMain.FCmbResidents.Items.Add(DS_Residents.Tables(0).Rows(I).Item("NAMER"))

                ' Growing to I + 1 keeps one spare slot past the last ID, so after the loop UBound
                ' equals the row count. Example: three rows end with aRESIDENT_ID(0 To 3), with
                ' IDs in 0 to 2. ChangeResidentInComboBox relies on this when it scans 0 To UBound
                ' - 1. Zero rows leave only the spare slot (ReDim above), like the empty combobox.
                ReDim Preserve aRESIDENT_ID(I + 1)

                ' The row value is Object, and assigning it converts it to Integer. A DBNull or
                ' non-numeric value throws here, the Catch shows the error, and the list stays
                ' partly filled.
                aRESIDENT_ID(I) = DS_Residents.Tables(0).Rows(I).Item("RESIDENT_ID")

            Next

            'Активизация ToolBar
            FrmMain.FToolBarFiltr.Enabled = True

        Catch err As Exception
            ' Chr(13) & Chr(10) puts the full exception text on a new line under the Russian
            ' heading.
            MsgError("Ошибка чтения информации из таблицы RESIDENTS." & Chr(13) & Chr(10) & err.ToString(), "Сообщение об ошибке")

        Finally
            ' Runs on success and on failure, so gConString goes back to closed for the next
            ' routine that uses it.
            gConString.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Entry point for other windows: it routes a new resident through ChangeResidentInComboBox,
    ''' which resets the child IDs and syncs the combobox. The argument is passed on unchanged.
    ''' </summary>
    Public Sub ChangeResidentFromForm(ByRef intNewRESIDENT_ID As Integer)

        ' Меняем Combobox с формы
        ChangeResidentInComboBox(intNewRESIDENT_ID)


    End Sub

    ''' <summary>
    ''' Switches the current resident. It first clears every child ID in gCurID, then puts the
    ''' combobox on the matching item and refreshes the open windows.
    ''' </summary>
    Public Sub ChangeResidentInComboBox(ByRef intNewRESIDENT_ID As Integer)

        ' The resident is stored before searching, so gCurID holds the new ID even if it is not in
        ' the combobox.
        gCurID.RESIDENT_ID = intNewRESIDENT_ID
        ' Each dependent selection is set to 0 so no ID from the previous resident stays in
        ' gCurID.
        gCurID.UPOLNOMR_ID = 0
        gCurID.PARTNER_ID = 0
        gCurID.SCHET_ID = 0
        gCurID.PS_ID = 0
        gCurID.OBESPECH_ID = 0
        gCurID.REZERV_ID = 0
        gCurID.REZERV_V_ID = 0
        gCurID.KREDIT_ID = 0

        Dim Flag As Boolean = False
        Dim I As Integer

        'Поиск RESIDENT_ID 
        For I = 0 To UBound(aRESIDENT_ID) - 1
            ' The scan stops at UBound - 1 so the spare last slot is skipped. With IDs 5, 9, 12
            ' and the spare slot, looking for 12 stops with I = 2 and Flag True.
            If aRESIDENT_ID(I) = intNewRESIDENT_ID Then
                Flag = True
                Exit For
            End If
        Next
        'Если нашли, то встанем на элемент
        If Flag Then
            ' When the combobox already shows item I, nothing is refreshed. The child IDs above
            ' are still cleared.
            If FrmMain.FCmbResidents.SelectedIndex <> I Then
                FrmMain.FCmbResidents.SelectedIndex = I
                ' Refreshes the project windows for the new resident after the combobox index has
                ' been set.
                ChangeResidentFromComboBox(intNewRESIDENT_ID)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the resident and refreshes every open project window. The Fill methods read
    ''' gCurID.RESIDENT_ID, so this assignment has to come before All_SPR_Refresh.
    ''' </summary>
    Public Sub ChangeResidentFromComboBox(ByRef intNewRESIDENT_ID As Integer)

        ' Must happen before All_SPR_Refresh, because each Fill method builds its query from
        ' gCurID.RESIDENT_ID.
        gCurID.RESIDENT_ID = intNewRESIDENT_ID

        ' Refills the open project windows, with the last active window refilled last.
        All_SPR_Refresh(intNewRESIDENT_ID)

    End Sub

    ''' <summary>
    ''' Rebuilds the FrmSPR_VAL_OPR project combobox and aSPR_VAL_ID for the current resident. The
    ''' query uses gCurID.RESIDENT_ID, so gCurID must already hold the wanted resident.
    ''' </summary>
    Public Sub FillSPR_VAL_OPR(ByRef intNewRESIDENT_ID As Integer)
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim I As Integer

        ' Nothing is queried or cleared unless the window is open.
        If intStateFrmSPR_VAL_OPR = gWinStateNormal Then
            Try

                ' BANK_ID and the resident from gCurID are written straight into the command text.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_VAL_OPR_PROJECT_SELECT_VK @BANK_ID = " & gBANK_ID & ", @RESIDENT_ID = " & gCurID.RESIDENT_ID, gConString)

                ' Combobox, dataset and ID array are cleared together before the fill, so a
                ' failing query leaves all three empty rather than mismatched.
                FrmSPR_VAL_OPR.FCombobox.Items.Clear()
                FrmSPR_VAL_OPR.DS_SPR.Clear()

                ' Restarts the ID array with only its spare slot. UBound 0 means no items.
                ReDim aSPR_VAL_ID(0)

                ' gConString is closed at this point, so Fill opens and closes it itself. The
                ' Finally Close then finds it already closed.
                Davtor.Fill(FrmSPR_VAL_OPR.DS_SPR, "SPR_COMBO")

                For I = 0 To FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows.Count - 1

                    ' Reset for each row so a match from the previous row cannot carry over.
                    FlagAdd = False
                    ' Assigning the row value to a String converts it. A DBNull STATUS would throw
                    ' and end the loop in the Catch.
                    strStatus = FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(I).Item("STATUS")

                    ' Filter mapping: 1 keeps every row; 2, 3, 4 and 5 keep STATUS F, S, A and N;
                    ' 6 and 7 keep WF and WS. Any other FiltrProject value matches no case and
                    ' leaves FlagAdd False, so the combobox stays empty.
                    Select Case FiltrProject
                        Case 1
                            FlagAdd = True
                        Case 2
                            If "F" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 3
                            If "S" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 4
                            If "A" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 5
                            If "N" = strStatus Then FlagAdd = True Else FlagAdd = False

                        Case 6
                            If "WF" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 7
                            If "WS" = strStatus Then FlagAdd = True Else FlagAdd = False
                    End Select

                    ' Only rows that pass the filter get an item and an ID, which keeps combobox
                    ' index k tied to array slot k.
                    If FlagAdd Then
                        'Заполняем Combobox
                        FrmSPR_VAL_OPR.FCombobox.Items.Add("Проект справки № " & Trim(FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(I).Item("SPR_ID_PROJECT")) & "  от " & Format(CDate(FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(I).Item("D_INSERT")), "dd.MM.yyyy"))

                        ' Grows by one and keeps the spare slot. From (0 To 0), the first match
                        ' gives (0 To 1) and fills slot 0, and the second gives (0 To 2) and fills
                        ' slot 1.
                        ReDim Preserve aSPR_VAL_ID(UBound(aSPR_VAL_ID) + 1)

                        ' Writes into the slot just before the new spare one, so the ID sits at
                        ' the same index as the item added above.
                        aSPR_VAL_ID(UBound(aSPR_VAL_ID) - 1) = FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(I).Item("SPR_ID_PROJECT")

                    End If
                Next
                'Контроль на комбобоксе
                SPR_VAL_OPR_Count = UBound(aSPR_VAL_ID)

                ' UBound above 0 means at least one item, so the first project is selected.
                If UBound(aSPR_VAL_ID) > 0 Then
                    FrmSPR_VAL_OPR.FCombobox.SelectedIndex = 0
                Else
                    ' With no items the selection is cleared. Load_Grid is called directly here,
                    ' while the non-empty branch only sets SelectedIndex.
                    FrmSPR_VAL_OPR.FCombobox.SelectedIndex = -1
                    FrmSPR_VAL_OPR.Load_Grid()
                End If

            Catch err As Exception

                ' An error in the query, the conversions or the grid load all end here with the
                ' exception text.
                MsgError("Ошибка чтения информации из таблицы W3_SPR_VAL_OPR_PROJECT." & Chr(13) & Chr(10) & err.ToString(), "Сообщение об ошибке")

            Finally

                ' Closes the shared connection whether the fill succeeded or not.
                gConString.Close()

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same flow as FillSPR_VAL_OPR, applied to FrmSPR_RUB, DS_RUB and aSPR_RUB_ID. The query uses
    ''' gCurID.RESIDENT_ID.
    ''' </summary>
    Public Sub FillSPR_RUB(ByRef intNewRESIDENT_ID As Integer)
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim I As Integer

        ' The RUB window must be open, or nothing changes.
        If intStateFrmSPR_RUB = gWinStateNormal Then

            Try
                ' BANK_ID and the current resident are written into the command text.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE  W3_SPR_RUB_SELECT_VK  @BANK_ID     = " & gBANK_ID & ", @RESIDENT_ID = " & gCurID.RESIDENT_ID, gConString)


                FrmSPR_RUB.FCombobox.Items.Clear()
                FrmSPR_RUB.DS_RUB.Clear()

                ' Restarts aSPR_RUB_ID with only the spare slot, matching the cleared combobox.
                ReDim aSPR_RUB_ID(0)

                ' The connection is closed here, so Fill opens and closes it on its own.
                Davtor.Fill(FrmSPR_RUB.DS_RUB, "SPR_RUB")

                For I = 0 To FrmSPR_RUB.DS_RUB.Tables(0).Rows.Count - 1
                    FlagAdd = False
                    ' Implicit conversion to String. A DBNull status throws into the Catch.
                    strStatus = FrmSPR_RUB.DS_RUB.Tables(0).Rows(I).Item("STATUS")


                    ' Same FiltrProject mapping as FillSPR_VAL_OPR: 1 keeps every row, 2 to 7 keep
                    ' F, S, A, N, WF and WS. Any other value keeps none.
                    Select Case FiltrProject
                        Case 1
                            FlagAdd = True
                        Case 2
                            If "F" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 3
                            If "S" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 4
                            If "A" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 5
                            If "N" = strStatus Then FlagAdd = True Else FlagAdd = False

                        Case 6
                            If "WF" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 7
                            If "WS" = strStatus Then FlagAdd = True Else FlagAdd = False
                    End Select

                    ' Only kept rows get an item, so item k lines up with aSPR_RUB_ID(k).
                    If FlagAdd Then
                        'Заполняем Combobox
                        FrmSPR_RUB.FCombobox.Items.Add("Проект справки № " & Trim(FrmSPR_RUB.DS_RUB.Tables(0).Rows(I).Item("SPR_ID_PROJECT")) & "  от " & Format(CDate(FrmSPR_RUB.DS_RUB.Tables(0).Rows(I).Item("D_INSERT")), "dd.MM.yyyy") & "  счет № " & Trim(FrmSPR_RUB.DS_RUB.Tables(0).Rows(I).Item("N_SCHET")))

                        ' Grows the array by one, so the slot after the new ID stays spare and
                        ' UBound stays equal to the item count.
                        ReDim Preserve aSPR_RUB_ID(UBound(aSPR_RUB_ID) + 1)

                        ' Stores the project ID at the index the combobox item just received.
                        aSPR_RUB_ID(UBound(aSPR_RUB_ID) - 1) = FrmSPR_RUB.DS_RUB.Tables(0).Rows(I).Item("SPR_ID_PROJECT")

                    End If
                Next
                'Контроль на комбобоксе
                SPR_RUB_Count = UBound(aSPR_RUB_ID)

                ' At least one item: the first one is selected.
                If UBound(aSPR_RUB_ID) > 0 Then
                    FrmSPR_RUB.FCombobox.SelectedIndex = 0
                Else
                    ' No items: the selection is cleared and the grid is reloaded directly.
                    FrmSPR_RUB.FCombobox.SelectedIndex = -1
                    FrmSPR_RUB.Load_Grid()
                End If

            Catch objErr As Exception

                ' Shows both the .NET exception text and Err.Description from the VB Err object,
                ' each on its own line.
                MsgError("Ошибка чтения информации из таблицы SPR_RUB_PROJECT." & Chr(13) & Chr(10) & objErr.ToString() & Chr(13) & Chr(10) & Err.Description, "Сообщение об ошибке")

            Finally

                ' Closes gConString in every case.
                gConString.Close()

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Accepts the project selected in FrmSPR_RUB after the user confirms. It reports the RC code
    ''' returned by W3_SPR_RUB_AGR_PROJECT and refills the window on success.
    ''' </summary>
    Public Sub AgrSpr_Rub()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_AgrSpr_Rub As New DataSet
        Dim intRC As Integer
        Dim Res As Integer

        ' vbDefaultButton2 makes Cancel the default button, so pressing Enter does not accept.
        Res = MsgBox("Вы действительно хотите принять проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Принятие проекта справки")
        ' Any answer but OK skips the database call entirely.
        If Res = MsgBoxResult.Ok Then

            Try

                ' The project ID comes from aSPR_RUB_ID at the combobox SelectedIndex, which
                ' depends on FillSPR_RUB keeping them aligned. With nothing selected the index is
                ' -1, the access throws, and the Catch reports it.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_RUB_AGR_PROJECT @BANK_ID	= " & gBANK_ID & ",@RESIDENT_ID	= " & gCurID.RESIDENT_ID & ",@SPR_ID_PROJECT	= " & aSPR_RUB_ID(FrmSPR_RUB.FCombobox.SelectedIndex) & ", @UPOLNOMB_DOL	= @UpolnombDol, @UPOLNOMB_FIO	= @UpolnombFio, @USER_ID	= @UserId, @RC		= NULL ", gConString)
                ' Position, name and user go as parameters. Appending "" turns a Nothing global
                ' into an empty String.
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UserId", gUserName & ""))


                ' The procedure returns its result code as a result set read through Fill.
                Davtor.Fill(DS_AgrSpr_Rub)
                ' Reads RC from the first row of the first table. No row throws into the Catch.
                intRC = DS_AgrSpr_Rub.Tables(0).Rows(0).Item("RC")
                ' Each documented code shows its message. A code not listed here falls through
                ' silently, with no message and no refresh.
                Select Case intRC
                    Case 10 'Ошибка при записи в таблицу SPR_RUB_PROJECT.
                        ' Code 10 is treated as a write error and shown through MsgError, not
                        ' MsgBox.
                        MsgError("Ошибка при записи в таблицу SPR_RUB." & Chr(13) & Chr(10), "Принятие пректа справки")

                    Case 40 'Нельзя принять проект. Кода валюты нет в справочнике.
                        MsgBox("Нельзя принять проект. Кода валюты нет в справочнике.", vbInformation, "Принятие проекта справки")

                    Case 50 'Нельзя принять проект.Код вида валютной операции отсутствует в справочнике.
                        MsgBox("Нельзя принять проект.Код вида валютной операции отсутствует в справочнике.", vbInformation, "Принятие проекта справки")

                    Case 100 'Нельзя принять проект. Ошибка регистрации события.
                        MsgBox("Нельзя принять проект. Ошибка регистрации события.", vbInformation, "Принятие проекта справки")

                    Case 220 'Нельзя принять проект. Проект корректируется Клиентом.
                        MsgBox("Нельзя принять проект. Проект корректируется Клиентом.", vbInformation, "Принятие проекта справки")

                    Case 230 'Нельзя принять проект. Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя принять проект. Проект повторно корректируется Клиентом.", vbInformation, "Принятие проекта справки")

                    Case 240 'Проект справки уже принят ранее.
                        MsgBox("Проект справки уже принят ранее.", vbInformation, "Принятие проекта справки")

                    Case 250 'Нельзя принять. Проект  отклонен.
                        MsgBox("Нельзя принять. Проект  отклонен.", vbInformation, "Принятие проекта справки")

                    ' Code 0 is the one success path, and the one that refills the window.
                    Case 0  'Проект справки принят.
                        MsgBox("Проект справки принят.", vbInformation, "Принятие проекта справки")
                        ' Обновление для грида 
                        FillSPR_RUB(gCurID.RESIDENT_ID)

                End Select


            Catch objException As Exception

                MsgError("Ошибка при Принятии проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Принятие проекта справки")

            Finally

                ' Closes the connection opened by Fill's command, on every path.
                gConString.Close()

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Accept flow for the project selected in FrmSPR_VAL_OPR through W3_SPR_VAL_OPR_AGR_PROJECT,
    ''' with the same confirmation, RC handling and refill on success as AgrSpr_Rub.
    ''' </summary>
    Public Sub AgrSpr_Val_Opr()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_AgrSpr_Val_Opr As New DataSet
        Dim intRC As Integer
        Dim Res As Integer

        ' Cancel is the default button, so accepting needs an explicit OK.
        Res = MsgBox("Вы действительно хотите принять проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Принятие проекта справки")
        If Res = MsgBoxResult.Ok Then

            Try

                ' Uses aSPR_VAL_ID at FCombobox.SelectedIndex. With nothing selected, index -1
                ' throws and the Catch reports it.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_VAL_OPR_AGR_PROJECT @BANK_ID	= " & gBANK_ID & ",@RESIDENT_ID	= " & gCurID.RESIDENT_ID & ",@SPR_ID_PROJECT	= " & aSPR_VAL_ID(FrmSPR_VAL_OPR.FCombobox.SelectedIndex) & ", @UPOLNOMB_DOL	= @UpolnombDol, @UPOLNOMB_FIO	= @UpolnombFio, @USER_ID	= @UserId, @RC		= NULL ", gConString)
                ' Position, name and user go through SqlParameter. Only BANK_ID, RESIDENT_ID and
                ' the project ID are in the command text.
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UserId", gUserName & ""))


                ' Fill runs the procedure and captures its RC result set in Tables(0).
                Davtor.Fill(DS_AgrSpr_Val_Opr)
                ' A missing row or a non-numeric RC throws into the Catch.
                intRC = DS_AgrSpr_Val_Opr.Tables(0).Rows(0).Item("RC")
                Select Case intRC
                    ' Success is listed first here, but codes are matched by value, so order does
                    ' not change the result.
                    Case 0  'Проект справки принят.
                        MsgBox("Проект справки принят.", vbInformation, "Принятие проекта справки")
                        ' Обновление для грида 
                        FillSPR_VAL_OPR(gCurID.RESIDENT_ID)

                    ' Code 10 goes through MsgError. The other non-zero codes are information
                    ' boxes.
                    Case 10 'Ошибка при записи в таблицу SPR_RUB_PROJECT.
                        MsgError("Ошибка при записи в таблицу SPR_RUB." & Chr(13) & Chr(10), "Принятие проекта справки")

                    Case 40 'Нельзя принять проект. Кода валюты платежа нет в справочнике.
                        MsgBox("Нельзя принять проект. Кода валюты платежа нет в справочнике.", vbInformation, "Принятие проекта справки")

                    Case 50 'Нельзя принять проект. Код вида валютной операции отсутствует в справочнике.
                        MsgBox("Нельзя принять проект. Код вида валютной операции отсутствует в справочнике.", vbInformation, "Принятие проекта справки")

                    Case 100 'Нельзя принять проект. Ошибка регистрации события.
                        MsgBox("Нельзя принять проект. Ошибка регистрации события.", vbInformation, "Принятие проекта справки")

                    Case 220 'Нельзя принять проект. Проект корректируется Клиентом.
                        MsgBox("Нельзя принять проект. Проект корректируется Клиентом.", vbInformation, "Принятие проекта справки")

                    Case 230 'Нельзя принять проект. Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя принять проект. Проект повторно корректируется Клиентом.", vbInformation, "Принятие проекта справки")

                    Case 240 'Проект справки уже принят ранее.
                        MsgBox("Проект справки уже принят ранее.", vbInformation, "Принятие проекта справки")

                    Case 250 'Нельзя принять. Проект  отклонен.
                        MsgBox("Нельзя принять. Проект  отклонен.", vbInformation, "Принятие проекта справки")

                End Select


            Catch objException As Exception

                ' Reports any failure in building the command, running it or reading RC.
                MsgError("Ошибка при Принятии проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Принятие пректа справки")

            Finally

                ' Runs after the message, so the connection is closed before the user sees any
                ' later dialog.
                gConString.Close()

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Accepts the FrmSPR_CONFIRM project. It sends both the PS_ID and the SPR_ID_PROJECT stored at
    ''' the same combobox index to W3_SPR_CONFIRM_AGR_PROJECT.
    ''' </summary>
    Public Sub AgrSpr_Confirm()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_AgrSpr_Confirm As New DataSet
        Dim intRC As Integer
        Dim Res As Integer

        ' Confirmation with Cancel as the default button.
        Res = MsgBox("Вы действительно хотите принять проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Принятие проекта справки")
        If Res = MsgBoxResult.Ok Then

            Try

                ' Both arrays are indexed by the same SelectedIndex, which holds because
                ' FillSPR_CONFIRM_Project grows them together. Here @RC is passed as 0, while the
                ' other routines pass NULL.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_CONFIRM_AGR_PROJECT  @BANK_ID	= " & gBANK_ID & ", @RESIDENT_ID	= " & gCurID.RESIDENT_ID & ", @PS_ID	= " & aSPR_ID_PS_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex) & ", @SPR_ID_PROJECT	= " & aSPR_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex) & ", @UPOLNOMB_DOL	= @UpolnombDol, @UPOLNOMB_FIO	= @UpolnombFio, @USER_ID	= @UserId, @RC			= 0 ", gConString)
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UserId", gUserName & ""))
                ' Fill runs the procedure. RC is then read from its first result row.
                Davtor.Fill(DS_AgrSpr_Confirm)
                intRC = DS_AgrSpr_Confirm.Tables(0).Rows(0).Item("RC")
                ' This procedure has more codes than the other two accept routines (20, 60, 70,
                ' 130, 140, 210, 260). Code 210 is the one shown through MsgError.
                Select Case intRC
                    Case 10 'Нельзя принять проект.Ошибка при добавлении записи .
                        MsgBox("Нельзя принять проект.Ошибка при добавлении записи .", vbInformation, "Принятие пректа справки")
                    Case 20 'Нельзя принять проект.Ошибка при вычислении идентификатора .
                        MsgBox("Нельзя принять проект.Ошибка при вычислении идентификатора .", vbInformation, "Принятие пректа справки")
                    Case 40 'Нельзя принять проект.Кода валюты нет в справочнике.
                        MsgBox("Нельзя принять проект.Кода валюты нет в справочнике.", vbInformation, "Принятие пректа справки")
                    Case 60 'Нельзя принять проект.Код документа отсутствует в справочнике .
                        MsgBox("Нельзя принять проект.Код документа отсутствует в справочнике .", vbInformation, "Принятие пректа справки")
                    Case 70 'Нельзя принять проект.Код таможни отсутствует в справочнике .
                        MsgBox("Нельзя принять проект.Код таможни отсутствует в справочнике .", vbInformation, "Принятие пректа справки")
                    Case 100 'Нельзя принять проект.Ошибка регистрации события .
                        MsgBox("Нельзя принять проект.Ошибка регистрации события .", vbInformation, "Принятие пректа справки")
                    Case 130 'Нельзя принять проект.Дублирование порядковых номеров справки  и записи в справке .
                        MsgBox("Нельзя принять проект.Дублирование порядковых номеров справки  и записи в справке .", vbInformation, "Принятие пректа справки")
                    Case 140 'Нельзя принять проект.Дублирование ГТД .
                        MsgBox("Нельзя принять проект.Дублирование ГТД .", vbInformation, "Принятие пректа справки")
                    Case 260 'Нельзя принять проект.Ошибка при изменении записи в таблице проектов.
                        MsgBox("Нельзя принять проект.Ошибка при изменении записи в таблице проектов.", vbInformation, "Принятие пректа справки")
                    Case 210 'Ошибка при записи в таблицу W3_SPR_CONFIRM_PROJECT.
                        MsgError("Ошибка при записи в таблицу SPR_CONFIRM." & Chr(13) & Chr(10), "Принятие пректа справки")
                    Case 220 'Нельзя принять проект.Проект корректируется Клиентом.
                        MsgBox("Нельзя принять проект.Проект корректируется Клиентом.", vbInformation, "Принятие пректа справки")

                    Case 230 'Нельзя принять проект.Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя принять проект.Проект повторно корректируется Клиентом.", vbInformation, "Принятие пректа справки")
                    Case 240 'Проект справки уже принят ранее.
                        MsgBox("Проект справки уже принят ранее.", vbInformation, "Принятие пректа справки")
                    Case 250 'Нельзя принять. Проект  отклонен.
                        MsgBox("Нельзя принять. Проект  отклонен.", vbInformation, "Принятие пректа справки")
                    ' Success: confirms and refills the combobox, arrays and grid for the current
                    ' resident.
                    Case 0
                        MsgBox("Проект справки принят.", vbInformation, "Принятие пректа справки")
                        FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
                End Select

            Catch objException As Exception
                ' Any failure in building, running or reading the result is reported here.
                MsgError("Ошибка при Принятии проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Принятие пректа справки")
            Finally
                ' Closes the shared connection on every path.
                gConString.Close()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rejects the project selected in FrmSPR_RUB through W3_SPR_RUB_UNAGR_PROJECT, after a
    ''' confirmation with Cancel as the default. It refills the window on success.
    ''' </summary>
    Public Sub UnAgrSpr_Rub()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_UnAgrSpr_Rub As New DataSet
        Dim intRC As Integer
        Dim Res As Integer
        Dim strSQL As String


        ' Any answer but OK leaves the project untouched.
        Res = MsgBox("Вы действительно хотите отклонить проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Отклонение проекта справки")
        If Res = MsgBoxResult.Ok Then

            Try

                'Отмена принятия проекта справки 
                strSQL = "EXECUTE W3_SPR_RUB_UNAGR_PROJECT @BANK_ID	= " & gBANK_ID & "," _
                 & "@RESIDENT_ID	= " & gCurID.RESIDENT_ID & "," _
                & "@SPR_ID_PROJECT	= " & aSPR_RUB_ID(FrmSPR_RUB.FCombobox.SelectedIndex) & ", " _
                & "@UPOLNOMB_DOL	= @UpolnombDol, " _
                & "@UPOLNOMB_FIO	= @UpolnombFio, " _
                & "@RC		= NULL "


                ' The command text is assembled in strSQL first. The two named placeholders are
                ' filled by the parameters below.
                Davtor = New SqlClient.SqlDataAdapter(strSQL, gConString)
                ' Position and name are passed as parameters. This procedure is given no user
                ' parameter.
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))


                ' The procedure's RC comes back as a result set.
                Davtor.Fill(DS_UnAgrSpr_Rub)

                ' Reject codes do not mean what accept codes mean: here 40 means already accepted
                ' and 50 already rejected.
                intRC = DS_UnAgrSpr_Rub.Tables(0).Rows(0).Item("RC")
                ' A code not listed produces no message and no refresh.
                Select Case intRC
                    Case 10 'Ошибка при записи в таблицу W3_SPR_RUB_PROJECT.
                        MsgError("Ошибка при записи в таблицу W3_SPR_RUB_PROJECT." & Chr(13) & Chr(10), "Отклонение проекта справки")
                    Case 20 'Нельзя отклонить проект.Проект корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 30 'Нельзя отклонить проект.Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект повторно корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 40 'Нельзя отклонить, проект справки принят.
                        MsgBox("Нельзя отклонить, проект справки принят.", vbInformation, "Отклонение проекта справки")
                    Case 50 'Нельзя отклонить, проект уже отклонен.
                        MsgBox("Нельзя отклонить, проект уже отклонен.", vbInformation, "Отклонение проекта справки")
                    Case 0
                        MsgBox("Проект справки отклонен.", vbInformation, "Отклонение проекта справки")
                        ' The refill runs only after a successful reject.
                        FillSPR_RUB(gCurID.RESIDENT_ID)
                End Select

            Catch objException As Exception
                MsgError("Ошибка при Отклонении проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Отклонение проекта справки")
            Finally
                ' Closes the connection after success, an RC message or an exception.
                gConString.Close()

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Rejects the FrmSPR_CONFIRM project through W3_SPR_CONFIRM_UNAGR_PROJECT. Like the accept
    ''' routine, it sends the paired PS_ID and SPR_ID_PROJECT from the same combobox index.
    ''' </summary>
    Public Sub UnAgrSpr_Confirm()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_UnAgrSpr_Confirm As New DataSet
        Dim intRC As Integer
        Dim Res As Integer
        Dim strSQL As String


        ' Cancel is the default button of the confirmation.
        Res = MsgBox("Вы действительно хотите отклонить проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Отклонение проекта справки")
        If Res = MsgBoxResult.Ok Then

            Try

                'Отмена принятия проекта справки 
                strSQL = "EXECUTE W3_SPR_CONFIRM_UNAGR_PROJECT @BANK_ID	= " & gBANK_ID & "," _
                 & "@RESIDENT_ID	= " & gCurID.RESIDENT_ID & "," _
                 & "@PS_ID	= " & aSPR_ID_PS_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex) & ", " _
                & "@SPR_ID_PROJECT	= " & aSPR_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex) & ", " _
                & "@UPOLNOMB_DOL	= @UpolnombDol, " _
                & "@UPOLNOMB_FIO	= @UpolnombFio, " _
                & "@RC		= NULL "

                ' strSQL already holds the PS_ID and project ID taken from the two parallel
                ' arrays.
                Davtor = New SqlClient.SqlDataAdapter(strSQL, gConString)
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))
                ' Runs the reject. The first result set carries RC.
                Davtor.Fill(DS_UnAgrSpr_Confirm)

                ' Same code meanings as the other reject routines: 0 rejected, 10 write error, 20
                ' and 30 being corrected by the client, 40 already accepted, 50 already rejected.
                intRC = DS_UnAgrSpr_Confirm.Tables(0).Rows(0).Item("RC")
                Select Case intRC
                    Case 10 'Ошибка при записи в таблицу W3_SPR_CONFIRM_PROJECT.
                        MsgError("Ошибка при записи в таблицу W3_SPR_CONFIRM_PROJECT." & Chr(13) & Chr(10), "Отклонение проекта справки")
                    Case 20 'Нельзя отклонить проект.Проект корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 30 'Нельзя отклонить проект.Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект повторно корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 40 'Нельзя отклонить, проект справки принят.
                        MsgBox("Нельзя отклонить, проект справки принят.", vbInformation, "Отклонение проекта справки")
                    Case 50 'Нельзя отклонить, проект уже отклонен.
                        MsgBox("Нельзя отклонить, проект уже отклонен.", vbInformation, "Отклонение проекта справки")
                    Case 0   ' Обновление для грида 
                        MsgBox("Проект справки отклонен.", vbInformation, "Отклонение проекта справки")
                        ' Refills the confirm window only when the reject succeeded.
                        FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
                End Select

            Catch objException As Exception

                ' Reports exceptions from indexing, the command or reading RC.
                MsgError("Ошибка при Отклонении проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Отклонение проекта справки")

            Finally

                ' Closes the shared connection on every path.
                gConString.Close()

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rejects the project selected in FrmSPR_VAL_OPR through W3_SPR_VAL_OPR_UNAGR_PROJECT and
    ''' refills that window on success.
    ''' </summary>
    Public Sub UnAgrSpr_Val_Opr()
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim DS_UnAgrSpr_Val_Opr As New DataSet
        Dim intRC As Integer
        Dim Res As Integer
        Dim strSQL As String


        ' Confirmation first, with Cancel as the default button.
        Res = MsgBox("Вы действительно хотите отклонить проект справки?", vbOKCancel + vbQuestion + vbDefaultButton2, "Отклонение проекта справки")
        If Res = MsgBoxResult.Ok Then

            Try

                'Отмена принятия проекта справки 
                strSQL = "EXECUTE W3_SPR_VAL_OPR_UNAGR_PROJECT @BANK_ID	= " & gBANK_ID & "," _
                & "@RESIDENT_ID	= " & gCurID.RESIDENT_ID & "," _
                & "@SPR_ID_PROJECT	= " & aSPR_VAL_ID(FrmSPR_VAL_OPR.FCombobox.SelectedIndex) & ", " _
                & "@UPOLNOMB_DOL	= @UpolnombDol, " _
                & "@UPOLNOMB_FIO	= @UpolnombFio, " _
                & "@RC		= NULL "

                ' strSQL already holds the project ID from aSPR_VAL_ID at the combobox
                ' SelectedIndex.
                Davtor = New SqlClient.SqlDataAdapter(strSQL, gConString)
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombDol", gUPOLNOMB_DOL & ""))
                Davtor.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@UpolnombFio", gUPOLNOMB_FIO & ""))
                ' Executes the reject and collects its RC row.
                Davtor.Fill(DS_UnAgrSpr_Val_Opr)

                ' A missing RC row throws and the Catch reports it.
                intRC = DS_UnAgrSpr_Val_Opr.Tables(0).Rows(0).Item("RC")
                Select Case intRC
                    Case 10 'Ошибка при записи в таблицу W3_SPR_VAL_OPR_PROJECT.
                        MsgError("Ошибка при записи в таблицу W3_SPR_VAL_OPR_PROJECT." & Chr(13) & Chr(10), "Отклонение проекта справки")
                    Case 20 'Нельзя отклонить проект.Проект корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 30 'Нельзя отклонить проект.Проект повторно корректируется Клиентом.
                        MsgBox("Нельзя отклонить проект.Проект повторно корректируется Клиентом.", vbInformation, "Отклонение проекта справки")
                    Case 40 'Нельзя отклонить, проект справки принят.
                        MsgBox("Нельзя отклонить, проект справки принят.", vbInformation, "Отклонение проекта справки")
                    Case 50 'Нельзя отклонить, проект уже отклонен.
                        MsgBox("Нельзя отклонить, проект уже отклонен.", vbInformation, "Отклонение проекта справки")
                    Case 0
                        MsgBox("Проект справки отклонен.", vbInformation, "Отклонение проекта справки")
                        ' After success, the list is rebuilt so the new status passes or fails the
                        ' current filter.
                        FillSPR_VAL_OPR(gCurID.RESIDENT_ID)
                End Select

            Catch objException As Exception

                MsgError("Ошибка при Отклонении проекта справки." & Chr(13) & Chr(10) & objException.ToString(), "Отклонение проекта справки")

            Finally

                ' Closes gConString whatever the outcome.
                gConString.Close()

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the FrmSPR_CONFIRM combobox with aSPR_ID and aSPR_ID_PS_ID for the resident in
    ''' gCurID. Only rows that pass the FiltrProject status filter are kept.
    ''' </summary>
    Public Sub FillSPR_CONFIRM_Project(ByVal intNewRESIDENT_ID As Integer)
        Dim Davtor As SqlClient.SqlDataAdapter
        Dim I As Integer

        'проверяет открыта ли форма
        If intStateFrmSPR_CONFIRM = gWinStateNormal Then

            Try
                ' BANK_ID and the current resident go into the command text. The argument of this
                ' method is not used in it.
                Davtor = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_CONFIRM_PROJECT_SELECT_VK  @BANK_ID     = " & gBANK_ID & ", @RESIDENT_ID = " & gCurID.RESIDENT_ID, gConString)

                FrmSPR_CONFIRM.FCombobox.Items.Clear()
                FrmSPR_CONFIRM.DS_CONFIRM.Clear()

                ' Both parallel arrays restart at the spare slot only, so their UBound values stay
                ' equal.
                ReDim aSPR_ID(0)
                ReDim aSPR_ID_PS_ID(0)

                ' Fill is given no table name here. The loop reads the dataset's first table.
                Davtor.Fill(FrmSPR_CONFIRM.DS_CONFIRM)

                For I = 0 To FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows.Count - 1

                    ' Reset per row. Status values outside the selected filter leave it False.
                    FlagAdd = False
                    strStatus = FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("STATUS")

                    ' Same mapping as the other Fill methods: 1 keeps every row, 2 to 7 keep F, S,
                    ' A, N, WF and WS. Other values keep none.
                    Select Case FiltrProject
                        Case 1
                            FlagAdd = True
                        Case 2
                            If "F" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 3
                            If "S" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 4
                            If "A" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 5
                            If "N" = strStatus Then FlagAdd = True Else FlagAdd = False

                        Case 6
                            If "WF" = strStatus Then FlagAdd = True Else FlagAdd = False
                        Case 7
                            If "WS" = strStatus Then FlagAdd = True Else FlagAdd = False
                    End Select

                    If FlagAdd Then
                        ' The item text joins the project number, the insert date as dd.MM.yyyy
                        ' and N_PS. The date value must convert with CDate.
                        FrmSPR_CONFIRM.FCombobox.Items.Add("Проект справки № " & Trim(FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("SPR_ID_PROJECT")) & "  от " & Format(CDate(FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("D_INSERT")), "dd.MM.yyyy") & "  по ПС № " & FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("N_PS"))
                        ' Grows aSPR_ID and writes the new ID just before the spare slot, at the
                        ' index of the item added above.
                        ReDim Preserve aSPR_ID(UBound(aSPR_ID) + 1)
                        aSPR_ID(UBound(aSPR_ID) - 1) = FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("SPR_ID_PROJECT")
                        ' Grows the paired array in the same step, so both arrays keep matching
                        ' indexes for the accept and reject calls.
                        ReDim Preserve aSPR_ID_PS_ID(UBound(aSPR_ID_PS_ID) + 1)
                        aSPR_ID_PS_ID(UBound(aSPR_ID_PS_ID) - 1) = FrmSPR_CONFIRM.DS_CONFIRM.Tables(0).Rows(I).Item("PS_ID")


                    End If

                Next
                'Контроль на комбобоксе
                SPR_CONFIRM_Count = UBound(aSPR_ID)

                ' A UBound above 0 means at least one kept row, so the first item is selected.
                If UBound(aSPR_ID) > 0 Then
                    FrmSPR_CONFIRM.FCombobox.SelectedIndex = 0
                Else
                    ' Empty list: the selection is cleared and the grid is reloaded directly.
                    FrmSPR_CONFIRM.FCombobox.SelectedIndex = -1
                    FrmSPR_CONFIRM.Load_Grid()
                End If

            Catch err As Exception

                ' Any failure in the query or the row loop is reported with the exception text.
                MsgError("Ошибка чтения информации из таблицы SPR_CONFIRM." & Chr(13) & Chr(10) & err.ToString(), "Сообщение об ошибке")

            Finally

                ' Closes gConString after the fill, error or not.
                gConString.Close()

            End Try

        End If

    End Sub


    'Разрешение кнопок ToolBar 
    Public Sub Def_Enabled(ByVal sType As String, ByVal intCount As Integer)

        ' Filter and refresh are enabled whatever the status or count.
        FrmMain.FToolBarFiltr.Enabled = True
        FrmMain.FToolBarRefresh.Enabled = True

        ' With a count of 0 or less, add, edit and delete are all disabled, whatever sType holds.
        If intCount > 0 Then
            Select Case sType

                ' Statuses F and S enable add, edit and delete.
                Case "F"
                    FrmMain.FToolBarAdd.Enabled = True
                    FrmMain.FToolBarEdit.Enabled = True
                    FrmMain.FToolBarDelete.Enabled = True

                ' WF, WS, A, N and any other status disable add, edit and delete.
                Case "WF"
                    FrmMain.FToolBarEdit.Enabled = False
                    FrmMain.FToolBarAdd.Enabled = False
                    FrmMain.FToolBarDelete.Enabled = False

                Case "S"
                    FrmMain.FToolBarAdd.Enabled = True
                    FrmMain.FToolBarEdit.Enabled = True
                    FrmMain.FToolBarDelete.Enabled = True

                Case "WS"
                    FrmMain.FToolBarEdit.Enabled = False
                    FrmMain.FToolBarAdd.Enabled = False
                    FrmMain.FToolBarDelete.Enabled = False

                Case "A"
                    FrmMain.FToolBarEdit.Enabled = False
                    FrmMain.FToolBarAdd.Enabled = False
                    FrmMain.FToolBarDelete.Enabled = False

                Case "N"
                    FrmMain.FToolBarEdit.Enabled = False
                    FrmMain.FToolBarAdd.Enabled = False
                    FrmMain.FToolBarDelete.Enabled = False

                Case Else
                    FrmMain.FToolBarEdit.Enabled = False
                    FrmMain.FToolBarAdd.Enabled = False
                    FrmMain.FToolBarDelete.Enabled = False

            End Select

        Else

            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Clears the resident only. Unlike ChangeResidentInComboBox, the other fields of gCurID keep
    ''' their values.
    ''' </summary>
    Public Sub ResetAllCurID()

        gCurID.RESIDENT_ID = 0

    End Sub


    ''' <summary>
    ''' Searches the current column of the grid in the last active window, forward or backward from
    ''' the current row. On a hit it selects that row and returns True, without wrapping around.
    ''' When strLastMDIForm names none of the three forms, nothing is searched and the result is
    ''' False.
    ''' </summary>
    Public Function FindInCol(ByVal strFindText As String, ByVal blnFindDirection As Boolean, ByVal blnRegistr As Boolean) As Boolean
        Dim strCurText As String
        Dim strFindTextReg As String
        Dim blnFind As Boolean = False
        Dim lngCurIndex As Integer
        Dim N As Integer
        Dim aCurCell As DataGridCell

        ' UCase makes the window name match regardless of case. An unmatched name skips every
        ' branch.
        Select Case UCase(strLastMDIForm)
            Case "FRMSPR_VAL_OPR"

                ' The search column is the column of the grid's current cell.
                aCurCell = FrmSPR_VAL_OPR.FGrid.CurrentCell

                If blnFindDirection Then

                    ' Forward search starts one row past the current row. With current row 3 and a
                    ' grid count of 10, rows 4 to 9 are checked.
                    For N = FrmSPR_VAL_OPR.FGrid.CurrentRowIndex + 1 To SPR_VAL_OPR_GridCount - 1

                        ' Null cells are compared as empty text.
                        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            ' Values IsDate accepts are compared as dd.MM.yyyy text, so typed
                            ' dates must use that form.
                            If IsDate(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                ' Any other value is converted implicitly to String.
                                strCurText = FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        ' Starts each row from the original search text, so the upper-casing below
                        ' never builds up.
                        strFindTextReg = strFindText
                        ' When blnRegistr is False, both strings are upper-cased, which makes the
                        ' binary InStr comparison ignore case.
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        ' InStr gives the 1-based position or 0, and any non-zero value counts as
                        ' True. Searching "AB" in "XXAB" returns 3, a hit.
                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                Else
                    ' Backward search runs from the row above the current row down to row 0.
                    For N = FrmSPR_VAL_OPR.FGrid.CurrentRowIndex - 1 To 0 Step -1

                        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            If IsDate(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                strCurText = FrmSPR_VAL_OPR.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        strFindTextReg = strFindText
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                End If

                ' On a hit, every row from 0 to SPR_VAL_OPR_GridCount - 1 is unselected first, so
                ' only the found row ends up highlighted.
                If blnFind Then
                    FindInCol = True
                    For N = 0 To SPR_VAL_OPR_GridCount - 1
                        FrmSPR_VAL_OPR.FGrid.UnSelect(N)
                    Next

                    ' The current row moves before Select, so the next search starts from the
                    ' found row.
                    FrmSPR_VAL_OPR.FGrid.CurrentRowIndex = lngCurIndex
                    FrmSPR_VAL_OPR.FGrid.Select(lngCurIndex)
                Else
                    ' No hit: the current row is selected again and the position stays as it was.
                    FindInCol = False
                    FrmSPR_VAL_OPR.FGrid.Select(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex)
                End If

            ' Same search for FrmSPR_CONFIRM, bounded by SPR_CONFIRM_GridCount.
            Case "FRMSPR_CONFIRM"

                aCurCell = FrmSPR_CONFIRM.FGrid.CurrentCell

                If blnFindDirection Then
                    ' Forward range: from the row after the current one to SPR_CONFIRM_GridCount -
                    ' 1.
                    For N = FrmSPR_CONFIRM.FGrid.CurrentRowIndex + 1 To SPR_CONFIRM_GridCount - 1
                        If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            If IsDate(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                strCurText = FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        strFindTextReg = strFindText
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        ' Hit test as above: a non-zero InStr position counts as found.
                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                Else
                    For N = FrmSPR_CONFIRM.FGrid.CurrentRowIndex - 1 To 0 Step -1
                        If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            If IsDate(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                strCurText = FrmSPR_CONFIRM.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        strFindTextReg = strFindText
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                End If

                ' On a hit, every row is unselected and the found row becomes current and
                ' selected.
                If blnFind Then
                    FindInCol = True
                    For N = 0 To SPR_CONFIRM_GridCount - 1
                        FrmSPR_CONFIRM.FGrid.UnSelect(N)
                    Next

                    FrmSPR_CONFIRM.FGrid.CurrentRowIndex = lngCurIndex
                    FrmSPR_CONFIRM.FGrid.Select(lngCurIndex)
                Else
                    FindInCol = False
                    FrmSPR_CONFIRM.FGrid.Select(FrmSPR_CONFIRM.FGrid.CurrentRowIndex)
                End If

            ' Same search for FrmSPR_RUB, bounded by SPR_RUB_GridCount.
            Case "FRMSPR_RUB"

                aCurCell = FrmSPR_RUB.FGrid.CurrentCell

                If blnFindDirection Then
                    ' Rows after the current one, up to SPR_RUB_GridCount - 1.
                    For N = FrmSPR_RUB.FGrid.CurrentRowIndex + 1 To SPR_RUB_GridCount - 1
                        If IsDBNull(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            If IsDate(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                strCurText = FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        strFindTextReg = strFindText
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                Else
                    ' Rows before the current one, from CurrentRowIndex - 1 down to 0.
                    For N = FrmSPR_RUB.FGrid.CurrentRowIndex - 1 To 0 Step -1
                        If IsDBNull(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                            strCurText = ""
                        Else
                            If IsDate(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)) Then
                                strCurText = Format(FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber), "dd.MM.yyyy")
                            Else
                                strCurText = FrmSPR_RUB.FGrid.Item(N, aCurCell.ColumnNumber)
                            End If
                        End If

                        strFindTextReg = strFindText
                        If Not blnRegistr Then
                            strCurText = UCase(strCurText)
                            strFindTextReg = UCase(strFindTextReg)
                        End If

                        If InStr(1, strCurText, strFindTextReg, CompareMethod.Binary) Then
                            blnFind = True
                            lngCurIndex = N
                            Exit For
                        End If
                    Next
                End If

                ' A hit clears all selections, then selects and focuses the found row.
                If blnFind Then
                    FindInCol = True
                    For N = 0 To SPR_RUB_GridCount - 1
                        FrmSPR_RUB.FGrid.UnSelect(N)
                    Next

                    FrmSPR_RUB.FGrid.CurrentRowIndex = lngCurIndex
                    FrmSPR_RUB.FGrid.Select(lngCurIndex)
                Else
                    ' No hit: the result is False and the current row is reselected.
                    FindInCol = False
                    FrmSPR_RUB.FGrid.Select(FrmSPR_RUB.FGrid.CurrentRowIndex)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Puts the FrmSPR_CONFIRM combobox on the item whose project ID equals intNewSPR_ID. When no
    ''' ID matches, the selection is left unchanged.
    ''' </summary>
    Public Sub ChangeSPR_CONFIRM_InComboBox(ByVal intNewSPR_ID As Integer)

        Dim Flag As Boolean = False
        Dim I As Integer

        'Поиск NPP
        For I = 0 To UBound(aSPR_ID) - 1
            ' The scan stops at UBound - 1, skipping the spare slot. The first matching index
            ' wins.
            If aSPR_ID(I) = intNewSPR_ID Then
                Flag = True
                Exit For
            End If
        Next
        'Если нашли, то встанем на элемент
        If Flag Then

            FrmSPR_CONFIRM.FCombobox.SelectedIndex = I

        End If

    End Sub
    ''' <summary>
    ''' Finds the FrmSPR_CONFIRM grid row whose first column equals intNewNPP and makes it the
    ''' current, selected row. When no row matches, it falls back to row 0.
    ''' </summary>
    Public Sub ChangeSPR_CONFIRM_InGrid(ByVal intNewNPP As Integer)
        Dim Flag As Boolean
        Dim intPosition As Integer
        Dim i As Integer

        ' Nothing happens unless the confirm window is open.
        If intStateFrmSPR_CONFIRM = gWinStateNormal Then
            Flag = False
            'Поиск NPP
            For i = 0 To SPR_CONFIRM_GridCount - 1
                ' Every row is unselected during the scan, so the earlier selection is gone even
                ' when no row matches.
                FrmSPR_CONFIRM.FGrid.UnSelect(i) 'Снять выделение
                ' Column 0 is converted with CInt and compared. There is no Exit For, so with
                ' duplicates the last matching row wins.
                If CInt(FrmSPR_CONFIRM.FGrid.Item(i, 0)) = intNewNPP Then
                    Flag = True
                    intPosition = i
                End If
            Next

            'Если нашли, то встанем на элемент
            If Flag Then
                ' The current row is set before Select, which moves focus and highlight together.
                FrmSPR_CONFIRM.FGrid.CurrentRowIndex = intPosition
                FrmSPR_CONFIRM.FGrid.Select(intPosition)
            Else
                ' No match and a non-empty grid: row 0 becomes current. An empty grid is left with
                ' nothing selected.
                If SPR_CONFIRM_GridCount > 0 Then
                    FrmSPR_CONFIRM.FGrid.CurrentRowIndex = 0
                    FrmSPR_CONFIRM.FGrid.Select(0)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Disables add, edit and delete on FrmMain. Filter and refresh are left as they are.
    ''' </summary>
    Public Sub ResetEnableBotton()
        'сбрасывает разрешение на добавление, изменение, удаление
        FrmMain.FToolBarEdit.Enabled = False
        FrmMain.FToolBarAdd.Enabled = False
        FrmMain.FToolBarDelete.Enabled = False

    End Sub

    ''' <summary>
    ''' Treats the program as having an MDI child when any of the three project windows is in state
    ''' gWinStateNormal.
    ''' </summary>
    Public Function MDIChildsExist() As Boolean
        'Функция возвращает TRUE, если существует какая-нибудь MDI форма, 
        'иначе возвращает FALSE
        If intStateFrmSPR_VAL_OPR = gWinStateNormal Or intStateFrmSPR_RUB = gWinStateNormal Or intStateFrmSPR_CONFIRM = gWinStateNormal Then
            ' Any one open window is enough. Or evaluates all three tests, which only read fields.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Refresh and filter are enabled in both branches. Add, edit and delete are disabled when no
    ''' project window is open, and otherwise keep their current state.
    ''' </summary>
    Public Sub DefEnabledToolBar()
        'Если ни одного MDI окна не открыто, то запрет работы с toolBar кроме filtr и refresh
        If MDIChildsExist() Then
            ' With a window open, the add, edit and delete buttons are left for Def_Enabled to
            ' set.
            FrmMain.FToolBarRefresh.Enabled = True
            FrmMain.FToolBarFiltr.Enabled = True
        Else
            FrmMain.FToolBarRefresh.Enabled = True
            FrmMain.FToolBarFiltr.Enabled = True
            ' No window open: editing buttons are turned off.
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Refills every open project window, with the window named in strLastMDIForm refilled last.
    ''' For "FRMSPR_RUB" the order is VAL_OPR, CONFIRM, then RUB. The Fill methods read
    ''' gCurID.RESIDENT_ID rather than the argument, so gCurID must be set first.
    ''' </summary>
    Public Sub All_SPR_Refresh(ByVal intNewRESIDENT_ID As Integer)
        ' обновление данных По Клиенты
        Select Case UCase(strLastMDIForm)
            ' VAL_OPR was last active: RUB and CONFIRM are refilled first, VAL_OPR last.
            Case "FRMSPR_VAL_OPR"
                ' The state test here repeats the guard inside FillSPR_RUB.
                If intStateFrmSPR_RUB = gWinStateNormal Then FillSPR_RUB(intNewRESIDENT_ID)
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then FillSPR_CONFIRM_Project(intNewRESIDENT_ID)
                If intStateFrmSPR_VAL_OPR = gWinStateNormal Then FillSPR_VAL_OPR(intNewRESIDENT_ID)

            ' RUB was last active: VAL_OPR and CONFIRM are refilled first, RUB last.
            Case "FRMSPR_RUB"
                If intStateFrmSPR_VAL_OPR = gWinStateNormal Then FillSPR_VAL_OPR(intNewRESIDENT_ID)
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then FillSPR_CONFIRM_Project(intNewRESIDENT_ID)
                If intStateFrmSPR_RUB = gWinStateNormal Then FillSPR_RUB(intNewRESIDENT_ID)

            ' CONFIRM was last active: VAL_OPR and RUB are refilled first, CONFIRM last.
            Case "FRMSPR_CONFIRM"
                If intStateFrmSPR_VAL_OPR = gWinStateNormal Then FillSPR_VAL_OPR(intNewRESIDENT_ID)
                If intStateFrmSPR_RUB = gWinStateNormal Then FillSPR_RUB(intNewRESIDENT_ID)
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then FillSPR_CONFIRM_Project(intNewRESIDENT_ID)

            ' Any other or empty name uses the fixed order VAL_OPR, RUB, CONFIRM.
            Case Else
                If intStateFrmSPR_VAL_OPR = gWinStateNormal Then FillSPR_VAL_OPR(intNewRESIDENT_ID)
                If intStateFrmSPR_RUB = gWinStateNormal Then FillSPR_RUB(intNewRESIDENT_ID)
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then FillSPR_CONFIRM_Project(intNewRESIDENT_ID)
        End Select

    End Sub


End Module
