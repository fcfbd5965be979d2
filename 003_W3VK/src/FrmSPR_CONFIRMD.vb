' Edits the note of one project confirming document, the row currently selected in
' FrmSPR_CONFIRM's grid under the certificate chosen in that form's combo box. Load fills the
' lookup combo boxes through VK readers and disables every data field except tbPrim. It then calls
' Read_SPR_CONFIRM, which copies the grid row into the controls, so the lists must be filled
' before that call. cmdAdd_Click sends the certificate number, record number and note to a stored
' procedure and turns its RC code into a message. On success it refreshes the parent list and
' reselects the certificate by rebuilding its display text. The parent's FCombobox.SelectedIndex
' indexes the parallel W3_VK.REFRESH arrays, and FGrid.CurrentRowIndex picks the row, so both must
' be set before this form opens. Paired code and name combo boxes mirror each other's index, and
' Enter moves focus along a fixed field chain.
Imports System.Data.SqlClient

Public Class FrmSPR_CONFIRMD

   Public Sub New()
      MyBase.New()

      'Этот вызов является обязательным для конструктора форм Windows.
      InitializeComponent()

      'Добавьте все инициализирующие действия после вызова InitializeComponent()

   End Sub

   ''' <summary>
   ''' Each fill below runs before Read_SPR_CONFIRM because that method selects items by searching
   ''' these lists; on an empty list every search gives -1. The parent combo must have a selection,
   ''' since its index is used directly as an array subscript here and when reading the row.
   ''' </summary>
   Private Sub FrmSPR_CONFIRMD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Dim i As Integer

      cmbKODD.Items.Clear()
      ' The reader's integer result decides the initial selection: zero leaves nothing selected.
      ' Any selection made here is replaced from the grid row afterwards.
      i = VK.Read_CONFIRM_DOC(cmbKODD)
      If i = 0 Then cmbKODD.SelectedIndex = -1

      cmbVALP.Items.Clear()
      cmbNameVALP.Items.Clear()
      ' Codes and names are filled together by one call, so the same index in cmbVALP and
      ' cmbNameVALP refers to the same currency; the SelectedIndexChanged handlers depend on this.
      i = VK.VALWRead_For_2(cmbVALP, cmbNameVALP)
      If i = 0 Then
         cmbVALP.SelectedIndex = -1
         cmbNameVALP.SelectedIndex = -1
      End If

      cmbVALK.Items.Clear()
      cmbNameVALK.Items.Clear()
      ' Contract currencies are read for the payment passport id stored at the parent combo's
      ' selected index, so the list depends on which certificate is chosen there.
      i = VK.KontraktVALWRead(W3_VK.REFRESH.aSPR_ID_PS_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex), cmbVALK, cmbNameVALK)
      ' Unlike the other lists, a zero result selects the first item here; Read_SPR_CONFIRM
      ' overrides it from grid column 7.
      If i = 0 Then cmbVALK.SelectedIndex = 0

      cmbTYPE.Items.Clear()
      ' Column 9 of the grid is matched with FindStringExact against these full texts, so a stored
      ' value must equal the whole item text, for example "2 - Импорт", to be selected.
      cmbTYPE.Items.Add("1 - Экспорт")
      cmbTYPE.Items.Add("2 - Импорт")
      cmbTYPE.Items.Add("3 - Услуги резидента")
      cmbTYPE.Items.Add("4 - Услуги нерезидента")
      cmbTYPE.SelectedIndex = -1
      ' Takes the last 23 characters of the parent item text: for a 70-character item, Mid starts
      ' at 70 - 22 = 48 and reads characters 48 to 70. The tail after "по ПС № " holds the
      ' passport number; Check reads its 20th character and cmdAdd_Click appends it when
      ' rebuilding the item text.
      LN_PS.Text = Mid(CStr(FrmSPR_CONFIRM.FCombobox.SelectedItem), Len(FrmSPR_CONFIRM.FCombobox.SelectedItem) - 22, 23)
      LN_PS.Refresh()

      ' The form is put into correction mode: only tbPrim is left out of this list of disabled
      ' fields, and it is the only user-edited value that cmdAdd_Click sends.
      Me.Text = "Коррекция проекта подтверждающего документа"
      cmdAdd.Text = "Записать"
      tbNumberSpravki.Enabled = False
      tbD_PRED.Enabled = False
      tbNPP.Enabled = False
      tbD_DOC.Enabled = False
      cmbKODD.Enabled = False
      tbN_GTD.Enabled = False
      cmbVALP.Enabled = False
      cmbNameVALP.Enabled = False
      tbSUMP.Enabled = False
      cmbVALK.Enabled = False
      cmbNameVALK.Enabled = False
      tbSUMK.Enabled = False
      tbKKURS.Enabled = False
      cmbTYPE.Enabled = False
      tbPrimCl.Enabled = False
      tbStatus.Enabled = False
      chkKOR.Enabled = False

      ' Runs last so the lists filled above can be searched for the row's codes.
      Call Read_SPR_CONFIRM()

   End Sub

   ''' <summary>
   ''' Copies the current grid row into the controls by column: 0 record number, 1 document kind
   ''' code, 2 document date, 3 customs declaration number, 4 document sum, 5 document currency, 6
   ''' contract sum, 7 contract currency, 8 correction flag, 9 contract detail type, 10 note, 11
   ''' client note, 12 status. A DBNull cell gives an empty text or no selection.
   ''' </summary>
   Private Sub Read_SPR_CONFIRM()


      ' aSPR_ID is read at the same index as the parent combo item, so that array and the combo
      ' items must stay in the same order.
      tbNumberSpravki.Text = CStr(W3_VK.REFRESH.aSPR_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex))
      ' Reads 11 characters starting 42 from the end of the parent item text, for example
      ' characters 29 to 39 of a 70-character item; this depends on the fixed-width tail that
      ' follows the date, so changing that text format shifts this value and LN_PS.
      tbD_PRED.Text = Mid(CStr(FrmSPR_CONFIRM.FCombobox.SelectedItem), Len(FrmSPR_CONFIRM.FCombobox.SelectedItem) - 41, 11)

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 0)) = True Then
         tbNPP.Text = ""
      Else
         tbNPP.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 0)))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 2)) = True Then
         tbD_DOC.Text = ""
      Else
         ' Stored as dd.MM.yyyy, the form Check expects when comparing against today's date.
         tbD_DOC.Text = Format(CDate(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 2)), "dd.MM.yyyy")
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 1)) = True Then
         cmbKODD.SelectedIndex = -1
      Else
         ' FindString matches by prefix, so a stored code such as "01" selects the first item
         ' whose text starts with it; the currency lists use exact matching instead.
         cmbKODD.SelectedIndex = cmbKODD.FindString(Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 1))))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 3)) = True Then
         tbN_GTD.Text = ""
      Else
         tbN_GTD.Text = CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 3))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 5)) = True Then
         cmbVALP.SelectedIndex = -1
         cmbVALP.Text = ""
      Else
         ' Setting the code index raises cmbVALP_SelectedIndexChanged, which moves cmbNameVALP to
         ' the same index, so the currency name follows without a separate lookup.
         cmbVALP.SelectedIndex = cmbVALP.FindStringExact(Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 5))))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 4)) = True Then
         tbSUMP.Text = ""
      Else
         tbSUMP.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 4)))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 6)) = True Then
         tbSUMK.Text = ""
      Else
         tbSUMK.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 6)))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 7)) = True Then
         cmbVALK.SelectedIndex = -1
      Else
         cmbVALK.SelectedIndex = cmbVALK.FindStringExact(Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 7))))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 8)) = True Then
         ' Any non-null value in column 8 checks the box, whatever its content.
         chkKOR.Checked = False
      Else
         chkKOR.Checked = True
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 9)) = True Then
         cmbTYPE.SelectedIndex = -1
      Else
         cmbTYPE.SelectedIndex = cmbTYPE.FindStringExact(Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 9))))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 10)) = True Then
         tbPrim.Text = ""
      Else
         tbPrim.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 10)))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 11)) = True Then
         tbPrimCl.Text = ""
      Else
         tbPrimCl.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 11)))
      End If

      If IsDBNull(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 12)) = True Then
         tbStatus.Text = ""
      Else
         tbStatus.Text = Trim(CStr(FrmSPR_CONFIRM.FGrid.Item(FrmSPR_CONFIRM.FGrid.CurrentRowIndex, 12)))
         ' For either of the two "in work" statuses the note box is disabled as well, leaving no
         ' editable field; the save button still sends the values already shown.
         If Trim(tbStatus.Text) = "В работе (первичный)" Or Trim(tbStatus.Text) = "В работе (повторный)" Then
            tbPrim.Enabled = False
         End If
      End If

   End Sub

   Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
      Dim ds As New DataSet
      Dim Adapter As SqlDataAdapter
      Dim rc As Integer

      Try
         Dim Command As New SqlCommand( _
            "EXECUTE W3_SPR_CONFIRM_PROJECT_UPDATE_VK  @BANK_ID       = " & CStr(gBANK_ID) & _
            ", @RESIDENT_ID   = " & CStr(gCurID.RESIDENT_ID) & _
            ", @PS_ID            = " & CStr(W3_VK.REFRESH.aSPR_ID_PS_ID(FrmSPR_CONFIRM.FCombobox.SelectedIndex)) & _
             ",  @SPR_ID_PROJECT        = @SPR_ID_PROJECT" & _
            ", @NPP           = @NPP" & _
            ", @PRIM_OPER         = @PRIM_OPER" & _
            ", @RC            = 0" _
            , gConString)
         ' AddWithValue types these parameters from the trimmed text strings; the server converts
         ' them to the procedure's own parameter types.
         Command.Parameters.AddWithValue("@SPR_ID_PROJECT", tbNumberSpravki.Text.Trim())
         Command.Parameters.AddWithValue("@NPP", tbNPP.Text.Trim())
         ' An empty or blank note is sent as DBNull so the procedure receives NULL instead of an
         ' empty string.
         Command.Parameters.AddWithValue("@PRIM_OPER", IIf(Len(Trim(tbPrim.Text)) = 0, DBNull.Value, Trim(tbPrim.Text)))
         Adapter = New SqlDataAdapter(Command)

         ds.Clear()
         ' Fill opens the command's connection if it is closed and fills ds with the procedure's
         ' result set.
         Adapter.Fill(ds)
         ' If the procedure returns no row, Rows(0) throws and the Catch block reports a general
         ' error; otherwise a value such as 130 selects the matching message below.
         rc = CType(ds.Tables(0).Rows(0)("RC"), Integer)

         Select Case rc
            Case 0
               Call W3_VK.REFRESH.FillSPR_CONFIRM_Project(gCurID.RESIDENT_ID)
               ' The item text must match the parent's format exactly, including the two spaces
               ' before "от" and before "по"; if nothing matches, FindStringExact gives -1 and the
               ' parent is left with no selection.
               FrmSPR_CONFIRM.FCombobox.SelectedIndex = FrmSPR_CONFIRM.FCombobox.FindStringExact("Проект справки № " & tbNumberSpravki.Text.Trim() & "  от " & tbD_PRED.Text.Trim() & "  по ПС № " & Trim(LN_PS.Text))
               MsgBox("Изменения внесены.", MsgBoxStyle.Information, Me.Text)
            ' Each error code shows its message, moves focus to the related field where there is
            ' one, and leaves the sub; the Finally block still closes the connection.
            Case 10 : Call MsgError("Ошибка при редактировании подтверждающего документа." & vbCrLf, Me.Text) : Exit Sub
            Case 40 : Call MsgError("Код валюты отсутствует в справочнике." & vbCrLf, Me.Text) : cmbVALP.Focus() : Exit Sub
            Case 60 : Call MsgError("Код вида документа отсутствует в справочнике." & vbCrLf, Me.Text) : cmbKODD.Focus() : Exit Sub
            Case 70 : Call MsgError("Код таможни отсутствует в справочнике." & vbCrLf, Me.Text) : tbN_GTD.Focus() : Exit Sub
            Case 100 : Call MsgError("Ошибка при регистрации события." & vbCrLf, Me.Text) : Exit Sub
            Case 130 : Call MsgError("Дублирование порядкового номера записи в справке." & vbCrLf, Me.Text) : tbNPP.Focus() : Exit Sub
            Case 140 : Call MsgError("Дублирование номера ГТД в справке." & vbCrLf & "Подтверждающий документ с таким номером ГТД уже есть в базе данных." & vbCrLf, Me.Text) : tbN_GTD.Focus() : Exit Sub
         End Select

         ' Reached only for code 0 or a code not listed above, since every listed error case exits
         ' first; an unlisted code shows no message.
         tbNPP.Focus()

      Catch ex As Exception
         Call MsgError("Ошибка при изменении подтверждающего документа." & vbCrLf & ex.ToString(), Me.Text)
         Exit Sub

      Finally
         ' Runs on success, on each Exit Sub in the Select Case and after the Catch, so the shared
         ' connection is closed in every path.
         gConString.Close()
      End Try

   End Sub

   ''' <summary>
   ''' Returns True only if every rule holds; on the first failure it beeps, shows a message,
   ''' focuses the field and returns False. The nesting means later rules are only checked once
   ''' earlier ones pass, even where Check is set to False without Exit Function. Rules: positive
   ''' integer certificate and record numbers; dates present and not after today; document kind
   ''' present; customs declaration required for kinds 01–03 and forbidden otherwise; both
   ''' currencies known; both sums and the cross rate positive; cross rate consistent with the
   ''' currencies and sums.
   ''' </summary>
   Private Function Check() As Boolean

      Dim i As Integer
      Dim j As Double

      Check = True

      If Len(Trim(tbNumberSpravki.Text)) = 0 Then
         Beep()
         MsgBox("Отсутствует номер справки о подтверждающих документах.", MsgBoxStyle.Exclamation, Me.Text)
         tbNumberSpravki.Focus()
         Check = False : Exit Function
      Else
         Try
            ' CType throws on text such as "12a" or on an integer overflow; the Catch gives the
            ' same message as a value of zero or less.
            i = CType(tbNumberSpravki.Text.Trim(), Integer)
            If i <= 0 Then
               Beep()
               MsgBox("Некорректное значение номера справки.", MsgBoxStyle.Exclamation, Me.Text)
               tbNumberSpravki.Focus()
               Check = False : Exit Function
            End If
         Catch ex As Exception
            Beep()
            MsgBox("Некорректное значение номера справки", MsgBoxStyle.Exclamation, Me.Text)
            tbNumberSpravki.Focus()
            Check = False : Exit Function
         End Try
      End If

      If Len(tbD_PRED.Text.Trim) = 0 Then
         Beep()
         MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
         tbD_PRED.Focus()
         Check = False
      Else
         ' Both sides pass through FormatDateForEqual, so today's date is first formatted as
         ' dd.MM.yyyy to match the text box before comparison.
         If FormatDateForEqual(tbD_PRED.Text.Trim) > FormatDateForEqual(Format(System.DateTime.Now, "dd.MM.yyyy")) Then
            Beep()
            MsgBox("Дата справки д.б. не больше текущей даты.", MsgBoxStyle.Exclamation, Me.Text)
            tbD_PRED.Focus()
            Check = False
         Else

            If Len(Trim(tbNPP.Text)) > 0 Then
               Try
                  i = CType(tbNPP.Text.Trim(), Integer)
                  If i <= 0 Then
                     Beep()
                     MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                     tbNPP.Focus()
                     Check = False : Exit Function
                  End If
               Catch ex As Exception
                  Beep()
                  MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                  tbNPP.Focus()
                  Check = False : Exit Function
               End Try
            Else
               Beep()
               MsgBox("Отсутствует номер п/п.", MsgBoxStyle.Exclamation, Me.Text)
               tbNPP.Focus()
               Check = False : Exit Function
            End If

            If Len(Trim(tbD_DOC.Text)) = 0 Then
               Beep()
               MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
               tbD_DOC.Focus()
               Check = False
            Else
               If FormatDateForEqual(Me.tbD_DOC.Text.Trim) > FormatDateForEqual(Format(System.DateTime.Now, "dd.MM.yyyy")) Then
                  Beep()
                  MsgBox("Дата документа д.б. не больше текущей даты.", MsgBoxStyle.Exclamation, Me.Text)
                  tbD_DOC.Focus()
                  Check = False
               Else

                  If Len(Trim(cmbKODD.Text)) = 0 Then
                     Beep()
                     MsgBox("Отсутствует код вида документа.", MsgBoxStyle.Exclamation, Me.Text)
                     cmbKODD.Focus()
                     Check = False
                  Else
                     ' The document kind text is compared with "01", "02" and "03" exactly, so the
                     ' combo text must be the bare code for a declaration to be required.
                     If cmbKODD.Text.Trim = "01" Or cmbKODD.Text.Trim = "02" Or cmbKODD.Text.Trim = "03" Then
                        If Len(tbN_GTD.Text.Trim) = 0 Then
                           Beep()
                           MsgBox("Отсутствует номер таможенной декларации.", MsgBoxStyle.Exclamation, Me.Text)
                           tbN_GTD.Focus()
                           Check = False : Exit Function
                        Else
                           ' CheckGTD is responsible for its own message; this branch only moves
                           ' focus and fails.
                           If Not CheckGTD(tbN_GTD.Text.Trim) Then
                              tbN_GTD.Focus()
                              Check = False : Exit Function
                           End If
                        End If

                     Else
                        If Len(tbN_GTD.Text.Trim) <> 0 Then
                           Beep()
                           MsgBox("Номер таможенной декларации указывается, если коды вида документа 01-03.", MsgBoxStyle.Exclamation, Me.Text)
                           tbN_GTD.Focus()
                           Check = False : Exit Function
                        End If
                     End If

                     If Len(Trim(cmbVALP.Text)) = 0 Then
                        Beep()
                        MsgBox("Отсутствует код валюты документа.", MsgBoxStyle.Exclamation, Me.Text)
                        cmbVALP.Focus()
                        Check = False
                     Else
                        ' An empty name box means the typed code found no entry, since the name
                        ' follows the code's index.
                        If Len(Trim(cmbNameVALP.Text)) = 0 Then
                           Beep()
                           MsgBox("Код валюты документа отсутствует в справочнике.", MsgBoxStyle.Exclamation, Me.Text)
                           cmbVALP.Focus()
                           Check = False
                        Else
                           If Len(Trim(tbSUMP.Text)) = 0 Then
                              Beep()
                              MsgBox("Отсутствует сумма по документу.", MsgBoxStyle.Exclamation, Me.Text)
                              tbSUMP.Focus()
                              Check = False
                           Else
                              Try
                                 j = CDbl(tbSUMP.Text)
                                 If j <= 0 Then
                                    Beep()
                                    MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                                    tbSUMP.Focus()
                                    Check = False : Exit Function
                                 End If
                              Catch ex As Exception
                                 ' A sum that CDbl cannot convert fails without a message or focus
                                 ' change.
                                 Check = False : Exit Function
                              End Try

                              If Len(Trim(cmbVALK.Text)) = 0 Then
                                 Beep()
                                 MsgBox("Отсутствует код валюты цены контракта.", MsgBoxStyle.Exclamation, Me.Text)
                                 cmbVALK.Focus()
                                 Check = False
                              Else
                                 If Len(Trim(cmbNameVALK.Text)) = 0 Then
                                    Beep()
                                    MsgBox("Код валюты документа отсутствует в справочнике.", MsgBoxStyle.Exclamation, Me.Text)
                                    cmbVALK.Focus()
                                    Check = False
                                 Else
                                    If Len(Trim(tbSUMK.Text)) = 0 Then
                                       Beep()
                                       MsgBox("Отсутствует сумма документа в валюте цены контракта.", MsgBoxStyle.Exclamation, Me.Text)
                                       tbSUMK.Focus()
                                       Check = False
                                    Else
                                       Try
                                          j = CDbl(tbSUMK.Text)
                                          If j <= 0 Then
                                             Beep()
                                             MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                                             tbSUMK.Focus()
                                             Check = False : Exit Function
                                          End If
                                       Catch ex As Exception
                                          Check = False : Exit Function
                                       End Try

                                       If Len(tbKKURS.Text.Trim) = 0 Then
                                          Beep()
                                          MsgBox("Не заполнен кросскурс.", MsgBoxStyle.Exclamation, Me.Text)
                                          tbKKURS.Focus()
                                          Check = False
                                       Else
                                          Try
                                             j = CDbl(tbKKURS.Text)
                                             If j <= 0 Then
                                                Beep()
                                                MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                                                tbKKURS.Focus()
                                                Check = False : Exit Function
                                             End If
                                          Catch ex As Exception
                                             Check = False : Exit Function
                                          End Try

                                          ' A currency and cross-rate pair is rejected when the
                                          ' codes match but the rate is not 1, for example 840 and
                                          ' 840 with 1.5, or when the codes differ and the rate is
                                          ' exactly 1, for example 978 and 840 with 1.
                                          If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) And CDbl(tbKKURS.Text) <> 1 Then
                                             Check = False
                                             Beep()
                                             MsgBox("Некорректное значение кросскурса. " & Chr(13) + Chr(10) & "Кросскурс должен быть = 1 т.к. код валюты документа и код валюты цены контракта совпадают.", MsgBoxStyle.Exclamation, Me.Text)
                                             tbKKURS.Focus()
                                          Else
                                             If Trim(cmbVALP.Text) <> Trim(cmbVALK.Text) And CDbl(tbKKURS.Text) = 1 Then
                                                Check = False
                                                Beep()
                                                MsgBox("Некорректное значение кросскурса. " & Chr(13) + Chr(10) & "Кросскурс не должен быть = 1 т.к. код валюты документа и код валюты цены контракта не совпадают.", MsgBoxStyle.Exclamation, Me.Text)
                                                tbKKURS.Focus()
                                             Else
                                                ' Reached with different currencies and a rate other
                                                ' than 1, or the same currency and rate 1. Equal
                                                ' sums with a rate other than 1 fail (100 and 100 at
                                                ' 1.1); different sums fail when the currency is the
                                                ' same and the rate is 1 (100 and 120 at 1).
                                                If CDbl(Trim(tbSUMK.Text)) = CDbl(Trim(tbSUMP.Text)) And CDbl(tbKKURS.Text) <> 1 Then
                                                   Check = False
                                                   Beep()
                                                   MsgBox("Одинаковые значения суммы документа в валюте документа и в валюте цены контракта при разных валютах и кросскурсе <> 1.", MsgBoxStyle.Exclamation, Me.Text)
                                                   tbSUMK.Focus()
                                                ElseIf CDbl(Trim(tbSUMK.Text)) <> CDbl(Trim(tbSUMP.Text)) And CDbl(tbKKURS.Text) = 1 And Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
                                                   Check = False
                                                   Beep()
                                                   MsgBox("Разные значения суммы документа в валюте платежа и в валюте цены контракта при одинаковых валютах и кросскурсе = 1.", MsgBoxStyle.Exclamation, Me.Text)
                                                   tbSUMK.Focus()
                                                Else
                                                   ' The correction flag is only accepted together with
                                                   ' a customs declaration number.
                                                   If chkKOR.Checked = True Then

                                                      If Len(tbN_GTD.Text.Trim) = 0 Then
                                                         Beep()
                                                         MsgBox("При отсутствии таможенной декларации, признак корректировки записи не проставляется.", MsgBoxStyle.Exclamation, Me.Text)
                                                         chkKOR.Focus()
                                                         Check = False : Exit Function
                                                      End If

                                                   End If

                                                   If Len(LN_PS.Text.Trim) <> 0 Then
                                                      ' A "9" in the 20th character of the trimmed
                                                      ' passport number requires a contract detail type,
                                                      ' which the message calls a mixed contract; an empty
                                                      ' LN_PS skips this rule.
                                                      If Mid(LN_PS.Text.Trim, 20, 1) = "9" And cmbTYPE.SelectedIndex = -1 Then
                                                         Beep()
                                                         MsgBox("Определите детализацию для смешанного контракта.", MsgBoxStyle.Exclamation, Me.Text)
                                                         cmbTYPE.Focus()
                                                         Check = False
                                                      Else
                                                      End If
                                                   Else
                                                   End If

                                                End If
                                             End If
                                          End If
                                       End If

                                    End If

                                 End If

                              End If

                           End If

                        End If

                     End If

                  End If

               End If

            End If

         End If

      End If

   End Function

   ''' <summary>
   ''' Prepares the form for the next document: it switches the title to add mode, raises the record
   ''' number by one (for example "5" becomes "6", while non-numeric text becomes empty) and clears
   ''' the document fields. Contract currency, detail type and client note keep their values.
   ''' </summary>
   Private Function ClsFields()
      Me.Text = "Добавление подтверждающего документа"
      tbNumberSpravki.Enabled = False
      tbD_PRED.Enabled = False
      Try
         tbNPP.Text = CStr(CDbl(tbNPP.Text) + 1)
      Catch ex As Exception
         tbNPP.Text = ""
      End Try
      tbD_DOC.Text = ""
      cmbKODD.SelectedIndex = -1
      tbN_GTD.Text = ""
      cmbVALP.Text = ""
      cmbVALP.SelectedIndex = -1
      tbSUMP.Text = ""
      tbSUMK.Text = ""
      tbKKURS.Text = ""
      tbPrim.Text = ""
      chkKOR.Checked = False
   End Function

   ''' <summary>
   ''' Date boxes filter characters while typing through FiltrInputDate and are reformatted through
   ''' FormatInputDate when focus leaves.
   ''' </summary>
   Private Sub tbD_PRED_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.TextChanged
      FiltrInputDate(tbD_PRED)
   End Sub

   Private Sub tbD_PRED_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.LostFocus
      FormatInputDate(tbD_PRED)
   End Sub


   Private Sub tbD_DOC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC.TextChanged
      FiltrInputDate(tbD_DOC)
   End Sub

   Private Sub tbD_DOC_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC.LostFocus
      FormatInputDate(tbD_DOC)
   End Sub

   ''' <summary>
   ''' Enter moves focus along a chain: certificate number, certificate date, record number,
   ''' document date, kind, declaration, document currency, document sum, contract currency,
   ''' contract sum, cross rate, correction flag, then the note, and from there back to the record
   ''' number.
   ''' </summary>
   Private Sub tbNumberSpravki_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNumberSpravki.KeyDown
      If e.KeyCode = Keys.Enter Then tbD_PRED.Focus()
   End Sub

   Private Sub tbD_PRED_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_PRED.KeyDown
      If e.KeyCode = Keys.Enter Then tbNPP.Focus()
   End Sub

   Private Sub tbNPP_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNPP.GotFocus
   End Sub


   Private Sub tbNPP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNPP.KeyDown
      If e.KeyCode = Keys.Enter Then tbD_DOC.Focus()
   End Sub

   ''' <summary>
   ''' Clearing the selection on focus stops the first keystroke from replacing the whole existing
   ''' value.
   ''' </summary>
   Private Sub tbD_DOC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_DOC.GotFocus
      Me.tbD_DOC.SelectionLength = 0
   End Sub


   Private Sub tbD_DOC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_DOC.KeyDown
      If e.KeyCode = Keys.Enter Then cmbKODD.Focus()
   End Sub

   Private Sub cmbKODD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbKODD.KeyDown
      If e.KeyCode = Keys.Enter Then tbN_GTD.Focus()
   End Sub

   Private Sub tbN_GTD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbN_GTD.GotFocus
      Me.tbN_GTD.SelectionLength = 0
   End Sub

   Private Sub tbN_GTD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbN_GTD.KeyDown
      If e.KeyCode = Keys.Enter Then cmbVALP.Focus()
   End Sub

   Private Sub cmbVALP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbVALP.KeyDown
      If e.KeyCode = Keys.Enter Then tbSUMP.Focus()
   End Sub

   ''' <summary>
   ''' Swallowing the Enter character keeps the combo box from acting on it, while KeyDown has
   ''' already moved focus.
   ''' </summary>
   Private Sub cmbVALP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbVALP.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub

   ''' <summary>
   ''' The code and name boxes set each other's index; the echoed assignment sets the index the box
   ''' already has, so the exchange ends after one round.
   ''' </summary>
   Private Sub cmbVALP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALP.SelectedIndexChanged
      cmbNameVALP.SelectedIndex = cmbVALP.SelectedIndex
   End Sub

   ''' <summary>
   ''' A typed code is looked up exactly; an unknown code shows a message, returns focus to the box
   ''' and clears the name, and an empty code also clears the name.
   ''' </summary>
   Private Sub cmbVALP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALP.Validated
      If Len(Me.cmbVALP.Text.Trim) <> 0 Then
         cmbVALP.SelectedIndex = cmbVALP.FindStringExact(cmbVALP.Text.Trim)
         If cmbVALP.SelectedIndex < 0 Then
            Call MsgError("Код валюты отсутствует в справочнике." & vbCrLf, "Сообщение")
            cmbVALP.Focus()
            cmbNameVALP.SelectedIndex = -1
         End If
      Else
         cmbNameVALP.SelectedIndex = -1
      End If
   End Sub

   ''' <summary>
   ''' Swallows Enter at form level as the combo handlers do for their own boxes.
   ''' </summary>
   Private Sub FrmSPR_CONFIRMD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub

   Private Sub tbSUMP_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMP.GotFocus
      Me.tbSUMP.SelectionLength = 0
   End Sub

   Private Sub tbSUMP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMP.KeyDown
      If e.KeyCode = Keys.Enter Then cmbVALK.Focus()
   End Sub

   Private Sub tbSUMK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.GotFocus
      Me.tbSUMK.SelectionLength = 0
   End Sub

   Private Sub tbSUMK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMK.KeyDown
      If e.KeyCode = Keys.Enter Then tbKKURS.Focus()
   End Sub

   Private Sub tbKKURS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.GotFocus
      Me.tbKKURS.SelectionLength = 0
   End Sub

   Private Sub tbKKURS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKKURS.KeyDown
      If e.KeyCode = Keys.Enter Then chkKOR.Focus()
   End Sub

   ''' <summary>
   ''' Enter on the flag returns to the certificate number when that box is enabled, as in add mode;
   ''' otherwise it goes to the note.
   ''' </summary>
   Private Sub chkKOR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkKOR.KeyDown
      If e.KeyCode = Keys.Enter Then
         If tbNumberSpravki.Enabled = True Then
            tbNumberSpravki.Focus()
         Else
            tbPrim.Focus()
         End If
      End If
   End Sub

   Private Sub cmbKODD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbKODD.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub

   Private Sub cmbNameVALP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameVALP.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub

   Private Sub cmbNameVALP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALP.SelectedIndexChanged
      cmbVALP.SelectedIndex = cmbNameVALP.SelectedIndex
   End Sub

   ''' <summary>
   ''' Sum boxes filter characters while typing through FiltrInputSum and are formatted through
   ''' FormatInputSum when focus leaves.
   ''' </summary>
   Private Sub tbSUMP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMP.TextChanged
      FiltrInputSum(tbSUMP)
   End Sub

   Private Sub tbSUMP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMP.LostFocus
      FormatInputSum(tbSUMP)
   End Sub

   Private Sub tbSUMK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.TextChanged
      FiltrInputSum(tbSUMK)
   End Sub

   ''' <summary>
   ''' After the contract sum is formatted, the cross rate is derived from it. With the same
   ''' currency the rate is forced to 1 and the contract sum copied from the document sum. Otherwise
   ''' rate = contract sum / document sum to 8 decimals, for example 1250 / 1000 gives 1.25000000.
   ''' </summary>
   Private Sub tbSUMK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.LostFocus

      FormatInputSum(tbSUMK)
      If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
         tbKKURS.Text = CDec("1").ToString("N8")
         tbSUMK.Text = tbSUMP.Text
      Else
         If Len(tbSUMP.Text.Trim) > 0 And Len(tbSUMK.Text.Trim) > 0 Then
            ' A document sum of zero gives a rate of 0 instead of dividing by zero; Check later
            ' rejects a rate of zero or less.
            If CDec(tbSUMP.Text.Trim) > 0 Then
               tbKKURS.Text = (CDec(tbSUMK.Text) / CDec(tbSUMP.Text)).ToString("N8")
            Else
               tbKKURS.Text = CDec("0").ToString("N8")
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' The cross rate uses the sum filter while typing but FormatInputKOEF when focus leaves.
   ''' </summary>
   Private Sub tbKKURS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.TextChanged
      FiltrInputSum(tbKKURS)
   End Sub
   Private Sub tbKKURS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.LostFocus
      FormatInputKOEF(tbKKURS)
   End Sub
   ''' <summary>
   ''' Both number boxes are restricted to digits through FiltrInputNumber, matching the integer
   ''' conversion in Check.
   ''' </summary>
   Private Sub tbNPP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNPP.TextChanged
      FiltrInputNumber(tbNPP)
   End Sub
   Private Sub tbNumberSpravki_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumberSpravki.TextChanged
      FiltrInputNumber(tbNumberSpravki)
   End Sub
   Private Sub cmbVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbVALK.KeyDown
      If e.KeyCode = Keys.Enter Then tbSUMK.Focus()
   End Sub
   Private Sub cmbVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbVALK.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub

   ''' <summary>
   ''' Choosing the same contract currency as the document currency sets the rate to 1 and copies
   ''' the document sum, as when leaving the contract sum box.
   ''' </summary>
   Private Sub cmbVALK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.LostFocus
      If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
         tbKKURS.Text = CDec("1").ToString("N8")
         tbSUMK.Text = tbSUMP.Text
      End If
   End Sub

   ''' <summary>
   ''' Contract code and name boxes mirror each other's index, just like the document currency pair;
   ''' they are filled together by KontraktVALWRead.
   ''' </summary>
   Private Sub cmbVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.SelectedIndexChanged
      cmbNameVALK.SelectedIndex = cmbVALK.SelectedIndex
   End Sub

   Private Sub cmbNameVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALK.SelectedIndexChanged
      cmbVALK.SelectedIndex = cmbNameVALK.SelectedIndex
   End Sub
   Private Sub cmbNameVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNameVALK.KeyDown
      If e.KeyCode = Keys.Enter Then tbSUMK.Focus()
   End Sub
   Private Sub cmbNameVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameVALK.KeyPress
      If e.KeyChar = Chr(13) Then e.Handled = True
   End Sub
   Private Sub cmbNameVALK_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALK.Validated
   End Sub
   ''' <summary>
   ''' An unknown typed contract currency shows a message, refocuses the box and clears the name; an
   ''' empty code clears the name.
   ''' </summary>
   Private Sub cmbVALK_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.Validated
      If Len(Me.cmbVALK.Text.Trim) <> 0 Then
         cmbVALK.SelectedIndex = cmbVALK.FindStringExact(cmbVALK.Text.Trim)
         If cmbVALK.SelectedIndex < 0 Then
            Call MsgError("Код валюты отсутствует в списке." & vbCrLf, "Сообщение")
            cmbVALK.Focus()
            cmbNameVALK.SelectedIndex = -1
         End If
      Else
         cmbNameVALK.SelectedIndex = -1
      End If
   End Sub

   Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

   End Sub

   Private Sub cmbTYPE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTYPE.SelectedIndexChanged

   End Sub

   Private Sub chkKOR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKOR.CheckedChanged

   End Sub

   Private Sub tbSUMK_SystemColorsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSUMK.SystemColorsChanged

   End Sub

   ''' <summary>
   ''' Enter on the detail type moves focus to the note box.
   ''' </summary>
   Private Sub cmbTYPE_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbTYPE.KeyDown
      If e.KeyCode = Keys.Enter Then tbPrim.Focus()
   End Sub

   Private Sub tbPrim_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPrim.TextChanged

   End Sub

   ''' <summary>
   ''' Enter on the note returns focus to the record number, closing the chain.
   ''' </summary>
   Private Sub tbPrim_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPrim.KeyDown
      If e.KeyCode = Keys.Enter Then tbNPP.Focus()
   End Sub

   Private Sub FrmSPR_CONFIRMD_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate

   End Sub
End Class
