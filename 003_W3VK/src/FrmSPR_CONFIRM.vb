' Shows, for the current resident and project, a list of certificate drafts in a combo box and the
' lines of the selected draft in a read-only grid, with the draft's status, decision date and
' number in labels. The Load handler copies the form's controls into shared fields so that the
' shared Load_Combobox and Load_Grid can reach them. Load_Combobox reads the draft list into
' DS_CONFIRM and selects the first entry, and Load_Grid then reads that draft's lines, swaps TYPE
' and STATUS codes for readable text and builds the column styles. The flag intStateFrmSPR_CONFIRM
' is set on close, minimize and restore, and decides whether activating or restoring the form
' reloads the data.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataGridTableStyle
Imports W3_VK.Common

Public Class FrmSPR_CONFIRM
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the draft list in table SPR_COMBO. It is cleared and refilled by every Load_Combobox,
    ''' and its row order is the order of the combo box items.
    ''' </summary>
    Public Shared DS_CONFIRM As New DataSet
    ''' <summary>
    ''' These shared control references stay Nothing until the form's Load handler has run, so the
    ''' shared loaders need the form to be loaded first.
    ''' </summary>
    Public Shared FGrid As DataGrid
    Public Shared FCombobox As ComboBox
    Public Shared LStatus As Label
    Public Shared LDateSign As Label
    Public Shared LDateNomerSpr As Label

    ''' <summary>
    ''' Closing is turned into hiding, and the state flag is set to hidden so that the next
    ''' Activated reloads the data.
    ''' </summary>
    Private Sub FrmSPR_CONFIRM_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        intStateFrmSPR_CONFIRM = gWinStateHide ' При следующем открытии формы будет выполнен оператор REFRESH

        SPR_CONFIRM_Count = 0
        ' Cancelling the close keeps the form object alive, so the shared fields set in Load keep
        ' pointing at live controls.
        e.Cancel = True
        Me.Hide()
        DefEnabledToolBar()
    End Sub

    Private Sub FrmSPR_CONFIRM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        intStateFrmSPR_CONFIRM = gWinStateNormal
        ' Every later reload reaches the controls through these shared fields, not through Me.
        FGrid = Me.GridSPR_CONFIRM
        FCombobox = Me.cmbSPR_CONFIRM
        LStatus = Me.lblSTATUS
        LDateSign = Me.lblDATE_SIGN
        LDateNomerSpr = Me.LblNOMER_SPR
        FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
    End Sub

    ''' <summary>
    ''' Reads the drafts for the bank, resident and PS id, fills the combo box and then the grid.
    ''' Load_Grid looks up aSPR_ID and aSPR_ID_PS_ID by the combo index, so those arrays must list
    ''' the drafts in the same order as these items.
    ''' </summary>
    Public Shared Sub Load_Combobox()
        Dim da As SqlDataAdapter
        Dim intMyRow As Integer

        Try
            da = New SqlDataAdapter("W3_SPR_CONFIRM_PROJECT_SELECT_VK " & _
                                " @BANK_ID     = " & gBANK_ID & _
                                ", @RESIDENT_ID = " & gCurID.RESIDENT_ID & _
                                ", @PS_ID       = " & gCurID.PS_ID, gConString)

            FCombobox.Items.Clear()
            ' Without this Clear, Fill would add the new rows to the previous list in SPR_COMBO.
            DS_CONFIRM.Clear()

            da.Fill(DS_CONFIRM, "SPR_COMBO")
            ' Tables(0) is SPR_COMBO, the only table this method puts into DS_CONFIRM.
            SPR_CONFIRM_Count = DS_CONFIRM.Tables(0).Rows.Count
            ' With no drafts, the grid is unbound, and Load_Grid (the list is empty now) blanks the
            ' labels and switches the toolbar off.
            If SPR_CONFIRM_Count = 0 Then
                FGrid.DataMember = Nothing
                FGrid.DataSource = Nothing
                Load_Grid()
                Exit Sub
            End If

            For intMyRow = 0 To DS_CONFIRM.Tables(0).Rows.Count - 1
                ' The id is trimmed, so a stored " 17 " shows as "Справка № 17", followed by the
                ' insert date as dd.MM.yyyy.
                FCombobox.Items.Add("Справка № " & Trim(DS_CONFIRM.Tables(0).Rows(intMyRow).Item("SPR_ID_PROJECT")) & _
                                   "  от " & Format(CDate(DS_CONFIRM.Tables(0).Rows(intMyRow).Item("D_INSERT")), "dd.MM.yyyy"))
            Next

            ' After Items.Clear the index is -1, so setting it to 0 raises SelectedIndexChanged,
            ' and Load_Grid runs from that handler as well as from the call below.
            FCombobox.SelectedIndex = 0
            Load_Grid()

        Catch eF2 As Exception
            MsgError("Ошибка чтения информации из таблицы SPR_CONFIRM." & Chr(13) & Chr(10) & eF2.ToString, "Сообщение об ошибке")
        Finally
            ' Finally also runs on the early Exit Sub in the empty-list branch, so the shared
            ' connection is closed on every path.
            gConString.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with the lines of the draft selected in the combo box, sets the three labels
    ''' from the last line and passes the last status code and the line count to Def_Enabled.
    ''' </summary>
    Public Shared Sub Load_Grid()
        Dim da As SqlDataAdapter
        Dim ds As New DataSet
        Dim mydr As DataRow
        Dim strTYPE As String


        'Проверяем наличие справок на текущий проект. Если нет, то сбрасываем статус и дату подписания на пустые значения.
        LStatus.Text = ""
        LDateSign.Text = ""
        LDateNomerSpr.Text = ""

        ' An empty combo text means no draft is selected. This exit comes before the Try, so
        ' Def_Enabled in the Finally is not reached, and the toolbar is switched off here instead.
        If Len(FCombobox.Text.Trim) = 0 Then
            FGrid.DataMember = Nothing
            FGrid.DataSource = Nothing
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            Exit Sub
        End If

        Try
            ' The selected combo index picks the draft id and PS id from the two arrays, which
            ' must line up with the combo items.
            da = New SqlDataAdapter _
                ("EXECUTE W3_SPR_CONFIRM_PROJECT_SEL_BY_ID_VK  @BANK_ID         = " & gBANK_ID & _
                                                  ", @RESIDENT_ID     = " & gCurID.RESIDENT_ID & _
                                                  ", @SPR_ID_PROJECT  = " & aSPR_ID(FCombobox.SelectedIndex) & _
                                                  ", @PS_ID           = " & aSPR_ID_PS_ID(FCombobox.SelectedIndex), gConString)

                da.Fill(ds, "SPR")

                ' Old styles are dropped before rebinding. The new style is added at the end, once
                ' its columns are built.
                FGrid.TableStyles.Clear()
                FGrid.DataSource = ds
                FGrid.DataMember = "SPR"

                '-- Описание грида
                Dim myGridTableStyle As New DataGridTableStyle

                myGridTableStyle.AllowSorting = True
                myGridTableStyle.ReadOnly = True
                myGridTableStyle.ColumnHeadersVisible = False
                myGridTableStyle.MappingName = "SPR"
                myGridTableStyle.RowHeadersVisible = True
                myGridTableStyle.AlternatingBackColor = Color.LightGray

                ' The line count is kept in a shared variable because the status bar handler and
                ' Activated read it later.
                SPR_CONFIRM_GridCount = ds.Tables(0).Rows.Count

                ' With 5 lines and the current cell on the first row, the panel reads "1 / 5".
                ' With no lines it reads "0 / 0".
                FrmMain.FStatusBarPanel1.Text = IIf(SPR_CONFIRM_GridCount = 0, "0", CStr(FGrid.CurrentCell.RowNumber + 1)) & " / " & SPR_CONFIRM_GridCount.ToString()

                Dim intMyCol As Integer, intMyRow As Integer

                ' The codes are overwritten in the DataTable itself, so the grid shows the text.
                ' For example "3" becomes "3 - Услуги резидента". Any code other than 1 to 4 is
                ' left as it is.
                For intMyRow = 0 To ds.Tables(0).Rows.Count - 1

                    mydr = ds.Tables(0).Rows(intMyRow)

                    If Not IsDBNull(mydr.Item("TYPE")) Then
                        strTYPE = mydr.Item("TYPE")
                        Select Case strTYPE
                            Case "1"
                                mydr.Item("TYPE") = "1 - Экспорт"
                            Case "2"
                                mydr.Item("TYPE") = "2 - Импорт"
                            Case "3"
                                mydr.Item("TYPE") = "3 - Услуги резидента"
                            Case "4"
                                mydr.Item("TYPE") = "4 - Услуги нерезидента"
                        End Select
                    End If
                Next

                ' The STATUS codes are replaced the same way. strTYPE ends up holding the raw code
                ' of the last line whose STATUS is not null, and that code goes to Def_Enabled.
                For intMyRow = 0 To ds.Tables(0).Rows.Count - 1
                    mydr = ds.Tables(0).Rows(intMyRow)
                    If Not IsDBNull(mydr.Item("STATUS")) Then
                        strTYPE = mydr.Item("STATUS")
                        Select Case strTYPE
                            Case "F"
                                mydr.Item("STATUS") = "Первичный"
                            Case "WF"
                                mydr.Item("STATUS") = "В работе (первичный)"
                            Case "S"
                                mydr.Item("STATUS") = "Повторный"
                            Case "WS"
                                mydr.Item("STATUS") = "В работе (повторный)"
                            Case "A"
                                mydr.Item("STATUS") = "Принят"
                            Case "N"
                                mydr.Item("STATUS") = "Отклонен"
                        End Select
                    End If
                Next

                If SPR_CONFIRM_GridCount > 0 Then
                    'Определяем последнюю строку из DataSet'а и устанавливаем наименование документа в заголовок справки
                    LStatus.Text = mydr.Item("STATUS")
                    If IsDBNull(mydr.Item("UPOLNOMB_DATE")) Then
                        LDateSign.Text = ""
                    Else
                        LDateSign.Text = mydr.Item("UPOLNOMB_DATE")
                    End If
                    'Формируем строку номера справки. ВНИМАНИЕ: Данные должны быть заполнены сразу при создании справки, но в таблице попадаются NULLы, которые не нужно пускать в строку
                    If (Not IsDBNull(mydr.Item("SPR_ID"))) And (Not IsDBNull(mydr.Item("D_PRED"))) Then
                        ' This produces, for example, "№ 12 от " followed by the D_PRED date as
                        ' dd.MM.yyyy.
                        LDateNomerSpr.Text = "№ " & mydr.Item("SPR_ID") & " от " & Format(mydr.Item("D_PRED"), "dd.MM.yyyy")
                    Else
                        LDateNomerSpr.Text = ""
                    End If

                End If

                '-- Формируем заголовки столбцов
                For intMyCol = 0 To ds.Tables(0).Columns.Count - 1
                    ' MyCol is typed Object, so width, format and the other properties are
                    ' resolved late-bound at run time. Columns whose names are not listed below
                    ' get no column style, so the grid does not show them.
                    Dim MyCol As Object = New DataGridTextBoxColumn
                    MyCol.ReadOnly = True
                    MyCol.NullText = ""
                    MyCol.Alignment = HorizontalAlignment.Left
                    Select Case Trim(ds.Tables(0).Columns(intMyCol).ColumnName)
                        Case "NPP"
                            MyCol.HeaderText = "№ п/п"
                            MyCol.MappingName = "NPP"
                            MyCol.width = 40
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "D_DOC"
                            MyCol.HeaderText = "Дата"
                            MyCol.MappingName = "D_DOC"
                            MyCol.width = 100
                            MyCol.format = "dd.MM.yyyy"
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "KODD"
                            MyCol.HeaderText = "Код вида документа"
                            MyCol.MappingName = "KODD"
                            MyCol.width = 100
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "N_GTD"
                            MyCol.HeaderText = "Номер таможенной декларации"
                            MyCol.MappingName = "N_GTD"
                            MyCol.width = 170
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "VALP"
                            MyCol.HeaderText = "Валюта документа"
                            MyCol.MappingName = "VALP"
                            MyCol.width = 100
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "SUMP"
                            MyCol.HeaderText = "Сумма документа"
                            MyCol.MappingName = "SUMP"
                            MyCol.width = 150
                            MyCol.Alignment = HorizontalAlignment.Right
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "SUMK"
                            MyCol.HeaderText = "Сумма в валюте цены"
                            MyCol.MappingName = "SUMK"
                            MyCol.width = 150
                            MyCol.Alignment = HorizontalAlignment.Right
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "KOR"
                            MyCol.HeaderText = "Признак корректировки записи"
                            MyCol.MappingName = "KOR"
                            MyCol.width = 30
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "VALK"
                            MyCol.HeaderText = "Код валюты цены"
                            MyCol.MappingName = "VALK"
                            MyCol.width = 100
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "TYPE"
                            MyCol.HeaderText = "Детализация смешанного контракта"
                            MyCol.MappingName = "TYPE"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "PRIM_OPER"
                            MyCol.HeaderText = "Примечание операциониста"
                            MyCol.MappingName = "PRIM_OPER"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "PRIM_CLIENT"
                            MyCol.HeaderText = "Примечание клиента"
                            MyCol.MappingName = "PRIM_CLIENT"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "STATUS"
                            MyCol.HeaderText = "Статус документа"
                            MyCol.MappingName = "STATUS"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "UPOLNOMB_DOL"
                            MyCol.HeaderText = "Должность уполномоченного лица"
                            MyCol.MappingName = "UPOLNOMB_DOL"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "UPOLNOMB_FIO"
                            MyCol.HeaderText = "ФИО уполномоченного лица"
                            MyCol.MappingName = "UPOLNOMB_FIO"
                            MyCol.width = 200
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                        Case "UPOLNOMB_DATE"
                            MyCol.HeaderText = "Дата принятия решения"
                            MyCol.MappingName = "UPOLNOMB_DATE"
                            MyCol.width = 100
                            MyCol.format = "dd.MM.yyyy"
                            MyCol.Alignment = HorizontalAlignment.Center
                            myGridTableStyle.GridColumnStyles.Add(MyCol)

                    End Select

                Next
                ' The style is added only after all column styles are in place. Its MappingName
                ' "SPR" matches the DataMember set above.
                FGrid.TableStyles.Clear()
                FGrid.TableStyles.Add(myGridTableStyle)

        Catch eF2 As Exception
            MsgError("Ошибка чтения информации из таблицы SPR_CONFIRM." & Chr(13) & Chr(10) & eF2.ToString, "Сообщение об ошибке")
        Finally
            gConString.Close()
            ' Runs even after an error. strTYPE is Nothing if no line had a STATUS or if the
            ' failure came before the loops.
            Def_Enabled(strTYPE, SPR_CONFIRM_GridCount)
        End Try
    End Sub

    ''' <summary>
    ''' Each new selection in the combo box reloads the grid for that draft.
    ''' </summary>
    Private Sub cmbSPR_CONFIRM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSPR_CONFIRM.SelectedIndexChanged
        Load_Grid()
    End Sub

    Private Sub FrmSPR_CONFIRM_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The form's Tag is recorded as the last active MDI form.
        strLastMDIForm = Tag

        ' The data is reloaded only when the form comes back after being hidden by Closing, not on
        ' every activation.
        If intStateFrmSPR_CONFIRM = gWinStateHide Then
            intStateFrmSPR_CONFIRM = gWinStateNormal
            FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
        End If

        FrmMain.FToolBarFiltr.Enabled = True
        FrmMain.FToolBarRefresh.Enabled = True
        ' A draft without lines leaves the grid with no row to read.
        If FCombobox.Items.Count > 0 AndAlso SPR_CONFIRM_GridCount > 0 Then
            ' Column 12 of the current row is compared, upper-cased, with the labels Load_Grid
            ' writes for codes F and S. Add, edit and delete are enabled only for these two
            ' statuses.
            If UCase(Trim(FGrid.Item(FGrid.CurrentRowIndex, 12))) = "ПЕРВИЧНЫЙ" Or UCase(Trim(FGrid.Item(FGrid.CurrentRowIndex, 12))) = "ПОВТОРНЫЙ" Then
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
    ''' Shadows Control.Refresh, so calling Refresh on this form reloads the draft list and grid
    ''' instead of repainting.
    ''' </summary>
    Public Shadows Sub Refresh()
        Load_Combobox()
    End Sub

    Private Sub GridSPR_CONFIRM_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_CONFIRM.CurrentCellChanged
        ' Clicking the third row of 5 lines shows "3 / 5".
        FrmMain.FStatusBarPanel1.Text = FGrid.CurrentCell.RowNumber + 1 & " / " & SPR_CONFIRM_GridCount.ToString()
    End Sub

    Private Sub FrmSPR_CONFIRM_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Minimizing marks the state and switches off the toolbar buttons that act on this form.
        If Me.WindowState = FormWindowState.Minimized Then
            intStateFrmSPR_CONFIRM = gWinStateMin
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            FrmMain.FToolBarPrint.Enabled = False
            FrmMain.FToolBarView.Enabled = False
            FrmMain.FToolBarFind.Enabled = False
        End If
        ' The Min check limits this to a restore from minimized. Ordinary resizes in the normal
        ' state do not re-enable the buttons or reload the data.
        If WindowState = FormWindowState.Normal And intStateFrmSPR_CONFIRM = gWinStateMin Then
            intStateFrmSPR_CONFIRM = gWinStateNormal
            FrmMain.FToolBarAdd.Enabled = True
            FrmMain.FToolBarEdit.Enabled = True
            FrmMain.FToolBarDelete.Enabled = True
            FrmMain.FToolBarPrint.Enabled = True
            FrmMain.FToolBarView.Enabled = True
            FrmMain.FToolBarFind.Enabled = True
            FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
        End If
    End Sub

    'Двойной щелчок на записи --------------------------------------------------------------------
    Private Sub GridSPR_CONFIRM_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_CONFIRM.DoubleClick
    End Sub
    ''' <summary>
    ''' Losing focus resets the toolbar buttons through ResetEnableBotton.
    ''' </summary>
    Private Sub FrmSPR_CONFIRM_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ResetEnableBotton()
    End Sub
End Class
