''' <summary>
''' Runs a dialog that inserts, edits, deletes or views one Client-Bank user account, with the mode
''' taken from the shared StateWork value when the form loads. In the EDIT, DEL and VIEW modes the
''' fields are filled from the current row of FrmMain.FGRID, so that row must already be selected
''' before the form opens. Saving first runs CheckFillForm, then passes the trimmed field values to
''' InsertUser or UpdateUser. Deleting passes the row's column 0 to DeleteUser. Every method here
''' reaches the resident combo through FBOX, which is only set once Load has run.
''' </summary>
Public Class FrmUserD
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Shared, so it holds the combo of whichever instance loaded last; it is Nothing until the
    ''' first Load, and every handler below depends on it.
    ''' </summary>
    Public Shared FBOX As ComboBox
    ''' <summary>
    ''' Clears the inputs, fills the resident list, then sets captions, tab order and enabled
    ''' controls to suit StateWork; any other StateWork value leaves the designer's layout
    ''' unchanged.
    ''' </summary>
    Private Sub FrmUserD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Must run before any other code here touches FBOX, because CheckFillForm, Read_User and
        ' BtnDEL_Click all use it instead of CmbResidents.
        FBOX = CmbResidents

        Label2.Text = gBankName

        CmbResidents.Text = ""
        TBUserName.Text = ""
        TBPass.Text = ""
        TBD_beg.Text = ""
        TBD_end.Text = ""

        ' Must come before Read_User, which chooses the resident by matching the grid text against
        ' the combo items; with an empty list FindStringExact returns -1 and nothing is selected.
        FillCmbResidents()

        Select Case StateWork

            Case "INS" 'Ввод
                Me.Text = "Ввод учетной информации пользователя Клиент-Банк"
                BtnSave.Text = "Запись"
                BtnDEL.Text = "Очистка"
                TBUserName.TabIndex = 1
                TBPass.TabIndex = 2
                TBConfirm.TabIndex = 3
                TBD_beg.TabIndex = 4
                TBD_end.TabIndex = 5
                BtnSave.TabIndex = 6

            ' The confirmation box starts disabled and is only enabled by TBPass_LostFocus once
            ' the password differs from the stored one.
            Case "EDIT" 'Корректура
                Me.Text = "Коррекция учетной информации пользователя Клиент-Банк"
                BtnSave.Text = "Сохранить"
                BtnDEL.Visible = False
                TBConfirm.Enabled = False

                Read_User()

            ' Every input is locked, so the user only sees the loaded record and can either delete
            ' it or exit.
            Case "DEL" 'Удаление
                Me.Text = "Удаление учетной информации пользователя Клиент-Банк"
                BtnDEL.Text = "Удаление"
                BtnSave.Visible = False
                CmbResidents.Enabled = False
                TBUserName.Enabled = False
                TBPass.Enabled = False
                TBConfirm.Enabled = False
                TBD_beg.Enabled = False
                TBD_end.Enabled = False
                ChBBLK.Enabled = False
                Button1.Enabled = False
                Read_User()

            Case "VIEW" 'Просмотр
                Me.Text = "Просмотр учетной информации пользователя Клиент-Банк"
                TBUserName.Enabled = False
                TBPass.Enabled = False
                TBConfirm.Enabled = False
                TBD_beg.Enabled = False
                TBD_end.Enabled = False
                BtnSave.Visible = False
                BtnDEL.Visible = False
                CmbResidents.Enabled = False
                ChBBLK.Enabled = False
                Button1.Enabled = False
                Read_User()
        End Select

    End Sub

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    Private Sub TBPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBPass.TextChanged
    End Sub

    ''' <summary>
    ''' Password edits feed the global NewPassword flag; that flag is only ever set to True here,
    ''' never reset.
    ''' </summary>
    Private Sub TBPass_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBPass.LostFocus

        Select Case StateWork
            Case "INS"
                NewPassword = True
            Case "EDIT"

                ' Column 7 of the grid row is the password Read_User loaded; "& """ turns a DBNull
                ' cell into an empty string before the compare. If the password is unchanged,
                ' confirmation is skipped and focus jumps to the start date.
                If Trim(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 7) & "") = Trim(TBPass.Text) Then
                    TBConfirm.Enabled = False
                    TBD_beg.Focus()
                Else
                    NewPassword = True
                    TBConfirm.Enabled = True
                    TBConfirm.Focus()

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Runs every check, not just up to the first failure: each failing check shows its own message
    ''' and takes focus, so the last failed field ends up focused. Returns True when no check fails,
    ''' and also for any mode other than INS and EDIT.
    ''' </summary>
    Private Function CheckFillForm() As Boolean

        Dim bCheck As Boolean = True

        Select Case StateWork

            Case "INS" 'Ввод
                If Len(Trim(FBOX.Text)) = 0 Then
                    MsgBox("Не выбран Клиент Банка.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    FBOX.Focus()
                End If

                If Len(Trim(TBUserName.Text)) = 0 Then
                    MsgBox("Не введено имя пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBUserName.Focus()
                End If
                If Len(Trim(TBPass.Text)) = 0 Then
                    MsgBox("Не введен пароль пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBPass.Focus()
                End If
                ' In INS an empty confirmation and a mismatch are reported separately; ElseIf
                ' makes sure only one of the two messages appears.
                If Len(Trim(TBConfirm.Text)) = 0 Then
                    MsgBox("Не введено подтверждение пароля пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBConfirm.Focus()
                ElseIf Trim(TBConfirm.Text) <> Trim(TBPass.Text) Then
                    MsgBox("Неверное подтверждение пароля пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBConfirm.Focus()
                End If
                If Len(Trim(TBD_beg.Text)) = 0 Then
                    MsgBox("Не введена дата начала работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_beg.Focus()
                End If
                If Len(Trim(TBD_end.Text)) = 0 Then
                    MsgBox("Не введена дата окончания работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_end.Focus()
                End If
                ' Проверка введенных дат 
                If CheckDate(Trim(TBD_beg.Text)) = False Then
                    MsgBox("Неверное значение для даты начала работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_beg.Focus()
                End If

                If CheckDate(Trim(TBD_end.Text)) = False Then
                    MsgBox("Неверное значение для даты окончания работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_end.Focus()
                End If


                ' The text is passed untrimmed and this check runs even when CheckDate has already
                ' rejected the end date.
                If CompareDateLTNow(TBD_end.Text) = False Then
                    MsgBox("Дата окончания работы  пользователя должна" + vbCrLf + " быть больше текущей даты .", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    TBD_end.Focus()
                    bCheck = False
                End If

                ' AndAlso keeps CDate from running unless both texts passed CheckDate. Equal start
                ' and end dates fail, because the end must be strictly later.
                If CheckDate(Trim(TBD_beg.Text)) AndAlso CheckDate(Trim(TBD_end.Text)) AndAlso CDate(Trim(TBD_end.Text)) <= CDate(Trim(TBD_beg.Text)) Then
                    MsgBox("Дата окончания работы  пользователя должна" + vbCrLf + " быть больше даты начала работы пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                End If


            ' Same checks as INS, except the confirmation is only compared while TBConfirm is
            ' enabled. An empty confirmation is caught by the mismatch test, since an empty string
            ' never equals a password that has already passed the non-empty check.
            Case "EDIT" 'Корректура

                If Len(Trim(FBOX.Text)) = 0 Then
                    MsgBox("Не выбран Клиент Банка.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    FBOX.Focus()
                End If

                If Len(Trim(TBUserName.Text)) = 0 Then
                    MsgBox("Не введено имя пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBUserName.Focus()
                End If
                If Len(Trim(TBPass.Text)) = 0 Then
                    MsgBox("Не введен пароль пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBPass.Focus()
                End If
                ' The confirmation box is enabled when the password was changed (TBPass_LostFocus).
                If TBConfirm.Enabled AndAlso Trim(TBConfirm.Text) <> Trim(TBPass.Text) Then
                    MsgBox("Неверное подтверждение пароля пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBConfirm.Focus()
                End If

                If Len(Trim(TBD_beg.Text)) = 0 Then
                    MsgBox("Не введена дата начала работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_beg.Focus()
                End If
                If Len(Trim(TBD_end.Text)) = 0 Then
                    MsgBox("Не введена дата окончания работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_end.Focus()
                End If
                ' Проверка введенных дат 
                If CheckDate(Trim(TBD_beg.Text)) = False Then
                    MsgBox("Неверное значение для даты начала работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_beg.Focus()
                End If

                If CheckDate(Trim(TBD_end.Text)) = False Then
                    MsgBox("Неверное значение для даты окончания работы  пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                    TBD_end.Focus()
                End If


                If CompareDateLTNow(TBD_end.Text) = False Then
                    MsgBox("Дата окончания работы  пользователя должна" + vbCrLf + " быть больше текущей даты .", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    TBD_end.Focus()
                    bCheck = False
                End If

                If CheckDate(Trim(TBD_beg.Text)) AndAlso CheckDate(Trim(TBD_end.Text)) AndAlso CDate(Trim(TBD_end.Text)) <= CDate(Trim(TBD_beg.Text)) Then
                    MsgBox("Дата окончания работы  пользователя должна" + vbCrLf + " быть больше даты начала работы пользователя.", MsgBoxStyle.Exclamation, "Проверка введенной информации.")
                    bCheck = False
                End If

        End Select

        Return bCheck

    End Function

    ''' <summary>
    ''' Only INS and EDIT reach this handler, because DEL and VIEW hide the button. The form stays
    ''' open after a successful save.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click

        Dim StateBlk As String

        Select Case StateWork
            Case "INS"
                ' The block flag is saved as "*" when the box is checked and as an empty string
                ' when it is not.
                If ChBBLK.Checked = True Then
                    StateBlk = "*"
                Else
                    StateBlk = ""
                End If
                If CheckFillForm() = True Then
                    ' The combo's SelectedIndex is used directly as an index into aRESIDENT_ID, so
                    ' that array must hold the IDs in the same order as the combo items.
                    InsertUser(Trim(TBUserName.Text), Trim(TBPass.Text), _
                               aRESIDENT_ID(FBOX.SelectedIndex), CDate(Trim(TBD_beg.Text)), _
                               CDate(Trim(TBD_end.Text)), StateBlk)
                End If
            Case "EDIT"
                If ChBBLK.Checked = True Then
                    StateBlk = "*"
                Else
                    StateBlk = ""
                End If
                If CheckFillForm() = True Then
                    ' The dates go as trimmed strings here, not as CDate values as in INS, and no
                    ' resident ID is passed.
                    UpdateUser(Trim(TBUserName.Text), Trim(TBPass.Text), _
                               Trim(TBD_beg.Text), Trim(TBD_end.Text), _
                               StateBlk)
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Copies the current FGRID row into the form using fixed columns: 1 user name, 2 resident, 3
    ''' start date, 4 end date, 6 block mark, 7 password. Every cell except column 2 is checked for
    ''' DBNull first.
    ''' </summary>
    Private Sub Read_User()

        ' A resident name that is not in the list gives -1, which leaves the combo with no
        ' selection.
        FBOX.SelectedIndex = FBOX.FindStringExact(Trim(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 2)))

        If IsDBNull(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 1)) = True Then
            TBUserName.Text = ""
        Else
            TBUserName.Text = FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 1)
        End If

        If IsDBNull(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 7)) = True Then
            TBPass.Text = ""
        Else
            TBPass.Text = FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 7)
        End If

        If IsDBNull(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 3)) = True Then
            TBD_beg.Text = ""
        Else
            ' Dates are shown as dd.MM.yyyy; for example, day 5 of month 3 appears as 05.03
            ' followed by the four-digit year, which is the shape the date checks then read back.
            TBD_beg.Text = Format(CDate(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 3)), "dd.MM.yyyy")
        End If

        If IsDBNull(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 4)) = True Then
            TBD_end.Text = ""
        Else
            TBD_end.Text = Format(CDate(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 4)), "dd.MM.yyyy")
        End If

        ' Any non-null value in column 6, even an empty string, checks the box; only DBNull leaves
        ' it clear.
        If IsDBNull(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 6)) = True Then
            ChBBLK.Checked = False
        Else
            ChBBLK.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Date boxes are passed to FormatInputDate on losing focus and to FiltrInputDate on every text
    ''' change below.
    ''' </summary>
    Private Sub TBD_beg_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBD_beg.LostFocus
        FormatInputDate(TBD_beg)
    End Sub


    Private Sub CmbResidents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbResidents.SelectedIndexChanged
    End Sub

    Private Sub TBD_end_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBD_end.LostFocus
        FormatInputDate(TBD_end)
    End Sub

    ''' <summary>
    ''' When the form gets key presses before its controls, a carriage return is marked handled so
    ''' the focused control does not act on it. Moving on with Enter is done by the KeyDown
    ''' handlers.
    ''' </summary>
    Private Sub FrmUserD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = vbCr Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' One button with two roles: in INS it resets the form and in DEL it deletes the record. It is
    ''' hidden in EDIT and VIEW, so those modes never reach this code.
    ''' </summary>
    Private Sub BtnDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDEL.Click

        Select Case StateWork
            Case "INS"
                TBUserName.Text = ""
                TBPass.Text = ""
                TBConfirm.Text = ""
                TBD_beg.Text = ""
                TBD_end.Text = ""
                ' Setting the index to -1 clears the resident selection, so the next save fails
                ' the resident check until one is chosen.
                FBOX.SelectedIndex = -1
                ChBBLK.Checked = False

            Case "DEL"
                ' Column 0 of the current row, converted to an integer, identifies the record. The
                ' form only closes when DeleteUser returns True, so after a failed delete it stays
                ' open to retry or exit.
                If DeleteUser(CInt(FrmMain.FGRID.Item(FrmMain.FGRID.CurrentRowIndex, 0))) Then
                    Me.Close()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Moves focus back to the confirmation box as long as it differs from the password, so the
    ''' user stays there until the two match.
    ''' </summary>
    Private Sub TBConfirm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBConfirm.LostFocus

        If Trim(TBPass.Text) <> Trim(TBConfirm.Text) Then
            MsgBox("Проверьте правильность ввода пароля пользователя", MsgBoxStyle.Exclamation, "Подтверждение пароля пользователя")
            TBConfirm.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter moves through the fields in order: user name, password, confirmation (INS only), start
    ''' date, end date, then the save button.
    ''' </summary>
    Private Sub TBD_beg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBD_beg.KeyDown
        If e.KeyCode = Keys.Enter Then
            TBD_end.Focus()
        End If
    End Sub

    Private Sub TBD_end_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBD_end.TextChanged
        FiltrInputDate(TBD_end)
    End Sub

    Private Sub TBD_beg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBD_beg.TextChanged
        FiltrInputDate(TBD_beg)
    End Sub

    Private Sub TBUserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBUserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            TBPass.Focus()
        End If
    End Sub

    Private Sub TBPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBPass.KeyDown
        ' In EDIT, Enter does nothing here; the next focus is chosen by TBPass_LostFocus once the
        ' user leaves the box.
        If e.KeyCode = Keys.Enter And StateWork = "INS" Then
            TBConfirm.Focus()
        End If
    End Sub

    Private Sub TBConfirm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBConfirm.KeyDown
        If e.KeyCode = Keys.Enter Then
            TBD_beg.Focus()
        End If

    End Sub

    Private Sub TBD_end_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBD_end.KeyDown
        If e.KeyCode = Keys.Enter Then
            BtnSave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' FrmFind opens modally, so control returns here only after it closes. The button is disabled
    ''' in DEL and VIEW.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim FindForm As New FrmFind
        FindForm.ShowDialog()
    End Sub
End Class
