' Shows, for the project picked in the combo box, the list of currency-operation records returned
' by a stored procedure, with status codes turned into readable text. The form copies its grid,
' combo box and labels into shared fields on Load, so the shared Load_Grid can fill them whenever
' the selection changes. Closing only hides the form, and a later Activated or
' restore-from-minimize refills it through FillSPR_VAL_OPR. Toolbar and context-menu buttons are
' switched on or off from the form's window state, the row count and the status of the current
' row.
Imports System.Data.SqlClient

Public Class FrmSPR_VAL_OPR

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' These are shared so that the shared Load_Grid can reach this form's controls without an
    ''' instance; they stay Nothing until the Load handler assigns them, so calling Load_Grid before
    ''' the form loads fails on them.
    ''' </summary>
    Public Shared DS_SPR As New DataSet
    Public Shared FGrid As DataGrid
    Public Shared FCombobox As ComboBox
    Public Shared LStatus, LDateSign, LDateNomerSpr As Label

    Private Sub FrmSPR_VAL_OPR_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close and hiding keeps the same form instance alive; the hidden state is
        ' what makes Activated refill the data when the form is shown again.
        intStateFrmSPR_VAL_OPR = gWinStateHide
        SPR_VAL_OPR_Count = 0
        e.Cancel = True
        Me.Hide()
        Call DefEnabledToolBar()
    End Sub

    Private Sub FrmSPR_VAL_OPR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        intStateFrmSPR_VAL_OPR = gWinStateNormal
        ' The controls must be stored before FillSPR_VAL_OPR runs, because a combo-box selection
        ' change it may cause calls Load_Grid, which works only through these shared fields.
        FGrid = Me.GridSPR_VAL_OPR
        FCombobox = Me.cmbSPR_VAL_OPR
        LStatus = Me.lblSTATUS
        LDateSign = Me.lblDATE_SIGN
        LDateNomerSpr = Me.LblNOMER_SPR
        FillSPR_VAL_OPR(gCurID.RESIDENT_ID)

    End Sub

    Public Shared Sub Load_Grid()

        Dim tableStyle As DataGridTableStyle
        Dim i As Integer
        Dim ColumnStyle As Object
        Dim Row As DataRow
        Dim StatusBuf As String
        Dim FSPR_ID_PROJECT As String
        Dim DS_ As New DataSet
        Dim sql_select As SqlClient.SqlDataAdapter

        ' Clear the three summary labels first so values from a previously selected project never
        ' remain on screen.
        LStatus.Text = ""
        LDateSign.Text = ""
        LDateNomerSpr.Text = ""

        ' With no project text there is nothing to query: the grid is unbound and add/edit/delete
        ' are disabled. This exit comes before the Try, so the Finally block and its Def_Enabled
        ' call do not run on this path.
        If Len(FCombobox.Text.Trim) = 0 Then
            FGrid.DataMember = Nothing
            FGrid.DataSource = Nothing
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            Exit Sub
        End If
        Try
            ' Takes the project id at the same position as the selected combo-box item, so the
            ' array and the combo-box items must be kept in the same order.
            FSPR_ID_PROJECT = aSPR_VAL_ID(FCombobox.SelectedIndex)
            ' The stored-procedure arguments are bound as command parameters rather than joined
            ' into the SQL text; the adapter puts the result into a table named SPR, which both
            ' DataMember and the table style's MappingName refer to.
            sql_select = New SqlClient.SqlDataAdapter("EXECUTE W3_SPR_VAL_OPR_PROJECT_SEL_BY_ID_VK  " & _
                                                      "@BANK_ID     = @BANK_ID, " & _
                                                      "@RESIDENT_ID = @RESIDENT_ID" & _
                                                      ", @SPR_ID_PROJECT  = @SPR_ID_PROJECT", gConString)
            sql_select.SelectCommand.Parameters.AddWithValue("@BANK_ID", gBANK_ID)
            sql_select.SelectCommand.Parameters.AddWithValue("@RESIDENT_ID", gCurID.RESIDENT_ID)
            sql_select.SelectCommand.Parameters.AddWithValue("@SPR_ID_PROJECT", FSPR_ID_PROJECT)
            sql_select.Fill(DS_, "SPR")
            FGrid.TableStyles.Clear()
            FGrid.DataSource = DS_
            FGrid.DataMember = "SPR"
            ' Column headers are hidden, so the HeaderText values set below are not displayed in
            ' the grid.
            tableStyle = New DataGridTableStyle
            tableStyle.AllowSorting = True
            tableStyle.ReadOnly = True
            tableStyle.ColumnHeadersVisible = False
            tableStyle.MappingName = "SPR"
            tableStyle.RowHeadersVisible = True
            tableStyle.AlternatingBackColor = Color.LightGray
            ' The row count is kept in a global because Activated and the current-cell handler
            ' read it later to guard row access and to show the position.
            SPR_VAL_OPR_GridCount = DS_.Tables(0).Rows.Count

            For i = 0 To DS_.Tables(0).Rows.Count - 1
                'Находим последнюю запись по проекту 
                Row = DS_.Tables(0).Rows(i)
                ' The code is translated in place in the row, so the grid and the status label
                ' show the text. A null status is left as it is, and a code not listed here is
                ' shown unchanged. StatusBuf ends up holding the raw code of the last row with a
                ' non-null status: rows "A" then "WF" display as "Принят" and "В работе
                ' (первичный)", and StatusBuf is "WF".
                If Not IsDBNull(Row("STATUS")) Then
                    StatusBuf = CType(Row("STATUS"), String)
                    Select Case StatusBuf
                        Case "F"
                            Row("STATUS") = "Первичный"
                        Case "WF"
                            Row("STATUS") = "В работе (первичный)"
                        Case "S"
                            Row("STATUS") = "Повторный"
                        Case "WS"
                            Row("STATUS") = "В работе (повторный)"
                        Case "A"
                            Row("STATUS") = "Принят"
                        Case "N"
                            Row("STATUS") = "Отклонен"
                    End Select
                End If
            Next
            ' After the loop, Row still refers to the last row, so the labels describe the last
            ' record of the project; the count check guarantees Row has been assigned.
            If SPR_VAL_OPR_GridCount > 0 Then
                LStatus.Text = CType(Row("STATUS"), String)
                If IsDBNull(Row("UPOLNOMB_DATE")) Then
                    LDateSign.Text = ""
                Else
                    LDateSign.Text = CType(Row("UPOLNOMB_DATE"), String)
                End If
                If Not IsDBNull(Row("SPR_ID")) And Not IsDBNull(Row("D_PRED")) Then
                    ' Produces text of the form "№ <SPR_ID> от dd.MM.yyyy" only when both the
                    ' number and the date are present; otherwise the label is blank.
                    LDateNomerSpr.Text = "№ " & CType(Row("SPR_ID"), String) & " от " & Format(Row("D_PRED"), "dd.MM.yyyy")
                Else
                    LDateNomerSpr.Text = ""
                End If
            End If
            ' Only columns named in this Select get a column style, and a DataGrid with a table
            ' style shows only its styled columns, so any other column the procedure returns stays
            ' hidden.
            For i = 0 To DS_.Tables(0).Columns.Count - 1
                ' ColumnStyle is declared As Object, so the property assignments that follow,
                ' including the lower-case width and format, are resolved by late binding at run
                ' time.
                ColumnStyle = New DataGridTextBoxColumn
                ColumnStyle.ReadOnly = True
                ColumnStyle.NullText = ""
                ColumnStyle.Alignment = HorizontalAlignment.Left
                Select Case Trim(DS_.Tables(0).Columns(i).ColumnName)
                    Case "NPP"
                        ColumnStyle.HeaderText = "№ п/п"
                        ColumnStyle.MappingName = "NPP"
                        ColumnStyle.width = 40
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "N_UVED"
                        ColumnStyle.HeaderText = "Номер уведомления (расчетного документа)"
                        ColumnStyle.MappingName = "N_UVED"
                        ColumnStyle.width = 250
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "N_SCHET"
                        ColumnStyle.HeaderText = "Номер счета"
                        ColumnStyle.MappingName = "N_SCHET"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "D_SPR"
                        ColumnStyle.HeaderText = "Дата"
                        ColumnStyle.MappingName = "D_SPR"
                        ColumnStyle.width = 150
                        ColumnStyle.format = "dd.MM.yyyy"
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "DIRECTION"
                        ColumnStyle.HeaderText = "Направление платежа"
                        ColumnStyle.MappingName = "DIRECTION"
                        ColumnStyle.width = 100
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "KODOP"
                        ColumnStyle.HeaderText = "Код вида валютной операции"
                        ColumnStyle.MappingName = "KODOP"
                        ColumnStyle.width = 100
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "VALP"
                        ColumnStyle.HeaderText = "Код валюты платежа"
                        ColumnStyle.MappingName = "VALP"
                        ColumnStyle.width = 100
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "SUMP"
                        ColumnStyle.HeaderText = "Сумма платежа"
                        ColumnStyle.MappingName = "SUMP"
                        ColumnStyle.width = 250
                        ColumnStyle.Alignment = HorizontalAlignment.Right
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "D_ZA"
                        ColumnStyle.HeaderText = "Дата заявления о резервировании"
                        ColumnStyle.MappingName = "D_ZA"
                        ColumnStyle.width = 150
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        ColumnStyle.format = "dd.MM.yyyy"
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "N_ZA"
                        ColumnStyle.HeaderText = "Номер заявления о резервировании"
                        ColumnStyle.MappingName = "N_ZA"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "N_PS"
                        ColumnStyle.HeaderText = "Номер ПС"
                        ColumnStyle.MappingName = "N_PS"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "VALK"
                        ColumnStyle.HeaderText = "Код валюты цены"
                        ColumnStyle.MappingName = "VALK"
                        ColumnStyle.width = 100
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "SUMK"
                        ColumnStyle.HeaderText = "Сумма в валюте цены"
                        ColumnStyle.MappingName = "SUMK"
                        ColumnStyle.width = 200
                        ColumnStyle.Alignment = HorizontalAlignment.Right
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "PRIM_OPER"
                        ColumnStyle.HeaderText = "Примечание Операциониста"
                        ColumnStyle.MappingName = "PRIM_OPER"
                        ColumnStyle.width = 200
                        ColumnStyle.Alignment = HorizontalAlignment.Left
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "PRIM_CLIENT"
                        ColumnStyle.HeaderText = "Примечание Клиента"
                        ColumnStyle.MappingName = "PRIM_CLIENT"
                        ColumnStyle.width = 200
                        ColumnStyle.Alignment = HorizontalAlignment.Left
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "STATUS"
                        ColumnStyle.HeaderText = "Статус документа"
                        ColumnStyle.MappingName = "STATUS"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "UPOLNOMB_DOL"
                        ColumnStyle.HeaderText = "Должность отв. лица"
                        ColumnStyle.MappingName = "UPOLNOMB_DOL"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "UPOLNOMB_FIO"
                        ColumnStyle.HeaderText = "Фамилия,инициалы отв. лица"
                        ColumnStyle.MappingName = "UPOLNOMB_FIO"
                        ColumnStyle.width = 200
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                    Case "UPOLNOMB_DATE"
                        ColumnStyle.HeaderText = "Дата принятия решения"
                        ColumnStyle.MappingName = "UPOLNOMB_DATE"
                        ColumnStyle.width = 200
                        ColumnStyle.format = "dd.MM.yyyy"
                        ColumnStyle.Alignment = HorizontalAlignment.Center
                        tableStyle.GridColumnStyles.Add(ColumnStyle)
                End Select
            Next
            ' The styles are cleared again right before the new style is added, so exactly one
            ' style mapped to SPR is attached to the grid.
            FGrid.TableStyles.Clear()
            FGrid.TableStyles.Add(tableStyle)
        Catch SqlEx As Exception
            MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." + vbCrLf + SqlEx.ToString, _
                     "Справка о валютных операциях")
        Finally
            ' This runs after both success and failure; Def_Enabled receives the raw status code
            ' of the last row (Nothing if no row had a status) together with SPR_VAL_OPR_Count,
            ' not the grid row count.
            gConString.Close()
            Def_Enabled(StatusBuf, SPR_VAL_OPR_Count)
        End Try
    End Sub

    Private Sub cmbSPR_VAL_OPR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSPR_VAL_OPR.SelectedIndexChanged
        Load_Grid()

    End Sub

    Private Sub FrmSPR_VAL_OPR_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Records this form's Tag as the most recently active MDI child whenever it gains focus.
        strLastMDIForm = Me.Tag
        If (intStateFrmSPR_VAL_OPR = gWinStateHide) Then
            intStateFrmSPR_VAL_OPR = gWinStateNormal
            FillSPR_VAL_OPR(gCurID.RESIDENT_ID)
        End If
        FrmMain.FToolBarFiltr.Enabled = True
        FrmMain.FToolBarRefresh.Enabled = True
        ' A draft without lines leaves the grid with no row to read.
        If FCombobox.Items.Count > 0 AndAlso SPR_VAL_OPR_GridCount > 0 Then
            ' Grid column 15 is read as the row's status text after Load_Grid has translated it.
            ' For example, code "F" becomes "Первичный", which UCase turns into "ПЕРВИЧНЫЙ", so
            ' add, edit and delete are enabled. Code "WF" becomes "В работе (первичный)", which
            ' matches neither value, so the three buttons are disabled.
            If UCase(Trim(CType(FGrid(FGrid.CurrentRowIndex, 15), String))) = "ПЕРВИЧНЫЙ" Or _
               UCase(Trim(CType(FGrid(FGrid.CurrentRowIndex, 15), String))) = "ПОВТОРНЫЙ" Then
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
    ''' The override has an empty body and does not call the base method, so calling Refresh on this
    ''' form neither redraws it nor reloads its data.
    ''' </summary>
    Public Overrides Sub Refresh()

    End Sub

    Private Sub GridSPR_VAL_OPR_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_VAL_OPR.CurrentCellChanged
        ' Shows the one-based position of the current row against the count stored by Load_Grid;
        ' the third of ten rows displays "3 / 10".
        FrmMain.FStatusBarPanel1.Text = CType((FGrid.CurrentCell.RowNumber + 1), String) & " / " & SPR_VAL_OPR_GridCount.ToString

    End Sub

    Private Sub FrmSPR_VAL_OPR_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Minimizing disables the editing and filter buttons and records the minimized state,
        ' which the next branch needs in order to tell a restore apart from other resizes.
        If Me.WindowState = FormWindowState.Minimized Then
            intStateFrmSPR_VAL_OPR = gWinStateMin
            FrmMain.FToolBarAdd.Enabled = False
            FrmMain.FToolBarEdit.Enabled = False
            FrmMain.FToolBarDelete.Enabled = False
            FrmMain.FToolBarFiltr.Enabled = False
        End If
        ' Only a return from the minimized state re-enables the four buttons and reloads the data;
        ' other resizes while the form is normal change nothing.
        If Me.WindowState = FormWindowState.Normal And intStateFrmSPR_VAL_OPR = gWinStateMin Then
            intStateFrmSPR_VAL_OPR = gWinStateNormal
            FrmMain.FToolBarAdd.Enabled = True
            FrmMain.FToolBarEdit.Enabled = True
            FrmMain.FToolBarDelete.Enabled = True
            FrmMain.FToolBarFiltr.Enabled = True
            FillSPR_VAL_OPR(gCurID.RESIDENT_ID)
        End If

    End Sub

    Private Sub GridSPR_VAL_OPR_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSPR_VAL_OPR.DoubleClick


    End Sub

    Private Sub MnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAdd.Click
        ' Add and Edit open the same detail dialog with the delete flag cleared; Edit additionally
        ' resets SPRAdd and VAL_OPRAdd before the dialog is created.
        SPR_VAL_OPRDel = 0
        Dim frmSPR_VAL_OPRAdd As New FrmSPR_VAL_OPRD
        frmSPR_VAL_OPRAdd.ShowDialog()

    End Sub

    Private Sub MnuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEdit.Click
        SPR_VAL_OPRDel = 0
        SPRAdd = 0
        VAL_OPRAdd = 0
        Dim frmSPR_VAL_OPREdit As New FrmSPR_VAL_OPRD
        frmSPR_VAL_OPREdit.ShowDialog()

    End Sub

    Private Sub MnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDel.Click
        ' The same detail dialog opens here, this time with the delete flag set.
        SPR_VAL_OPRDel = -1
        Dim frmSPR_VAL_OPRDel As New FrmSPR_VAL_OPRD
        frmSPR_VAL_OPRDel.ShowDialog()

    End Sub

    Private Sub CntMnuSPR_VAL_OPR_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntMnuSPR_VAL_OPR.Popup
        ' The context-menu items copy the current enabled state of the matching toolbar buttons,
        ' so both entry points allow the same actions.
        If FrmMain.FToolBarAdd.Enabled = True Then
            Me.MnuAdd.Enabled = True
        Else
            Me.MnuAdd.Enabled = False
        End If
        If FrmMain.FToolBarEdit.Enabled = True Then
            Me.MnuEdit.Enabled = True
        Else
            Me.MnuEdit.Enabled = False
        End If
        If FrmMain.FToolBarDelete.Enabled = True Then
            Me.MnuDel.Enabled = True
        Else
            Me.MnuDel.Enabled = False
        End If
        ' The payment item depends on SPR_VAL_OPR_Count, which the Closing handler sets to zero,
        ' so the item stays disabled after the form has been closed.
        If SPR_VAL_OPR_Count > 0 Then
            Me.MnuToOPLATA.Enabled = True
        Else
            Me.MnuToOPLATA.Enabled = False
        End If
    End Sub

    Private Sub GridSPR_VAL_OPR_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridSPR_VAL_OPR.MouseDown
    End Sub

    Private Sub FrmSPR_VAL_OPR_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' When the form loses focus, ResetEnableBotton is called to reset the shared toolbar.
        Call ResetEnableBotton()
    End Sub

    ''' <summary>
    ''' Clicking the signing-date label has no effect; the label is only filled by Load_Grid.
    ''' </summary>
    Private Sub lblDATE_SIGN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDATE_SIGN.Click

    End Sub
End Class
