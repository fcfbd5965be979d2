' Lists a bank client's reference documents in a combo box and shows the lines of the selected one
' in a read-only grid, with its status, decision date and number in labels. Load stores the
' designer controls in shared fields so that the shared routines can reach them. Load_Combobox
' fills DS_RUB and the combo and then calls Load_Grid. Load_Grid queries the selected document,
' turns status codes into text, fills the labels, builds the column styles and hands the status to
' Def_Enabled. Closing only hides the form, and Activated or a restore from minimized calls
' FillSPR_RUB for the current client again.
Partial Public Class FrmSPR_RUB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared dataset behind the combo entries. Load_Combobox clears it before each fill, so the
    ''' rows always belong to the last query.
    ''' </summary>
    Public Shared DS_RUB As New DataSet

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FrmSPR_RUB_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Marking the form as hidden makes the next Activated reload it through FillSPR_RUB.
        intStateFrmSPR_RUB = gWinStateHide
        SPR_RUB_Count = 0
        ' Cancelling the close and hiding keeps this instance and its shared control references
        ' alive for the next time it is shown.
        e.Cancel = True
        Hide()
        DefEnabledToolBar()
    End Sub
    ''' <summary>
    ''' Shared copies of the form's controls, set only in Load when a client is chosen; until then
    ''' they stay Nothing, and the shared routines would fail on them.
    ''' </summary>
    Public Shared FGrid As DataGrid
    Public Shared FCombobox As ComboBox
    Public Shared LStatus As Label
    Public Shared LDateSign As Label
    Public Shared LDateNomerSpr As Label

    Private Sub FrmSPR_RUB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A zero RESIDENT_ID means no client is chosen: the user sees "bank client not selected"
        ' and the shared fields are left unset.
        If gCurID.RESIDENT_ID <> 0 Then
            intStateFrmSPR_RUB = gWinStateNormal
            FGrid = GridSPR_RUB
            FCombobox = cmbSPR_RUB
            LStatus = lblSTATUS
            LDateSign = lblDATE_SIGN
            LDateNomerSpr = LblNOMER_SPR

            FillSPR_RUB(gCurID.RESIDENT_ID)
        Else
            MsgBox("Клиент банка не выбран.", MsgBoxStyle.Information)
        End If
    End Sub
    Public Shared Sub Load_Combobox()
        Try
            ' The EXECUTE text maps each procedure parameter to a command parameter of the same
            ' name, filled from the global bank id and the current client.
            Dim da As New SqlClient.SqlDataAdapter("EXECUTE SPR_RUB_SELECT " & _
                                                    " @BANK_ID     = @BANK_ID" & _
                                                 ", @RESIDENT_ID = @RESIDENT_ID", _
                                                    gConString)
            da.SelectCommand.Parameters.Add("@BANK_ID", SqlDbType.Int).Value = gBANK_ID
            da.SelectCommand.Parameters.Add("@RESIDENT_ID", SqlDbType.Int).Value = gCurID.RESIDENT_ID
            Dim i As Integer
            FCombobox.Items.Clear()
            ' Clear empties the rows but keeps the table, so Fill appends into a fresh "SPR_RUB"
            ' table. The code reads it as Tables(0).
            DS_RUB.Clear()
            da.Fill(DS_RUB, "SPR_RUB")

            ' SPR_RUB_Count also decides in the context menu whether MnuToOPLATA is enabled, and
            ' closing the form resets it to 0.
            SPR_RUB_Count = DS_RUB.Tables(0).Rows.Count

            If SPR_RUB_Count = 0 Then
                FGrid.DataMember = Nothing
                FGrid.DataSource = Nothing
            Else
                For i = 0 To DS_RUB.Tables(0).Rows.Count - 1
                    ' Each entry reads like "Справка № 12  от 05.03.2020  счет № …". A null D_PRED
                    ' fails the Date conversion and ends in the Catch message.
                    FCombobox.Items.Add("Справка № " & Trim(DS_RUB.Tables(0).Rows(i).Item("SPR_ID")) _
                                          & "  от " & Format(CType(DS_RUB.Tables(0).Rows(i).Item("D_PRED"), Date), "dd.MM.yyyy") _
                                          & "  счет № " & Trim(DS_RUB.Tables(0).Rows(i).Item("N_SCHET")))
                Next
                ' Selecting the first entry raises SelectedIndexChanged on the form's combo, and
                ' its handler also calls Load_Grid.
                FCombobox.SelectedIndex = 0
                Load_Grid()
            End If
        Catch eR As Exception
            MsgError("Ошибка чтения информации из таблицы SPR_RUB." + vbCrLf + eR.ToString, "Сообщение об ошибке")
            Exit Sub
        Finally
            ' The Finally block closes the shared connection whether the fill succeeded or not.
            gConString.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with the lines of the document selected in the combo. It then sets the three
    ''' labels from those lines and sets the toolbar through Def_Enabled.
    ''' </summary>
    Public Shared Sub Load_Grid()
        Dim gstyle As DataGridTableStyle
        Dim intCountCheck As Integer
        Dim DR As DataRow
        Dim STATUS As String
        Dim col As Object
        Dim SPR_RUB_DS As New DataSet

        ' The labels are blanked first, so an empty result or an error leaves no text from the
        ' previously selected document.
        LStatus.Text = ""
        LDateSign.Text = ""
        LDateNomerSpr.Text = ""

        '----------------------- если пустая строка из списка документов ------------------------------
        If Len(FCombobox.Text.Trim) = 0 Then
            FGrid.DataMember = Nothing
            FGrid.DataSource = Nothing
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            Exit Sub
        End If
        Try
            Dim da As New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_RUB_PROJECT_SEL_BY_ID_VK " & _
                                                       " @BANK_ID     = @BANK_ID" & _
                                                     ", @RESIDENT_ID = @RESIDENT_ID" & _
                                                    ", @SPR_ID_PROJECT = @SPR_ID_PROJECT" _
                                                        , gConString)
            da.SelectCommand.Parameters.Add("@BANK_ID", SqlDbType.Int).Value = gBANK_ID
            da.SelectCommand.Parameters.Add("@RESIDENT_ID", SqlDbType.Int).Value = gCurID.RESIDENT_ID
            ' The document id is looked up in aSPR_RUB_ID by the combo's position, so that array
            ' has to line up item for item with the combo entries.
            da.SelectCommand.Parameters.Add("@SPR_ID_PROJECT", SqlDbType.Int).Value = aSPR_RUB_ID(FCombobox.SelectedIndex)
            da.Fill(SPR_RUB_DS, "SPR")
            FGrid.TableStyles.Clear()
            FGrid.DataSource = SPR_RUB_DS
            FGrid.DataMember = "SPR"
            gstyle = New DataGridTableStyle()
            gstyle.AllowSorting = True
            gstyle.ReadOnly = True
            gstyle.ColumnHeadersVisible = False
            gstyle.MappingName = "SPR"
            gstyle.RowHeadersVisible = True
            gstyle.AlternatingBackColor = Color.LightGray
            ' SPR_RUB_GridCount is read later by Activated and by the CurrentCellChanged handler
            ' for the status bar.
            SPR_RUB_GridCount = SPR_RUB_DS.Tables(0).Rows.Count
            ' The status bar shows "current row / total", for example "1 / 4" right after binding
            ' four lines.
            FrmMain.FStatusBarPanel1.Text = IIf(SPR_RUB_GridCount = 0, "0", CStr(FGrid.CurrentCell.RowNumber + 1)) & " / " & SPR_RUB_GridCount.ToString

            ''''''''Отображение статусов по текстово ''''''''
            For intCountCheck = 0 To SPR_RUB_DS.Tables(0).Rows.Count - 1
                DR = SPR_RUB_DS.Tables(0).Rows(intCountCheck)

                If Not IsDBNull(DR.Item("STATUS")) Then
                    STATUS = CType(DR.Item("STATUS"), String)

                    Select Case STATUS
                        Case "F"
                            DR.Item("STATUS") = "Первичный"
                        Case "WF"
                            DR.Item("STATUS") = "В работе (первичный)"
                        Case "S"
                            DR.Item("STATUS") = "Повторный"
                        Case "WS"
                            DR.Item("STATUS") = "В работе (повторный)"
                        Case "A"
                            DR.Item("STATUS") = "Принят"
                        Case "N"
                            DR.Item("STATUS") = "Отклонен"
                    End Select
                End If
            Next

            '''''''сведения по справке в полях формы '''''''''
            If SPR_RUB_GridCount > 0 Then
                ' After the loop, DR is the last row, so the labels describe the last line. With
                ' three lines they show row 2, and the status is already the translated text.
                LStatus.Text = DR.Item("STATUS")
                If IsDBNull(DR.Item("UPOLNOMB_DATE")) Then
                    LDateSign.Text = ""
                Else
                    LDateSign.Text = DR.Item("UPOLNOMB_DATE")
                End If
                ' Number and date are shown only together. If either is null, the label stays
                ' empty.
                If Not IsDBNull(DR.Item("SPR_ID")) And Not IsDBNull(DR.Item("D_PRED")) Then
                    LDateNomerSpr.Text = "№ " + CType(DR.Item("SPR_ID"), String) _
                                            + " от " _
                                            + Format(DR.Item("D_PRED"), "dd.MM.yyyy")
                Else
                    LDateNomerSpr.Text = ""
                End If
            End If
            ' Only columns named in the Select Case get a style. Because the table style carries
            ' explicit column styles, any other result column is not displayed, and the styled
            ' ones appear in result-set order.
            For intCountCheck = 0 To SPR_RUB_DS.Tables(0).Columns.Count - 1
                ' col is Object, so its properties such as width and format are resolved at run
                ' time by late binding.
                col = New DataGridTextBoxColumn
                col.ReadOnly = True
                col.NullText = ""
                col.Alignment = HorizontalAlignment.Left
                Select Case Trim(SPR_RUB_DS.Tables(0).Columns(intCountCheck).ColumnName)
                    Case "NPP"
                        col.HeaderText = "№ п/п"
                        col.MappingName = "NPP"
                        col.width = 40
                        gstyle.GridColumnStyles.Add(col)
                    Case "D_ZACH"
                        col.HeaderText = "Дата зачисления"
                        col.MappingName = "D_ZACH"
                        col.width = 150
                        col.format = "dd.MM.yyyy"
                        col.Alignment = HorizontalAlignment.Center
                        gstyle.GridColumnStyles.Add(col)
                    Case "KODOP"
                        col.HeaderText = "Код вида валютной операции"
                        col.MappingName = "KODOP"
                        col.width = 100
                        col.Alignment = HorizontalAlignment.Center
                        gstyle.GridColumnStyles.Add(col)
                    Case "SUM_RUB"
                        col.HeaderText = "Сумма платежа в рублях"
                        col.MappingName = "SUM_RUB"
                        col.width = 250
                        col.Alignment = HorizontalAlignment.Right
                        gstyle.GridColumnStyles.Add(col)
                    Case "VALK"
                        col.HeaderText = "Код валюты цены"
                        col.MappingName = "VALK"
                        col.width = 100
                        col.Alignment = HorizontalAlignment.Center
                        gstyle.GridColumnStyles.Add(col)
                    Case "SUM_VALK"
                        col.HeaderText = "Сумма в валюте цены"
                        col.MappingName = "SUM_VALK"
                        col.width = 200
                        col.Alignment = HorizontalAlignment.Right
                        gstyle.GridColumnStyles.Add(col)
                    Case "N_PS"
                        col.HeaderText = "Номер Паспорта сделки"
                        col.MappingName = "N_PS"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)
                    Case "PRIM_OPER"
                        col.HeaderText = "Примечание Операциониста"
                        col.MappingName = "PRIM_OPER"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)
                    Case "PRIM_CLIENT"
                        col.HeaderText = "Примечание Клиента"
                        col.MappingName = "PRIM_CLIENT"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)

                    Case "D_EDIT"
                        col.HeaderText = "Дата коррекции"
                        col.MappingName = "D_EDIT"
                        col.width = 150
                        col.format = "dd.MM.yyyy"
                        col.Alignment = HorizontalAlignment.Center
                        gstyle.GridColumnStyles.Add(col)
                    Case "STATUS"

                        col.HeaderText = "Статус документа"
                        col.MappingName = "STATUS"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)

                    Case "UPOLNOMB_DOL"
                        col.HeaderText = "Должность отв. лица"
                        col.MappingName = "UPOLNOMB_DOL"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)

                    Case "UPOLNOMB_FIO"
                        col.HeaderText = "Фамилия,инициалы отв. лица"
                        col.MappingName = "UPOLNOMB_FIO"
                        col.width = 200
                        gstyle.GridColumnStyles.Add(col)

                    Case "UPOLNOMB_DATE"
                        col.HeaderText = "Дата принятия решения"
                        col.MappingName = "UPOLNOMB_DATE"
                        col.width = 150
                        col.format = "dd.MM.yyyy"
                        col.Alignment = HorizontalAlignment.Center
                        gstyle.GridColumnStyles.Add(col)
                End Select
            Next intCountCheck
            ' The style is added only after all columns are styled, and the earlier Clear ensures
            ' just this one style maps "SPR".
            FGrid.TableStyles.Clear()
            FGrid.TableStyles.Add(gstyle)
        Catch eR As Exception
            MsgError("Ошибка чтения информации из таблицы SPR_RUB." + vbCrLf + eR.ToString, "Сообщение об ошибке")
            Exit Sub
        Finally
            gConString.Close()
            ' Runs after success or error alike. It gets the raw code of the last non-null status,
            ' or Nothing when there were no lines.
            Def_Enabled(STATUS, SPR_RUB_GridCount)
        End Try
    End Sub

    Private Sub cmbSPR_RUB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSPR_RUB.SelectedIndexChanged
        Load_Grid()
    End Sub

    Private Sub FrmSPR_RUB_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Records this form's Tag as the last active MDI form.
        strLastMDIForm = Tag
        If intStateFrmSPR_RUB = gWinStateHide Then
            intStateFrmSPR_RUB = gWinStateNormal
            FillSPR_RUB(gCurID.RESIDENT_ID)
        End If
        FrmMain.FToolBarFiltr.Enabled = True
        FrmMain.FToolBarRefresh.Enabled = True

        ' Without a client chosen, Load left the shared references unset; a draft without lines
        ' leaves the grid with no row to read.
        If FCombobox IsNot Nothing AndAlso FCombobox.Items.Count > 0 AndAlso SPR_RUB_GridCount > 0 Then
            ' Column 10 of the current row is compared with the upper-cased texts that Load_Grid
            ' writes for codes F and S. Only first and repeat documents enable add, edit and
            ' delete.
            If (UCase(Trim(FGrid.Item(FGrid.CurrentRowIndex, 10))) = "ПЕРВИЧНЫЙ") Or _
               (UCase(Trim(FGrid.Item(FGrid.CurrentRowIndex, 10))) = "ПОВТОРНЫЙ") Then
                FrmMain.FToolBarAdd.Enabled = True
                FrmMain.FToolBarEdit.Enabled = True
                FrmMain.FToolBarDelete.Enabled = True
            Else
                FrmMain.FToolBarEdit.Enabled = False
                FrmMain.FToolBarAdd.Enabled = False
                FrmMain.FToolBarDelete.Enabled = False
            End If
        Else
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' With an empty override, calling Refresh on this form does not invalidate or repaint it.
    ''' </summary>
    Public Overrides Sub Refresh()

    End Sub

    Private Sub GridSPR_RUB_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_RUB.CurrentCellChanged
        ' Updates "row / total" whenever the current cell moves. For example, moving to the third
        ' of five lines gives "3 / 5".
        FrmMain.FStatusBarPanel1.Text = CStr(FGrid.CurrentCell.RowNumber + 1) + " / " + SPR_RUB_GridCount.ToString
    End Sub

    Private Sub FrmSPR_RUB_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Minimizing turns off the seven toolbar buttons this form drives and records the
        ' minimized state.
        If Me.WindowState = FormWindowState.Minimized Then
            intStateFrmSPR_RUB = gWinStateMin
            'отключаем все кнопки 
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            FrmMain.FToolBarPrint.Enabled = False
            FrmMain.FToolBarView.Enabled = False
            FrmMain.FToolBarFind.Enabled = False
            FrmMain.FToolBarPerenos.Enabled = False
        End If
        ' Only a restore out of the minimized state turns the buttons back on and reloads the
        ' data. A plain resize of a normal window does nothing here.
        If Me.WindowState = FormWindowState.Normal And intStateFrmSPR_RUB = gWinStateMin Then
            intStateFrmSPR_RUB = gWinStateNormal
            FrmMain.FToolBarAdd.Enabled = True
            FrmMain.FToolBarEdit.Enabled = True
            FrmMain.FToolBarDelete.Enabled = True
            FrmMain.FToolBarPrint.Enabled = True
            FrmMain.FToolBarView.Enabled = True
            FrmMain.FToolBarFind.Enabled = True
            FrmMain.FToolBarPerenos.Enabled = True
            FillSPR_RUB(gCurID.RESIDENT_ID)
        End If
    End Sub

    Private Sub GridSPR_RUB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_RUB.DoubleClick
    End Sub

    Private Sub MnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAdd.Click
        ' RUB_DEL = 0 opens the detail dialog for adding. The dialog is modal, so this handler
        ' returns only after it closes.
        RUB_DEL = 0
        Dim frmRub As New FrmSPR_RUBD
        frmRub.ShowDialog()
    End Sub

    Private Sub MnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEdit.Click
        ' Editing uses the same dialog as adding. Here the two add flags are also zeroed, which is
        ' the only difference from MnuAdd in this handler.
        RUB_DEL = 0
        SPR_RUB_ADD = 0
        SPR_OPR_ADD = 0
        Dim frmRub As New FrmSPR_RUBD
        frmRub.ShowDialog()
    End Sub

    Private Sub MnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDel.Click
        ' RUB_DEL = -1 opens the same detail dialog for deletion.
        RUB_DEL = -1
        Dim frmRub As New FrmSPR_RUBD
        frmRub.ShowDialog()
    End Sub

    Private Sub MnuToOPLATA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuToOPLATA.Click
        ' Only sets the shared OplataAdd flag. No form is opened here.
        OplataAdd = -1
    End Sub

    Private Sub CntMnuSPR_RUB_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntMnuSPR_RUB.Popup
        ' The add, edit and delete menu items copy the enabled state of the matching main toolbar
        ' buttons, so the two stay in step.
        If FrmMain.FToolBarAdd.Enabled = True Then
            MnuAdd.Enabled = True
        Else
            MnuAdd.Enabled = False
        End If

        If FrmMain.FToolBarEdit.Enabled = True Then
            MnuEdit.Enabled = True
        Else
            MnuEdit.Enabled = False
        End If

        If FrmMain.FToolBarDelete.Enabled = True Then
            MnuDel.Enabled = True
        Else
            MnuDel.Enabled = False
        End If

        ' Transfer is offered only when Load_Combobox found at least one document for the client.
        If SPR_RUB_Count > 0 Then
            MnuToOPLATA.Enabled = True
        Else
            MnuToOPLATA.Enabled = False
        End If

    End Sub

    Private Sub GridSPR_RUB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridSPR_RUB.MouseDown
    End Sub

    Private Sub FrmSPR_RUB_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Leaving the form hands the main toolbar over to ResetEnableBotton.
        ResetEnableBotton()
    End Sub
End Class
