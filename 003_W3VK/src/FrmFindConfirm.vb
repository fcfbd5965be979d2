Imports System.Data.SqlClient

Partial Public Class FrmFindConfirm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the form through the designer-generated InitializeComponent; the controls that the
    ''' handlers below rely on exist only after this call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub tbN_GTD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbN_GTD.TextChanged

    End Sub

    ''' <summary>
    ''' Enter moves focus through the search fields in a fixed ring: N_GTD, KODD, VALP, SUMP, VALK,
    ''' SUMK, D_DOC_BEG, D_DOC_END, then back to N_GTD. Each KeyDown handler below adds one link of
    ''' that ring.
    ''' </summary>
    Private Sub tbN_GTD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbN_GTD.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbKODD.Focus()
        End If
    End Sub

    Private Sub tbKODD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKODD.TextChanged

    End Sub

    Private Sub tbKODD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKODD.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbVALP.Focus()
        End If
    End Sub

    Private Sub tbVALP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbVALP.TextChanged

    End Sub

    Private Sub tbVALP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbVALP.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbSUMP.Focus()
        End If
    End Sub

    Private Sub tbSUMP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMP.TextChanged

        ' FiltrInputSum runs on every edit of the amount box. FormatInputSum runs in the LostFocus
        ' handler when the user leaves the box.
        FiltrInputSum(tbSUMP)

    End Sub

    Private Sub tbSUMP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMP.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbVALK.Focus()
        End If
    End Sub

    Private Sub tbVALK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbVALK.TextChanged

    End Sub

    Private Sub tbVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbVALK.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbSUMK.Focus()
        End If
    End Sub

    Private Sub tbSUMK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.TextChanged

        FiltrInputSum(tbSUMK)

    End Sub

    Private Sub tbD_DOC_BEG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC_BEG.TextChanged

        ' The same split is used for the date boxes: FiltrInputDate runs on each edit and
        ' FormatInputDate runs on LostFocus.
        FiltrInputDate(tbD_DOC_BEG)

    End Sub

    Private Sub tbSUMK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMK.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbD_DOC_BEG.Focus()
        End If
    End Sub

    Private Sub tbD_DOC_BEG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_DOC_BEG.KeyDown
        If e.KeyCode = Keys.Enter Then
            tbD_DOC_END.Focus()
        End If
    End Sub

    Private Sub tbD_DOC_END_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC_END.TextChanged

        FiltrInputDate(tbD_DOC_END)

    End Sub

    Private Sub tbD_DOC_END_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_DOC_END.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The last date field wraps focus back to the first search field, closing the Enter
            ' ring.
            tbN_GTD.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Steps forward to the next found document. The shared arrays hold one slot more than the
    ''' number of rows found, so UBound equals the row count and valid indexes run from 0 to UBound
    ''' - 1.
    ''' </summary>
    Private Sub btnFindDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindDown.Click
        intCurFindINDX = intCurFindINDX + 1
        ' Clamps to the last filled slot. For example, with 3 rows (UBound 3) at index 2, a click
        ' leaves the index at 2.
        If intCurFindINDX > UBound(aFindNPP) - 1 Then
            intCurFindINDX = UBound(aFindNPP) - 1
        End If
        ' Reaching the last result disables further downward steps.
        If intCurFindINDX = UBound(aFindNPP) - 1 Then
            btnFindDown.Enabled = False
        End If
        ' Once there are at least two results, any step down leaves a previous entry, so Up
        ' becomes available.
        If UBound(aFindNPP) > 1 Then
            btnFindUp.Enabled = True
        End If
        ' The resident combo box is always synced to the current hit. The SPR_CONFIRM combo box
        ' and grid are synced only when intStateFrmSPR_CONFIRM equals gWinStateNormal.
        ChangeResidentInComboBox(aFindRESIDENT_ID(intCurFindINDX))
        If intStateFrmSPR_CONFIRM = gWinStateNormal Then
            ChangeSPR_CONFIRM_InComboBox(aFindSPR_ID(intCurFindINDX))
            ChangeSPR_CONFIRM_InGrid(aFindNPP(intCurFindINDX))
        End If
    End Sub

    Private Sub FrmFindConfirm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbN_GTD.Focus()
    End Sub

    Private Sub tbD_DOC_BEG_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC_BEG.LostFocus

        FormatInputDate(tbD_DOC_BEG)

    End Sub

    Private Sub tbD_DOC_END_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC_END.LostFocus

        FormatInputDate(tbD_DOC_END)

    End Sub

    Private Sub tbSUMP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMP.LostFocus

        FormatInputSum(tbSUMP)

    End Sub

    Private Sub tbSUMK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.LostFocus

        FormatInputSum(tbSUMK)

    End Sub

    ''' <summary>
    ''' Runs on every activation, not just the first one. Returning to the form therefore resets
    ''' navigation to index 0 with both arrows off, even though the arrays still hold the previous
    ''' results.
    ''' </summary>
    Private Sub FrmFindConfirm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        btnFindDown.Enabled = False
        btnFindUp.Enabled = False
        intCurFindINDX = 0

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Enter is marked handled at form level, so the KeyDown focus moves are the only effect of
    ''' pressing it.
    ''' </summary>
    Private Sub FrmFindConfirm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs a search through the SPR_CONFIRM_FIND procedure. It fills the four parallel aFind
    ''' arrays from the result rows, shows the first hit, and sets the arrow buttons from the hit
    ''' count.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim viDS As New DataSet
        Dim viSqlAdapter As SqlDataAdapter
        Dim viSqlCommand As SqlCommand
        Dim viCount As Integer

        ' The navigation state is reset before validation, so a rejected or failed search leaves
        ' both arrows disabled.
        btnFindDown.Enabled = False
        btnFindUp.Enabled = False
        intCurFindINDX = 0

        ' Each array shrinks to a single slot, giving UBound 0. The Select Case below reads that
        ' as no results.
        ReDim aFindRESIDENT_ID(0)
        ReDim aFindPS_ID(0)
        ReDim aFindSPR_ID(0)
        ReDim aFindNPP(0)

        If Check() = True Then
            Try
                ' The bank id, both sums, and both dates are formatted into the command text by
                ' the FormatSumForSQL and FormatDateForSQL helpers. The free-text fields and NSET
                ' are passed as parameters instead.
                viSqlCommand = New SqlCommand("EXECUTE SPR_CONFIRM_FIND @BANK_ID     = " & gBANK_ID & _
                                              ", @N_GTD       = @N_GTD" & _
                                              ", @KODD        = @KODD" & _
                                              ", @VALK        = @VALK" & _
                                              ", @SUMK        = " & FormatSumForSQL(tbSUMK.Text.Trim) & _
                                              ", @VALP        = @VALP" & _
                                              ", @SUMP        = " & FormatSumForSQL(tbSUMP.Text.Trim) & _
                                              ", @D_DOC_BEG   = " & FormatDateForSQL(tbD_DOC_BEG.Text) & _
                                              ", @D_DOC_END   = " & FormatDateForSQL(tbD_DOC_END.Text) & _
                                              ", @NSET        = @NSET" _
                                              , gConString)
                ' A blank field, after trimming, is sent as DBNull.Value rather than an empty
                ' string.
                viSqlCommand.Parameters.AddWithValue("@N_GTD", IIf(Len(Trim(tbN_GTD.Text)) = 0, DBNull.Value, Trim(tbN_GTD.Text)))
                viSqlCommand.Parameters.AddWithValue("@KODD", IIf(Len(Trim(tbKODD.Text)) = 0, DBNull.Value, Trim(tbKODD.Text)))
                viSqlCommand.Parameters.AddWithValue("@VALK", IIf(Len(Trim(tbVALK.Text)) = 0, DBNull.Value, Trim(tbVALK.Text)))
                viSqlCommand.Parameters.AddWithValue("@VALP", IIf(Len(Trim(tbVALP.Text)) = 0, DBNull.Value, Trim(tbVALP.Text)))
                viSqlCommand.Parameters.AddWithValue("@NSET", gUserNSet)

                viSqlAdapter = New SqlDataAdapter(viSqlCommand)

                viSqlAdapter.Fill(viDS)

                If viDS.Tables(0).Rows.Count = 0 Then
                    '---------------------------------- поиск не получился
                    MsgBox("Подтверждающий документ не найден. Проверьте контекст поиска.", MsgBoxStyle.Information, Me.Text)
                    tbN_GTD.Focus()
                Else
                    '------------------------------- поиск получился
                    ReDim aFindRESIDENT_ID(0)
                    ReDim aFindPS_ID(0)
                    ReDim aFindSPR_ID(0)
                    ReDim aFindNPP(0)

                    ' Fills the arrays row by row. Each pass grows every array to viCount + 1 and
                    ' writes slot viCount, so after n rows UBound is n. For example, 2 rows give
                    ' UBound 2, with slots 0 and 1 filled and slot 2 left at 0.
                    For viCount = 0 To viDS.Tables(0).Rows.Count - 1
                        ReDim Preserve aFindRESIDENT_ID(viCount + 1)
                        ReDim Preserve aFindPS_ID(viCount + 1)
                        ReDim Preserve aFindSPR_ID(viCount + 1)
                        ReDim Preserve aFindNPP(viCount + 1)

                        ' CInt throws on a DBNull or non-numeric column value. The Catch below
                        ' then reports the error, and the arrays stay partly filled.
                        aFindRESIDENT_ID(viCount) = CInt(viDS.Tables(0).Rows(viCount).Item("RESIDENT_ID"))
                        aFindPS_ID(viCount) = CInt(viDS.Tables(0).Rows(viCount).Item("PS_ID"))
                        aFindSPR_ID(viCount) = CInt(viDS.Tables(0).Rows(viCount).Item("SPR_ID"))
                        aFindNPP(viCount) = CInt(viDS.Tables(0).Rows(viCount).Item("NPP"))

                    Next
                End If

            Catch myError As Exception
                ' Exit Sub skips the display and button logic, so both arrows stay disabled from
                ' the reset above.
                MsgError("Ошибка при поиске Подтверждающего документа." & Chr(13) & Chr(10) & myError.ToString, Me.Text) ' вывод ошибки
                Exit Sub
            Finally
                ' The Finally block closes the shared connection on success, on error, and on the
                ' Exit Sub in Catch.
                gConString.Close()
            End Try

            ' The first hit is shown only when results exist and aRESIDENT_ID has an entry past
            ' index 0. Both UBound tests are evaluated because the code uses And.
            If UBound(aFindRESIDENT_ID) > 0 And UBound(aRESIDENT_ID) > 0 Then
                intCurFindINDX = 0
                ChangeResidentInComboBox(aFindRESIDENT_ID(0))
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then
                    ChangeSPR_CONFIRM_InComboBox(aFindSPR_ID(0))
                    ChangeSPR_CONFIRM_InGrid(aFindNPP(0))
                End If
            End If

            ' The arrow state depends on the hit count. With zero or one hit there is nothing to
            ' navigate. With two or more hits, only Down starts enabled, because the view is on
            ' index 0.
            Select Case UBound(aFindNPP)
                Case 0
                    btnFindDown.Enabled = False
                    btnFindUp.Enabled = False
                Case 1
                    btnFindDown.Enabled = False
                    btnFindUp.Enabled = False
                Case Is > 1
                    btnFindDown.Enabled = True
                    btnFindUp.Enabled = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns False and focuses the offending field when no criterion is entered or when the date
    ''' range runs backwards. Otherwise it returns True.
    ''' </summary>
    Private Function Check() As Boolean
        '---------------------------------------------------------------
        ' Выполняет проверку контекста
        '---------------------------------------------------------------

        Check = True

        ' All eight fields are tested after trimming. A single non-blank field, including just one
        ' date bound, is enough to pass.
        If Len(Trim(tbN_GTD.Text)) = 0 And Len(Trim(tbKODD.Text)) = 0 And Len(Trim(tbVALP.Text)) = 0 And Len(Trim(tbSUMP.Text)) = 0 _
        And Len(Trim(tbVALK.Text)) = 0 And Len(Trim(tbSUMK.Text)) = 0 And Len(Trim(tbD_DOC_BEG.Text)) = 0 And Len(Trim(tbD_DOC_END.Text)) = 0 Then
            Check = False
            MsgBox("Контекст поиска не указан.", MsgBoxStyle.Information, Me.Text)
            tbN_GTD.Focus()
            Exit Function
        End If

        ' The range is checked only when both bounds are given. The dates are compared through
        ' FormatDateForEqual, not as raw text.
        If Len(tbD_DOC_BEG.Text.Trim) <> 0 And Len(tbD_DOC_END.Text.Trim) <> 0 Then
            If FormatDateForEqual(tbD_DOC_BEG.Text) > FormatDateForEqual(tbD_DOC_END.Text) Then
                Check = False
                MsgBox("Неверный диапазон дат.", MsgBoxStyle.Information, Me.Text)
                tbD_DOC_BEG.Focus()
                Exit Function
            End If
        End If

    End Function

    ''' <summary>
    ''' Mirrors btnFindDown_Click. For example, with 3 results at index 1, a click moves to 0,
    ''' disables Up, and re-enables Down.
    ''' </summary>
    Private Sub btnFindUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindUp.Click
        intCurFindINDX = intCurFindINDX - 1
        If intCurFindINDX < 0 Then
            intCurFindINDX = 0
        End If
        If intCurFindINDX = 0 Then
            btnFindUp.Enabled = False
        End If
        ' With two or more results, a step up always leaves a later entry, so Down is turned back
        ' on.
        If UBound(aFindNPP) > 1 Then
            btnFindDown.Enabled = True
        End If
        ' Applies the same display sync as a downward step, for the newly selected index.
        ChangeResidentInComboBox(aFindRESIDENT_ID(intCurFindINDX))
        If intStateFrmSPR_CONFIRM = gWinStateNormal Then
            ChangeSPR_CONFIRM_InComboBox(aFindSPR_ID(intCurFindINDX))
            ChangeSPR_CONFIRM_InGrid(aFindNPP(intCurFindINDX))
        End If
    End Sub

End Class
