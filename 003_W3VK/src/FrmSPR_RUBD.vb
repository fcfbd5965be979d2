' Edits a draft record of a currency receipt for a resident. On load it fills the account,
' operation-code, currency and deal-passport combos from shared reader helpers. When SPR_RUB_ADD
' and SPR_OPR_ADD are both 0 it switches to correction mode, disables the data fields except
' tbPrim, and copies the current row of FrmSPR_RUB's grid into the controls. cmdAdd sends the bank
' and resident ids, the draft id, NPP and note to W3_SPR_RUB_PROJECT_UPDATE_VK, then reloads the
' list through FillSPR_RUB. The other handlers chain Enter-key focus through the fields, filter
' and format typed dates and sums, keep the currency code and name combos on the same index, and
' reload the currencies when a deal passport is picked.
Option Explicit On 
Public Class FrmSPR_RUBD
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance of the form and cleared at the start of each load, so each opening
    ''' refills the same rows.
    ''' </summary>
    Public Shared DS_RUB_SCHET As New DataSet
    ''' <summary>
    ''' cmbPS_SelectedIndexChanged reads these rows by cmbPS's selected index, so row n must
    ''' describe combo item n as Read_PS filled them.
    ''' </summary>
    Public Shared DS_RUB_PS As New DataSet
    ''' <summary>
    ''' cmbNumberSpravki_SelectedIndexChanged reads D_PRED, SPR_ID and N_SCHET from the row at that
    ''' combo's selected index.
    ''' </summary>
    Private DS_SPR As New DataSet
    ''' <summary>
    ''' Holds the owning form's Name, or empty when there is no owner. The value "FrmOplata"
    ''' together with the add flags makes cmdAdd and Check read the draft number from
    ''' cmbNumberSpravki instead of tbNumberSpravki.
    ''' </summary>
    Private Parent_Form As String = ""
    Private NumberSchet As String = ""
    ''' <summary>
    ''' Operation-code rows in the same order as cmbKODOP's items; the tooltip handler takes NAMEOP
    ''' from the row at the matched index.
    ''' </summary>
    Private DS_KODOP As New DataSet
    ''' <summary>
    ''' Every list is cleared and refilled before the mode check, because Read_SPR_RUB_PROJECT
    ''' selects items by exact text and needs them already present.
    ''' </summary>
    Private Sub FrmSPR_RUBD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim RC As Integer
        If Not IsNothing(Me.Owner) Then
            Parent_Form = Me.Owner.Name
        Else
            Parent_Form = ""
        End If

        Me.cmbNumSchet.Items.Clear()
        FrmSPR_RUBD.DS_RUB_SCHET.Clear()
        RC = Read_Rub_Schet(Me.cmbNumSchet, FrmSPR_RUBD.DS_RUB_SCHET)
        ' A reader return of 0 clears the selection, so no first item is shown as chosen.
        If RC = 0 Then Me.cmbNumSchet.SelectedIndex = -1
        Me.cmbKODOP.Items.Clear()
        RC = Read_VIDOP_DS(Me.cmbKODOP, Me.DS_KODOP)
        If RC = 0 Then Me.cmbKODOP.SelectedIndex = -1

        Me.cmbVALK.Items.Clear()
        Me.cmbNameVALK.Items.Clear()
        ' VALWRead_For_2 fills the code and name combos together, which lets their
        ' SelectedIndexChanged handlers mirror one index between them.
        RC = VALWRead_For_2(Me.cmbVALK, Me.cmbNameVALK)
        If RC = 0 Then
            Me.cmbVALK.SelectedIndex = -1
            Me.cmbNameVALK.SelectedIndex = -1
        End If

        Me.cmbPS.Items.Clear()
        FrmSPR_RUBD.DS_RUB_PS.Clear()
        RC = Read_PS(Me.cmbPS, FrmSPR_RUBD.DS_RUB_PS)
        If RC = 0 Then Me.cmbPS.SelectedIndex = -1
        ' Both flags at 0 means correcting an existing draft. Every data field is disabled except
        ' tbPrim, which matches cmdAdd sending only the note and the row keys.
        If SPR_RUB_ADD = 0 And SPR_OPR_ADD = 0 Then
            'Коррекция 
            Me.Text = "Коррекция проекта поступления валюты РФ"
            Me.cmdAdd.Text = "Записать"
            Me.tbNumberSpravki.Enabled = False
            Me.cmbNumSchet.Enabled = False
            Me.tbD_PRED.Enabled = False
            Me.tbNPP.Enabled = False
            Me.tbD_ZACH.Enabled = False
            Me.cmbKODOP.Enabled = False
            Me.tbSUM_RUB.Enabled = False
            Me.cmbPS.Enabled = False
            Me.cmbVALK.Enabled = False
            Me.cmbNameVALK.Enabled = False
            Me.tbSUMK.Enabled = False
            Me.tbKKURS.Enabled = False
            Me.tbPrimCl.Enabled = False
            Me.tbStatus.Enabled = False
            ' Must come after all the combos above are filled.
            Read_SPR_RUB_PROJECT()
        End If
    End Sub

    ''' <summary>
    ''' Copies the draft selected in FrmSPR_RUB into this form. The id comes from aSPR_RUB_ID, the
    ''' account from DS_RUB, and the date is cut out of the combo text. Grid columns 0 to 8 and 10
    ''' of the current row feed tbNPP, tbD_ZACH, cmbKODOP, tbSUM_RUB, tbSUMK, cmbVALK, cmbPS,
    ''' tbPrim, tbPrimCl and tbStatus, and column 9 is not read.
    ''' </summary>
    Private Sub Read_SPR_RUB_PROJECT()

        ' Both lookups use the selected index of FrmSPR_RUB.FCombobox, so they need an item
        ' selected there; the account is taken from the DS_RUB row of that draft.
        Me.tbNumberSpravki.Text = CStr(aSPR_RUB_ID(FrmSPR_RUB.FCombobox.SelectedIndex))
        ' Select(...)(0) needs at least one DS_RUB row with that SPR_ID_PROJECT; with none the
        ' index throws. The account is selected here first because the next statement uses the
        ' length of its text.
        Me.cmbNumSchet.SelectedIndex = Me.cmbNumSchet.FindStringExact(Trim(FrmSPR_RUB.DS_RUB.Tables(0).Select("SPR_ID_PROJECT = " & aSPR_RUB_ID(FrmSPR_RUB.FCombobox.SelectedIndex))(0).Item("N_SCHET")))
        ' The date is taken as 11 characters starting at Len(item) − Len(account) − 19, 1-based.
        ' For example, a 60-character item with a 20-character account gives a start of 21, so
        ' characters 21 to 31 are taken.
        Me.tbD_PRED.Text = Mid(CStr(FrmSPR_RUB.FCombobox.SelectedItem), Len(FrmSPR_RUB.FCombobox.SelectedItem) - Len(Me.cmbNumSchet.SelectedItem) - 19, 11)

        ' Each grid cell is tested for DBNull first: a null clears the control, otherwise the
        ' trimmed value is shown.
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 0)) Then
            Me.tbNPP.Text = ""
        Else
            Me.tbNPP.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 0))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 1)) Then
            Me.tbD_ZACH.Text = ""
        Else
            ' The cell is converted to a date and shown as two-digit day, two-digit month and
            ' four-digit year separated by dots.
            Me.tbD_ZACH.Text = Format(CDate(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 1)), "dd.MM.yyyy")
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 2)) Then
            Me.cmbKODOP.SelectedIndex = -1
            Me.cmbKODOP.Text = ""
        Else
            ' FindStringExact returns -1 when the code is not among the items, which leaves the
            ' combo unselected.
            Me.cmbKODOP.SelectedIndex = Me.cmbKODOP.FindStringExact(Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 2)))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 3)) Then
            Me.tbSUM_RUB.Text = ""
        Else
            Me.tbSUM_RUB.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 3))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 6)) Then
            Me.cmbPS.SelectedIndex = -1
            Me.cmbPS.Text = ""
        Else
            Me.cmbPS.SelectedIndex = Me.cmbPS.FindStringExact(Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 6)))
        End If
        ' Only the code combo is set here; cmbVALK_SelectedIndexChanged copies the same index into
        ' cmbNameVALK.
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 5)) Then
            Me.cmbVALK.SelectedIndex = -1
        Else
            Me.cmbVALK.SelectedIndex = Me.cmbVALK.FindStringExact(Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 5)))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 4)) Then
            Me.tbSUMK.Text = ""
        Else
            Me.tbSUMK.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 4))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 7)) Then
            Me.tbPrim.Text = ""
        Else
            Me.tbPrim.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 7))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 8)) Then
            Me.tbPrimCl.Text = ""
        Else
            Me.tbPrimCl.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 8))
        End If
        If IsDBNull(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 10)) Then
            Me.tbStatus.Text = ""
        Else
            Me.tbStatus.Text = Trim(FrmSPR_RUB.FGrid.Item(FrmSPR_RUB.FGrid.CurrentRowIndex, 10))
            ' A status of "in work (primary)" or "in work (repeat)" also locks the note, so in
            ' correction mode no input field stays enabled.
            If Trim(Me.tbStatus.Text) = "В работе (первичный)" Or Trim(Me.tbStatus.Text) = "В работе (повторный)" Then Me.tbPrim.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Saves the correction by running W3_SPR_RUB_PROJECT_UPDATE_VK and reading the RC column of
    ''' the first returned row. RC 10 shows an error and stops, 0 confirms, and any other value
    ''' passes without a message. Every path that does not exit early ends by reloading the list
    ''' through FillSPR_RUB.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim DS As New DataSet
        Dim DA As System.Data.SqlClient.SqlDataAdapter
        Dim RC As Integer, Str_SQL As String, SPR_ID As String

        ' Same owner and flag test as Check: when opened from FrmOplata with SPR_OPR_ADD at -1,
        ' the draft number comes from cmbNumberSpravki.
        If Parent_Form = "FrmOplata" And SPR_RUB_ADD = 0 And SPR_OPR_ADD = -1 Then
            SPR_ID = Me.cmbNumberSpravki.Text.Trim
        Else
            SPR_ID = Me.tbNumberSpravki.Text.Trim

        End If
        Try
            ' The procedure arguments are bound to ADO.NET parameters of the same names; only @RC
            ' is passed as a literal 0.
            Str_SQL = "EXECUTE W3_SPR_RUB_PROJECT_UPDATE_VK" & _
                  " @BANK_ID           = @BANK_ID" & _
                  ", @RESIDENT_ID       = @RESIDENT_ID" & _
                  ", @SPR_ID_PROJECT      = @SPR_ID_PROJECT" & _
                  ", @NPP               = @NPP" & _
                  ", @PRIM_OPER         = @PRIM_OPER" & _
                  ",  @RC                = 0"

            DA = New System.Data.SqlClient.SqlDataAdapter(Str_SQL, gConString)
            DA.SelectCommand.Parameters.AddWithValue("@BANK_ID", gBANK_ID)
            DA.SelectCommand.Parameters.AddWithValue("@RESIDENT_ID", gCurID.RESIDENT_ID)
            ' CLng throws on an empty or non-numeric id or NPP before Fill is reached, so the
            ' Catch shows the error and no command runs.
            DA.SelectCommand.Parameters.AddWithValue("@SPR_ID_PROJECT", CLng(SPR_ID.Trim))
            DA.SelectCommand.Parameters.AddWithValue("@NPP", CLng(Me.tbNPP.Text.Trim))
            ' An empty or blank note is sent as DBNull rather than as an empty string.
            DA.SelectCommand.Parameters.AddWithValue("@PRIM_OPER", IIf(Len(Trim(Me.tbPrim.Text)) = 0, DBNull.Value, Trim(Me.tbPrim.Text)))

            DS.Clear()
            ' Fill runs the EXECUTE text as the select command. If no result set or no row comes
            ' back, the indexing below throws into the Catch.
            DA.Fill(DS)
            RC = DS.Tables(0).Rows(0).Item("RC")
            Select Case RC
                Case 10
                    MsgError("Ошибка при редактировании проекта справки." & Chr(13) & Chr(10), Me.Text)
                    Exit Sub
                Case 0
                    MsgBox("Изменения внесены.", vbInformation, Me.Text)
            End Select
        Catch ex As Exception
            MsgError("Ошибка при редактировании проекта справки." & Chr(13) & Chr(10) & ex.ToString, Me.Text)
            Exit Sub
        Finally
            ' Runs on every path, including both Exit Sub branches, so gConString is closed before
            ' the method leaves.
            gConString.Close()
        End Try
        ' Reached only when no exception occurred and RC was not 10.
        FillSPR_RUB(gCurID.RESIDENT_ID)

    End Sub

    ''' <summary>
    ''' Prepares the form for another payment. It keeps the number, account and date locked and
    ''' advances NPP by one, so "7" becomes "8" and non-numeric text becomes empty. It then blanks
    ''' the payment fields; clearing cmbVALK also clears cmbNameVALK through the mirror handler,
    ''' while tbPrimCl and tbStatus are left as they are.
    ''' </summary>
    Private Function ClsFields()
        Me.Text = "Добавление платежа"
        Me.tbNumberSpravki.Enabled = False
        Me.cmbNumSchet.Enabled = False
        Me.tbD_PRED.Enabled = False
        Try
            Me.tbNPP.Text = CStr(CDbl(Me.tbNPP.Text) + 1)
        Catch ex As Exception
            Me.tbNPP.Text = ""
        End Try
        Me.tbD_ZACH.Text = ""
        Me.cmbKODOP.Text = ""
        Me.tbSUM_RUB.Text = ""
        Me.cmbPS.Text = ""
        Me.cmbVALK.SelectedIndex = -1
        Me.tbSUMK.Text = ""
        Me.tbKKURS.Text = ""
        Me.tbPrim.Text = ""
    End Function

    ''' <summary>
    ''' Checks the fields in screen order and stops at the first failure, which beeps, shows a
    ''' message, moves focus to that field and returns False. True comes back only when every test
    ''' passes.
    ''' </summary>
    Private Function Check() As Boolean

        Check = True
        Dim ctlNumberSpravki As Object
        ' The field is held as Object, so the same late-bound Text and Focus calls work on either
        ' the combo or the text box.
        If Parent_Form = "FrmOplata" And SPR_RUB_ADD = 0 And SPR_OPR_ADD = -1 Then
            ctlNumberSpravki = Me.cmbNumberSpravki
        Else
            ctlNumberSpravki = Me.tbNumberSpravki
        End If
        If Len(Trim(ctlNumberSpravki.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует номер справки.", MsgBoxStyle.Exclamation, Me.Text)
            ctlNumberSpravki.Focus()
            Check = False
            Exit Function
        Else
            Try
                ' CInt throws on non-numeric or out-of-range text; the Catch treats that the same
                ' as a value of zero or less.
                If CInt(ctlNumberSpravki.Text.Trim) <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение номера справки.", MsgBoxStyle.Exclamation, Me.Text)
                    ctlNumberSpravki.Focus()
                    Check = False
                    Exit Function

                End If
            Catch ex As Exception
                Beep()
                MsgBox("Некорректное значение номера справки.", MsgBoxStyle.Exclamation, Me.Text)
                ctlNumberSpravki.Focus()
                Check = False
                Exit Function
            End Try
        End If
        If Len(Me.tbD_PRED.Text.Trim) = 0 Then
            Beep()
            MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
            Me.tbD_PRED.Focus()
            Check = False
            Exit Function

        End If

        If Len(Trim(Me.cmbNumSchet.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует номер счета.", MsgBoxStyle.Exclamation, Me.Text)
            Me.cmbNumSchet.Focus()
            Check = False
            Exit Function
        End If
        ' NPP must be present and a positive integer; empty text goes to the Else branch with its
        ' own message.
        If Len(Trim(Me.tbNPP.Text)) > 0 Then
            Try
                If CInt(Me.tbNPP.Text.Trim) <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                    Me.tbNPP.Focus()
                    Check = False
                    Exit Function
                End If
            Catch ex As Exception
                Beep()
                MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                Me.tbNPP.Focus()
                Check = False
                Exit Function
            End Try
        Else
            Beep()
            MsgBox("Отсутствует номер п/п.", MsgBoxStyle.Exclamation, Me.Text)
            Me.tbNPP.Focus()
            Check = False
            Exit Function
        End If
        If Len(Trim(Me.tbD_ZACH.Text)) = 0 Then
            Beep()
            MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
            Me.tbD_ZACH.Focus()
            Check = False
            Exit Function
        End If
        If Len(Trim(Me.cmbKODOP.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует код вида валютной операции.", MsgBoxStyle.Exclamation, Me.Text)
            Me.cmbKODOP.Focus()
            Check = False
            Exit Function
        End If
        If Len(Trim(Me.tbSUM_RUB.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует сумма платежа.", MsgBoxStyle.Exclamation, Me.Text)
            Me.tbSUM_RUB.Focus()
            Check = False
            Exit Function
        Else
            Try
                ' The text is converted to a number for the comparison with 0. Text that can't be
                ' converted throws, and the Catch returns False with no message and no focus
                ' change.
                If Me.tbSUM_RUB.Text <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                    Me.tbSUM_RUB.Focus()
                    Check = False
                    Exit Function
                End If
            Catch ex As Exception
                Check = False
                Exit Function
            End Try
        End If

        If Len(Trim(Me.cmbPS.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует № ПС.", MsgBoxStyle.Exclamation, Me.Text)
            Me.cmbPS.Focus()
            Check = False
            Exit Function
        End If
        If Len(Trim(Me.tbSUMK.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует сумма платежа в валюте цены контракта.", MsgBoxStyle.Exclamation, Me.Text)
            Me.tbSUMK.Focus()
            Check = False
            Exit Function
        Else
            Try
                ' Same rule as the ruble sum: zero or negative shows a message, while
                ' unconvertible text fails without one.
                If Me.tbSUMK.Text <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                    Me.tbSUMK.Focus()
                    Check = False
                    Exit Function
                End If
            Catch ex As Exception
                Check = False
                Exit Function
            End Try
            Try
            Catch ex As Exception
                Check = False
            End Try
        End If
    End Function
    Private Sub tbNumberSpravki_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNumberSpravki.KeyDown

        ' Enter moves focus along the chain tbNumberSpravki, tbD_PRED, cmbNumSchet, tbNPP,
        ' tbD_ZACH, cmbKODOP, tbSUM_RUB, cmbPS, cmbVALK, tbSUMK, tbKKURS, tbPrim; tbPrim leads
        ' back to cmbNumSchet.
        If e.KeyCode = Keys.Enter Then Me.tbD_PRED.Focus()

    End Sub
    Private Sub tbD_PRED_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.TextChanged
        ' Each edit passes the box to FiltrInputDate, while FormatInputDate is applied only when
        ' focus leaves it.
        FiltrInputDate(Me.tbD_PRED)

    End Sub

    Private Sub tbD_PRED_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.LostFocus
        FormatInputDate(Me.tbD_PRED)

    End Sub

    Private Sub tbD_PRED_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_PRED.KeyDown

        If e.KeyCode = Keys.Enter Then Me.cmbNumSchet.Focus()

    End Sub
    Private Sub cmbNumSchet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNumSchet.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbNPP.Focus()

    End Sub
    Private Sub tbNPP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNPP.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbD_ZACH.Focus()

    End Sub

    Private Sub tbD_ZACH_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_ZACH.GotFocus
        ' Clears any selection on entry so the first key typed doesn't replace the whole text.
        Me.tbD_ZACH.SelectionLength = 0

    End Sub
    Private Sub tbD_ZACH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_ZACH.TextChanged
        FiltrInputDate(Me.tbD_ZACH)

    End Sub

    Private Sub tbD_ZACH_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_ZACH.LostFocus
        FormatInputDate(Me.tbD_ZACH)

    End Sub

    Private Sub tbD_ZACH_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_ZACH.KeyDown

        If e.KeyCode = Keys.Enter Then Me.cmbKODOP.Focus()

    End Sub
    Private Sub cmbKODOP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbKODOP.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbSUM_RUB.Focus()

    End Sub
    Private Sub tbSUM_RUB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUM_RUB.TextChanged

        FiltrInputSum(Me.tbSUM_RUB)

    End Sub

    Private Sub tbSUM_RUB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUM_RUB.LostFocus

        FormatInputSum(Me.tbSUM_RUB)

    End Sub

    Private Sub tbSUM_RUB_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUM_RUB.GotFocus


        Me.tbSUM_RUB.SelectionLength = 0

    End Sub


    Private Sub tbSUM_RUB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUM_RUB.KeyDown

        If e.KeyCode = Keys.Enter Then Me.cmbPS.Focus()

    End Sub
    Private Sub cmbPS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbPS.KeyDown

        If e.KeyCode = Keys.Enter Then Me.cmbVALK.Focus()

    End Sub

    Private Sub tbSUMK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.TextChanged

        FiltrInputSum(Me.tbSUMK)

    End Sub

    Private Sub tbSUMK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.LostFocus
        ' After formatting, the conversion coefficient is recomputed. Currency code 643 forces a
        ' coefficient of 1 and copies the ruble sum into the contract sum. Any other code gives
        ' contract sum ÷ ruble sum with 8 decimals, so 100 ÷ 7500 gives 0.01333333.
        FormatInputSum(Me.tbSUMK)

        If Trim(Me.cmbVALK.Text) = "643" Then

            Me.tbKKURS.Text = CDec("1").ToString("N8")
            Me.tbSUMK.Text = Me.tbSUM_RUB.Text
        Else
            ' Nothing changes while either sum is blank, and a ruble sum of zero or less gives 0
            ' instead of dividing.
            If Len(Me.tbSUM_RUB.Text.Trim) > 0 And Len(Me.tbSUMK.Text.Trim) > 0 Then
                If CDec(Me.tbSUM_RUB.Text.Trim) > 0 Then
                    Me.tbKKURS.Text = (CDec(Me.tbSUMK.Text) / CDec(Me.tbSUM_RUB.Text)).ToString("N8")
                Else
                    Me.tbKKURS.Text = CDec("0").ToString("N8")
                End If
            End If
        End If
    End Sub

    Private Sub tbSUMK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.GotFocus
        Me.tbSUMK.SelectionLength = 0

    End Sub


    Private Sub tbSUMK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMK.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbKKURS.Focus()

    End Sub
    Private Sub tbKKURS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.TextChanged

        ' The coefficient shares the sum filter while typing but is formatted with FormatInputKOEF
        ' on leaving, unlike the two sums.
        FiltrInputSum(Me.tbKKURS)

    End Sub

    Private Sub tbKKURS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.LostFocus
        FormatInputKOEF(Me.tbKKURS)


    End Sub

    Private Sub tbKKURS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.GotFocus
        Me.tbKKURS.SelectionLength = 0
    End Sub


    Private Sub tbKKURS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKKURS.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbPrim.Focus()

    End Sub

    Private Sub FrmSPR_RUBD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter is marked handled in KeyPress because the focus move is already done in KeyDown.
        If e.KeyChar = Chr(13) Then e.Handled = True

    End Sub
    Private Sub cmbNumSchet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNumSchet.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub cmbKODOP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbKODOP.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub
    Private Sub cmbPS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbPS.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub cmbKODOP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.Validated
        If Len(Me.cmbKODOP.Text.Trim) <> 0 Then
            ' Typed text is reselected by exact match; when nothing matches, an error is shown and
            ' focus returns to the code.
            Me.cmbKODOP.SelectedIndex = Me.cmbKODOP.FindStringExact(Me.cmbKODOP.Text.Trim)
            If Me.cmbKODOP.SelectedIndex < 0 Then
                MsgError("Код вида валютной операции отсутствует в справочнике." & Chr(13) & Chr(10), "Сообщение")
                Me.cmbKODOP.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picking a passport replaces the currency lists with those KontraktVALWRead returns for the
    ''' row's PS_ID. It then puts the row's KVALK and NAMEV into the combos as text, and a null
    ''' KVALK leaves no code selected. An index of -1 only clears the code selection.
    ''' </summary>
    Private Sub cmbPS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPS.SelectedIndexChanged
        Dim RC As Integer, Index As Integer
        Index = Me.cmbPS.SelectedIndex
        If Index >= 0 Then
            Me.cmbVALK.Items.Clear()
            Me.cmbNameVALK.Items.Clear()
            ' The index is used directly as a DS_RUB_PS row number, so the combo items and table
            ' rows must be in the same order.
            RC = KontraktVALWRead(DS_RUB_PS.Tables(0).Rows(Index).Item("PS_ID"), Me.cmbVALK, Me.cmbNameVALK)
            If IsDBNull(DS_RUB_PS.Tables(0).Rows(Index).Item("KVALK")) Then
                Me.cmbVALK.SelectedIndex = -1
            Else
                Me.cmbVALK.Text = Trim(DS_RUB_PS.Tables(0).Rows(Index).Item("KVALK"))
            End If
            If IsDBNull(DS_RUB_PS.Tables(0).Rows(Index).Item("NAMEV")) Then
                Me.cmbNameVALK.Text = ""
            Else
                Me.cmbNameVALK.Text = Trim(DS_RUB_PS.Tables(0).Rows(Index).Item("NAMEV"))
            End If
        Else
            Me.cmbVALK.SelectedIndex = -1
        End If

    End Sub
    ''' <summary>
    ''' Typed passport text must match an item exactly, or an error is shown, focus returns and the
    ''' currency code is unselected. Clearing the passport empties both currency lists and their
    ''' text, since those items come from the passport.
    ''' </summary>
    Private Sub cmbPS_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPS.Validated
        If Len(Me.cmbPS.Text.Trim) <> 0 Then
            Me.cmbPS.SelectedIndex = Me.cmbPS.FindStringExact(Me.cmbPS.Text.Trim)
            If Me.cmbPS.SelectedIndex < 0 Then
                MsgError("Паспорт сделки не найден." & Chr(13) & Chr(10), "Сообщение")
                Me.cmbPS.Focus()
                Me.cmbVALK.SelectedIndex = -1
            End If
        Else
            Me.cmbVALK.Items.Clear()
            Me.cmbNameVALK.Items.Clear()
            Me.cmbVALK.Text = ""
            Me.cmbNameVALK.Text = ""
        End If
    End Sub


    Private Sub tbNumberSpravki_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumberSpravki.TextChanged
        FiltrInputNumber(Me.tbNumberSpravki)

    End Sub
    Private Sub tbNPP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNPP.TextChanged
        FiltrInputNumber(Me.tbNPP)

    End Sub
    ''' <summary>
    ''' The code and name combos are filled in parallel, so one index names one currency. Assigning
    ''' an index that is already current raises no further event, which stops the two handlers from
    ''' looping.
    ''' </summary>
    Private Sub cmbVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.SelectedIndexChanged
        Me.cmbNameVALK.SelectedIndex = Me.cmbVALK.SelectedIndex
    End Sub

    Private Sub cmbVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbVALK.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbSUMK.Focus()

    End Sub


    Private Sub cmbVALK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.LostFocus
        ' Repeats the 643 rule of tbSUMK_LostFocus, so the coefficient and contract sum are set as
        ' soon as the code is left, even if tbSUMK is never entered.
        If Trim(Me.cmbVALK.Text) = "643" Then

            Me.tbKKURS.Text = CDec("1").ToString("N8")
            Me.tbSUMK.Text = Me.tbSUM_RUB.Text
        End If

    End Sub

    ''' <summary>
    ''' Typed code must match an item exactly. With no passport the message asks for the passport
    ''' first, since cmbPS_Validated empties the currency lists when the passport is blank.
    ''' </summary>
    Private Sub cmbVALK_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.Validated
        If Len(Me.cmbVALK.Text.Trim) <> 0 Then
            Me.cmbVALK.SelectedIndex = Me.cmbVALK.FindStringExact(Me.cmbVALK.Text.Trim)
            If Me.cmbVALK.SelectedIndex < 0 Then
                If Len(Me.cmbPS.Text.Trim) = 0 Then
                    MsgError("Заполните № ПС." & Chr(13) & Chr(10), "Сообщение")
                Else
                    MsgError("Код валюты отсутствует в списке." & Chr(13) & Chr(10), "Сообщение")
                End If
                Me.cmbVALK.Focus()
                Me.cmbNameVALK.SelectedIndex = -1
            End If
        Else
            Me.cmbNameVALK.SelectedIndex = -1

        End If
    End Sub

    Private Sub cmbVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbVALK.KeyPress

        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub
    Private Sub cmbNameVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNameVALK.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbSUMK.Focus()

    End Sub
    Private Sub cmbNameVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameVALK.KeyPress

        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub

    Private Sub cmbNameVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALK.SelectedIndexChanged
        Me.cmbVALK.SelectedIndex = Me.cmbNameVALK.SelectedIndex
    End Sub

    ''' <summary>
    ''' Picking a number fills the date, the next free NPP from NextFreeNPP_RUB for that SPR_ID, and
    ''' the account, all from the DS_SPR row at the combo's index. The index must be 0 or more,
    ''' because Rows(-1) throws.
    ''' </summary>
    Private Sub cmbNumberSpravki_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNumberSpravki.SelectedIndexChanged
        Me.tbD_PRED.Text = Format(DS_SPR.Tables(0).Rows(Me.cmbNumberSpravki.SelectedIndex).Item("D_PRED"), "dd.MM.yyyy")
        Me.tbNPP.Text = NextFreeNPP_RUB(DS_SPR.Tables(0).Rows(Me.cmbNumberSpravki.SelectedIndex).Item("SPR_ID"))

        Me.cmbNumSchet.SelectedIndex = Me.cmbNumSchet.FindStringExact(Trim(DS_SPR.Tables(0).Rows(Me.cmbNumberSpravki.SelectedIndex).Item("N_SCHET")))
    End Sub

    Private Sub cmbNumberSpravki_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNumberSpravki.KeyDown

        If e.KeyCode = Keys.Enter Then Me.tbNPP.Focus()

    End Sub
    Private Sub cmbNumberSpravki_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNumberSpravki.KeyPress
        If e.KeyChar = Chr(13) Then e.Handled = True
    End Sub


    ''' <summary>
    ''' The tooltip shows the NAMEOP of the DS_KODOP row at the exact-match index, relying on the
    ''' table and the combo items sharing order; with no match the tooltip is emptied.
    ''' </summary>
    Private Sub cmbKODOP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.SelectedIndexChanged
        Dim idx As Integer
        idx = Me.cmbKODOP.FindStringExact(Me.cmbKODOP.Text.Trim)

        If idx >= 0 Then
            Me.ToolTipKODOP.Active = False
            Me.ToolTipKODOP.SetToolTip(Me.cmbKODOP, DS_KODOP.Tables(0).Rows(idx).Item("NAMEOP"))

            Me.ToolTipKODOP.Active = True
            Exit Sub
        End If
        Me.ToolTipKODOP.SetToolTip(Me.cmbKODOP, "")
    End Sub

    Private Sub cmbKODOP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.TextChanged
        ' Any edit clears the tooltip, so an operation name is not left showing for typed text
        ' that no longer matches.
        Me.ToolTipKODOP.SetToolTip(Me.cmbKODOP, "")

    End Sub

    Private Sub cmbKODOP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.LostFocus
        If Len(Me.cmbKODOP.Text.Trim) <> 0 Then
            ' Snaps the selection to the exact match of the typed code, or to -1 when there is
            ' none; an empty combo is left untouched.
            Me.cmbKODOP.SelectedIndex = Me.cmbKODOP.FindStringExact(Me.cmbKODOP.Text.Trim)
        End If

    End Sub

    Private Sub tbPrim_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbPrim.KeyPress

    End Sub

    Private Sub tbPrim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPrim.KeyDown

        If e.KeyCode = Keys.Enter Then Me.cmbNumSchet.Focus()

    End Sub

    Private Sub tbPrim_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPrim.TextChanged

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
End Class
