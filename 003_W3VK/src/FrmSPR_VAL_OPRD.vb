''' <summary>
''' Edits one currency-operation line of a certificate, both in a correction mode and in an add mode
''' used from the listing form FrmSPR_VAL_OPR. On load the reference lists (accounts, operation
''' codes, currencies, deal passports) are filled into combo boxes, and their backing DataSets are
''' kept so that a combo's SelectedIndex can address the matching DataSet row. In correction mode
''' every field is filled from the current row of FrmSPR_VAL_OPR.FGrid and locked except the remark
''' box. cmdAdd then sends the remark to the stored procedure and refreshes the listing. Enter-key
''' handlers chain focus through the fields in entry order, and focus-loss handlers keep the
''' currency pairs, sums and cross rate consistent with each other.
''' </summary>
Public Class FrmSPR_VAL_OPRD

    ''' <summary>
    ''' Certificate rows read by cmbNumberSpravki_SelectedIndexChanged; row N must correspond to
    ''' item N of cmbNumberSpravki.
    ''' </summary>
    Dim DS_SPR As DataSet = New DataSet
    ''' <summary>
    ''' Operation-code rows filled together with cmbKODOP, so a combo index doubles as a row index
    ''' when the NAMEOP tooltip text is looked up.
    ''' </summary>
    Dim DS_KODOP As DataSet = New DataSet
    ''' <summary>
    ''' Name of the owning form, captured on load; the value "FrmOplata" together with the add flags
    ''' switches the certificate number source from tbNumberSpravki to cmbNumberSpravki.
    ''' </summary>
    Dim Parent_Form As String = ""
    ''' <summary>
    ''' Shared, so its contents outlive one form instance; Load clears it before refilling to avoid
    ''' stacking rows from a previous opening.
    ''' </summary>
    Public Shared DS_SCHET As DataSet = New DataSet
    ''' <summary>
    ''' Deal-passport rows kept in the same order as cmbPS items; cmdAdd and
    ''' cmbPS_SelectedIndexChanged read PS_ID, KVALK and NAMEV from the row at cmbPS.SelectedIndex.
    ''' </summary>
    Public Shared DS_PS As DataSet = New DataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads every lookup list first and only then, in correction mode, copies the grid row into
    ''' the controls, because the FindStringExact lookups in Read_SPR_VAL_OPR need the items to
    ''' already be present.
    ''' </summary>
    Private Sub FrmSPR_VAL_OPRD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rc As Integer

        ' A form shown without an owner gets an empty name, which never matches "FrmOplata" in
        ' cmdAdd or Check.
        If Not IsNothing(Me.Owner) Then
            Parent_Form = Me.Owner.Name
        Else
            Parent_Form = ""
        End If

        ' Items and DataSet are both cleared before the reload so the combo positions and DataSet
        ' rows start aligned from zero.
        cmbNumSchet.Items.Clear()
        DS_SCHET.Clear()
        rc = VK.Read_Schet(cmbNumSchet, DS_SCHET)
        ' A return code of 0 leaves the list filled but with nothing selected, so the user has to
        ' choose explicitly.
        If rc = 0 Then cmbNumSchet.SelectedIndex = -1

        cmbKODOP.Items.Clear()
        rc = VK.Read_VIDOP_DS(cmbKODOP, DS_KODOP)
        If rc = 0 Then cmbKODOP.SelectedIndex = -1

        cmbVALP.Items.Clear()
        cmbNameVALP.Items.Clear()
        ' Code and name combos are filled as a pair so that equal indexes mean the same currency;
        ' the SelectedIndexChanged handlers rely on that pairing.
        rc = VK.VALWRead_For_2(cmbVALP, cmbNameVALP)
        If rc = 0 Then
            cmbVALP.SelectedIndex = -1
            cmbNameVALP.SelectedIndex = -1
        End If

        cmbVALK.Items.Clear()
        cmbNameVALK.Items.Clear()
        ' The contract currency pair starts with the same full list; choosing a deal passport
        ' later replaces it with the contract's own currencies.
        rc = VK.VALWRead_For_2(cmbVALK, cmbNameVALK)
        If rc = 0 Then
            cmbVALK.SelectedIndex = -1
            cmbNameVALK.SelectedIndex = -1
        End If

        ' DS_PS is cleared and refilled alongside cmbPS so that cmbPS.SelectedIndex keeps
        ' addressing the right row.
        cmbPS.Items.Clear()
        DS_PS.Clear()
        rc = VK.Read_PS(cmbPS, DS_PS)
        If rc = 0 Then cmbPS.SelectedIndex = -1

        ' Both flags at 0 select correction mode; in any other combination the fields stay enabled
        ' and empty.
        If SPRAdd = 0 And VAL_OPRAdd = 0 Then
            'CORRECT
            Me.Text = "Коррекция проекта валютной операции"
            cmdAdd.Text = "Записать"
            tbNumberSpravki.Enabled = False
            tbD_PRED.Enabled = False
            tbNPP.Enabled = False
            tbN_UVED.Enabled = False
            cmbNumSchet.Enabled = False
            tbD_SPR.Enabled = False
            cmbDIRECTION.Enabled = False
            cmbKODOP.Enabled = False
            cmbVALP.Enabled = False
            cmbNameVALP.Enabled = False
            tbSUMP.Enabled = False
            tbD_ZA.Enabled = False
            tbN_ZA.Enabled = False
            cmbPS.Enabled = False
            cmbVALK.Enabled = False
            cmbNameVALK.Enabled = False
            tbSUMK.Enabled = False
            tbKKURS.Enabled = False
            ' Only the remark is editable here, matching cmdAdd, which sends just the certificate
            ' id, NPP and remark to the server.
            tbPrim.Enabled = True
            tbPrimCl.Enabled = False
            tbStatus.Enabled = False
            ' Must run after the lists above are loaded so that code lookups find their items.
            Read_SPR_VAL_OPR()

        End If

    End Sub

    ''' <summary>
    ''' Copies the current row of FrmSPR_VAL_OPR.FGrid into the controls by fixed column position: 0
    ''' NPP, 1 notice number, 2 certificate date, 3 direction, 4 operation code, 5 payment currency,
    ''' 6 payment sum, 7 and 8 reservation date and number, 9 contract sum, 10 contract currency, 11
    ''' account, 12 deal passport, 13 remark, 14 client remark, 15 status. Any DBNull cell leaves
    ''' its control empty or unselected.
    ''' </summary>
    Private Sub Read_SPR_VAL_OPR()

        ' The certificate id comes from the REFRESH array at the same index as the header combo
        ' selection, so the array and FCombobox items must stay in step.
        tbNumberSpravki.Text = CStr(W3_VK.REFRESH.aSPR_VAL_ID(FrmSPR_VAL_OPR.FCombobox.SelectedIndex))

        ' Takes the last 11 characters of the header item: for a 30-character item Len-10 is 20,
        ' and Mid(s, 20, 11) returns characters 20 to 30, a dd.MM.yyyy date plus the space before
        ' it; cmdAdd trims this before rebuilding the item text.
        tbD_PRED.Text = Mid(CStr(FrmSPR_VAL_OPR.FCombobox.SelectedItem), Len(FrmSPR_VAL_OPR.FCombobox.SelectedItem) - 10, 11)

        '1
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 0)) Then
            tbNPP.Text = ""
        Else
            tbNPP.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 0)))
        End If

        '2
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 1)) Then
            tbN_UVED.Text = ""
        Else
            tbN_UVED.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 1)))
        End If

        '3
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 11)) Then
            cmbNumSchet.SelectedIndex = -1
        Else
            ' FindStringExact returns -1 when the account is missing from the list, which leaves
            ' the combo unselected instead of raising an error.
            cmbNumSchet.SelectedIndex = cmbNumSchet.FindStringExact(Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 11))))
        End If

        '4
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 2)) Then
            tbD_SPR.Text = ""
        Else
            ' Dates are shown as dd.MM.yyyy, the same pattern the date filters and formatters on
            ' these text boxes work with.
            tbD_SPR.Text = Format(CDate(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 2)), "dd.MM.yyyy")
        End If

        '5
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 3)) Then
            cmbDIRECTION.SelectedIndex = -1
        Else
            ' FindString matches by prefix, so a stored value equal to the start of an item text
            ' selects the first such item.
            cmbDIRECTION.SelectedIndex = cmbDIRECTION.FindString(Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 3))))
        End If

        '6
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 4)) Then
            cmbKODOP.SelectedIndex = -1
            ' Clearing Text as well removes anything typed into the editable part, which
            ' SelectedIndex = -1 alone may leave in place.
            cmbKODOP.Text = ""
        Else
            cmbKODOP.SelectedIndex = cmbKODOP.FindStringExact(Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 4))))
        End If

        '7
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 5)) Then
            cmbVALP.SelectedIndex = -1
            cmbVALP.Text = ""
        Else
            cmbVALP.SelectedIndex = cmbVALP.FindStringExact(Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 5))))
        End If

        '8
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 6)) Then
            tbSUMP.Text = ""
        Else
            tbSUMP.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 6)))
        End If

        '9
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 7)) Then
            tbD_ZA.Text = ""
        Else
            tbD_ZA.Text = Format(CDate(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 7)), "dd.MM.yyyy")
        End If

        '10
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 8)) Then
            tbN_ZA.Text = ""
        Else
            tbN_ZA.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 8)))
        End If

        '11
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 12)) Then
            cmbPS.SelectedIndex = -1
        Else
            ' The passport is set through Text rather than an index; if this selects an item,
            ' cmbPS_SelectedIndexChanged reloads the contract currency list, and column 10 is
            ' applied after this step so its lookup runs against that list.
            cmbPS.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 12)))
        End If


        '12
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 10)) Then
            cmbVALK.SelectedIndex = -1
        Else
            ' Lookup happens against whatever contract currency list is current at this point.
            cmbVALK.SelectedIndex = cmbVALK.FindStringExact(Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 10))))
        End If

        '13
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 9)) Then
            tbSUMK.Text = ""
        Else
            tbSUMK.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 9)))
        End If

        '14
        tbKKURS.Text = ""

        '15
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 13)) Then
            tbPrim.Text = ""
        Else
            tbPrim.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 13)))
        End If

        ' Client remark is shown read-only, since tbPrimCl stays disabled in correction mode.
        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 14)) Then
            tbPrimCl.Text = ""
        Else
            tbPrimCl.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 14)))
        End If

        If IsDBNull(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 15)) Then
            tbStatus.Text = ""
        Else
            tbStatus.Text = Trim(CStr(FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 15)))
            ' For either of the two in-work status values the remark is locked too, leaving
            ' nothing editable in the form.
            If Trim(tbStatus.Text) = "В работе (первичный)" Or Trim(tbStatus.Text) = "В работе (повторный)" Then tbPrim.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Saves the edited operation: works out the certificate id and optional passport id, runs
    ''' W3_SPR_VAL_OPR_PROJECT_UPDATE_VK, reads its RC result, and on success refreshes the listing
    ''' and reselects the same certificate there.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim Adapter As SqlClient.SqlDataAdapter

        Dim DataSet As DataSet = New DataSet
        Dim SPR_VAL_OPR_Direction As String
        Dim SPR_ID As String
        Dim PS_ID As String
        Dim rc As Integer
        ' First character of the trimmed direction text, e.g. an item starting with "1" gives "1";
        ' an empty direction gives "".
        SPR_VAL_OPR_Direction = Mid(cmbDIRECTION.Text.Trim, 1, 1)

        ' An empty passport text becomes the literal "NULL"; otherwise the text is expected to
        ' belong to a selected item, because its index addresses a DS_PS row directly.
        If Len(Trim(cmbPS.Text)) = 0 Then
            PS_ID = "NULL"
        Else
            PS_ID = Trim(CStr(DS_PS.Tables(0).Rows(cmbPS.SelectedIndex).Item("PS_ID")))
        End If

        ' Same condition as in Check, so the value that was validated is the one that is sent.
        If Parent_Form = "FrmOplata" And SPRAdd = 0 And VAL_OPRAdd = -1 Then
            SPR_ID = cmbNumberSpravki.Text.Trim
        Else
            SPR_ID = tbNumberSpravki.Text.Trim
        End If

        Try

            ' Bank and resident ids are built into the command text, while the certificate id, NPP
            ' and remark go as command parameters.
            Adapter = New SqlClient.SqlDataAdapter _
            ("EXECUTE W3_SPR_VAL_OPR_PROJECT_UPDATE_VK " _
            & "@BANK_ID           = " & gBANK_ID _
            & ", @RESIDENT_ID       = " & gCurID.RESIDENT_ID _
            & ", @SPR_ID_PROJECT      = @SPR_ID_PROJECT" _
            & ", @NPP               = @NPP" _
            & ", @PRIM_OPER         = @PRIM_OPER" _
            & ",  @RC                = 0" _
            , gConString)
            Adapter.SelectCommand.Parameters.AddWithValue("@SPR_ID_PROJECT", SPR_ID.Trim)
            Adapter.SelectCommand.Parameters.AddWithValue("@NPP", tbNPP.Text.Trim)
            ' An empty or all-blank remark is sent as DBNull.Value, otherwise the trimmed text.
            Adapter.SelectCommand.Parameters.AddWithValue("@PRIM_OPER", IIf(Len(Trim(tbPrim.Text)) = 0, DBNull.Value, Trim(tbPrim.Text)))

            DataSet.Clear()
            Adapter.Fill(DataSet)
            ' Reads RC from the first row of the first result set; a reply with no rows throws and
            ' lands in the Catch below.
            rc = DataSet.Tables(0).Rows(0).Item("RC")

            ' RC 10 stops before the refresh; RC 0 confirms; any other value falls through
            ' silently to the refresh.
            Select Case rc
                Case 10
                    MsgError("Ошибка при редактировании валютной операции." & vbNewLine, Me.Text)
                    Exit Sub
                Case 0
                    MsgBox("Изменения внесены.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Me.Text)

            End Select

        Catch ex As Exception
            MsgError("Ошибка при изменении проекта валютной операции." & vbNewLine & ex.ToString, Me.Text)
            Exit Sub
        Finally
            ' The Finally block also runs on both Exit Sub paths, so gConString.Close() happens
            ' after every attempt.
            gConString.Close()
        End Try

        ' Reached only when the save did not fail, so the listing is reloaded with the saved data.
        W3_VK.REFRESH.FillSPR_VAL_OPR(gCurID.RESIDENT_ID)
        ' Rebuilds the header item text with two spaces before "от" and the trimmed date; it must
        ' match the listing's item text exactly, otherwise FindStringExact returns -1 and the
        ' header is left unselected.
        FrmSPR_VAL_OPR.FCombobox.SelectedIndex = FrmSPR_VAL_OPR.FCombobox.FindStringExact("Проект справки № " & tbNumberSpravki.Text.Trim & "  от " & tbD_PRED.Text.Trim)

    End Sub

    ''' <summary>
    ''' Shared so the listing form can call it without an instance; it reads all its input from
    ''' FrmSPR_VAL_OPR's header combo, DS_SPR and grid. SPR_DEL = -1 deletes the whole certificate,
    ''' any other value deletes only the grid's current operation.
    ''' </summary>
    Public Shared Sub Delete_SPR_VAL_OPR()

        Dim Adapter As SqlClient.SqlDataAdapter

        Dim DataSet As DataSet = New DataSet
        Dim rc As Integer
        ' The confirmation default is the second button (Cancel), so pressing Enter alone does not
        ' delete.
        If SPR_DEL = -1 Then
            rc = MsgBox("Вы действительно хотите удалить справку о валютных операциях ?", _
                  MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Удаление справки о валютных операциях")
        Else
            ' The prompt shows grid column 0, the same NPP that is sent to the per-operation
            ' delete.
            rc = MsgBox("Вы действительно хотите удалить валютную операцию № п/п : " & FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 0), _
              MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Удаление валютной операции")
        End If

        ' Cancel leaves everything untouched.
        If rc = MsgBoxResult.Ok Then

            ' Whole-certificate branch: the id comes from the DS_SPR row at the header combo
            ' index.
            If SPR_DEL = -1 Then
                Try

                    Adapter = New SqlClient.SqlDataAdapter _
                    ("EXECUTE SPR_VAL_OPR_DELETE " _
                    & " @BANK_ID     = " & gBANK_ID _
                    & ", @RESIDENT_ID = " & gCurID.RESIDENT_ID _
                    & ", @SPR_ID      = @SPR_ID" _
                    & ", @USER_ID     = @USER_ID" _
                    & ", @RC          = 0" _
                    , gConString)
                    Adapter.SelectCommand.Parameters.AddWithValue("@SPR_ID", FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(FrmSPR_VAL_OPR.FCombobox.SelectedIndex).Item("SPR_ID"))
                    ' If(gAppUserName, "") sends an empty string when the user name is Nothing.
                    Adapter.SelectCommand.Parameters.AddWithValue("@USER_ID", If(gAppUserName, ""))
                    Adapter.Fill(DataSet)
                    ' RC 10 means the delete failed and RC 100 that event logging failed; both
                    ' exit without refreshing, while 0 and other codes go on to the refresh.
                    rc = DataSet.Tables(0).Rows(0).Item("RC")

                    Select Case rc
                        Case 10
                            MsgError("Ошибка при удалении справки о валютных операциях." & vbNewLine, "Удаление справки о валютных операциях")
                            Exit Sub
                        Case 100
                            MsgError("Ошибка при регистрации события." & vbNewLine, "Удаление справки о валютных операциях")
                            Exit Sub
                        Case 0
                            MsgBox("Изменения внесены в базу данных.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Удаление справки о валютных операциях")
                    End Select

                    ' Inside the Try, so an exception raised while refreshing is reported with the
                    ' same delete error message.
                    W3_VK.REFRESH.FillSPR_VAL_OPR(gCurID.RESIDENT_ID)

                Catch ex As Exception
                    MsgError("Ошибка при удалении справки о валютных операциях." & vbNewLine & ex.ToString, "Удаление справки о валютных операциях")
                    Exit Sub
                Finally
                    gConString.Close()
                End Try

            Else
                Try

                    Adapter = New SqlClient.SqlDataAdapter _
                    ("EXECUTE SPR_VAL_OPR_DELETE_BY_ID " _
                    & " @BANK_ID     = " & gBANK_ID _
                    & ", @RESIDENT_ID = " & gCurID.RESIDENT_ID _
                    & ", @SPR_ID      = @SPR_ID" _
                    & ", @NPP         = @NPP" _
                    & ", @USER_ID     = @USER_ID" _
                    & ", @RC          = 0" _
                    , gConString)
                    ' Per-operation branch: certificate id from the header selection and NPP from
                    ' grid column 0 together identify the single line.
                    Adapter.SelectCommand.Parameters.AddWithValue("@SPR_ID", FrmSPR_VAL_OPR.DS_SPR.Tables(0).Rows(FrmSPR_VAL_OPR.FCombobox.SelectedIndex).Item("SPR_ID"))
                    Adapter.SelectCommand.Parameters.AddWithValue("@NPP", FrmSPR_VAL_OPR.FGrid.Item(FrmSPR_VAL_OPR.FGrid.CurrentRowIndex, 0))
                    Adapter.SelectCommand.Parameters.AddWithValue("@USER_ID", If(gAppUserName, ""))
                    Adapter.Fill(DataSet)
                    rc = DataSet.Tables(0).Rows(0).Item("RC")

                    Select Case rc
                        Case 10
                            MsgError("Ошибка при удалении валютной операции." & vbNewLine, "Удаление валютной операции")
                            Exit Sub
                        Case 100
                            MsgError("Ошибка при регистрации события." & vbNewLine, "Удаление валютной операции")
                            Exit Sub
                        Case 0
                            MsgBox("Изменения внесены в базу данных.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Удаление валютной операции")
                    End Select

                    W3_VK.REFRESH.FillSPR_VAL_OPR(gCurID.RESIDENT_ID)

                Catch ex As Exception
                    MsgError("Ошибка при удалении валютной операции." & vbNewLine & ex.ToString, "Удаление валютной операции")
                    Exit Sub
                Finally
                    ' Closes in every case, including the early exits for RC 10 and 100.
                    gConString.Close()
                End Try

            End If


        End If
    End Sub

    ''' <summary>
    ''' Prepares the form for entering the next operation of the same certificate: the number and
    ''' date stay, NPP moves to the next value, and the rest is cleared.
    ''' </summary>
    Private Function ClsFields()
        Me.Text = "Добавление валютной операции"
        tbNumberSpravki.Enabled = False
        tbD_PRED.Enabled = False

        Try
            ' "+" converts the text to a number before adding, so "7" becomes 8; empty or
            ' non-numeric text throws and the Catch clears the field.
            tbNPP.Text = tbNPP.Text + 1
        Catch ex As Exception
            tbNPP.Text = ""
        End Try


        ' Account, direction and currency are cleared by index, while the operation code and
        ' passport are cleared through their text.
        tbN_UVED.Text = ""
        cmbNumSchet.SelectedIndex = -1
        tbD_SPR.Text = ""
        cmbDIRECTION.SelectedIndex = -1
        cmbKODOP.Text = ""
        cmbVALP.Text = ""
        ' Setting -1 raises SelectedIndexChanged, which also clears the paired name combo
        ' cmbNameVALP.
        cmbVALP.SelectedIndex = -1
        tbSUMP.Text = ""
        tbD_ZA.Text = ""
        tbN_ZA.Text = ""
        cmbPS.Text = ""
        ' As with the payment currency, the change handler clears cmbNameVALK to match.
        cmbVALK.SelectedIndex = -1
        tbSUMK.Text = ""
        tbKKURS.Text = ""
        tbPrim.Text = ""

    End Function

    ''' <summary>
    ''' Validates the fields in screen order and stops at the first problem, putting focus on that
    ''' field; each early Exit Function leaves the Boolean result at its default of False.
    ''' </summary>
    Private Function Check() As Boolean
        Dim intNumber As Integer
        Dim dblValue As Double
        Dim res As Boolean
        Dim ctlNumberSpravki

        res = True


        ' The certificate number is read from whichever control the entry mode uses, the same
        ' choice cmdAdd makes.
        If Parent_Form = "FrmOplata" And SPRAdd = 0 And VAL_OPRAdd = -1 Then
            ctlNumberSpravki = cmbNumberSpravki
        Else
            ctlNumberSpravki = tbNumberSpravki
        End If

        ' The number must be present and convert to a positive Integer: "12" passes, "0" is
        ' refused, and "abc" throws into the Catch that shows the same message.
        If Len(Trim(ctlNumberSpravki.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует номер справки о валютных операциях.", MsgBoxStyle.Exclamation, Me.Text)
            ctlNumberSpravki.Focus()
            res = False
            Exit Function
        Else
            Try
                intNumber = (ctlNumberSpravki.Text.Trim)
                If intNumber <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение номера справки.", MsgBoxStyle.Exclamation, Me.Text)
                    ctlNumberSpravki.Focus()
                    res = False
                    Exit Function
                End If

            Catch ex As Exception
                Beep()
                MsgBox("Некорректное значение номера справки", MsgBoxStyle.Exclamation, Me.Text)
                ctlNumberSpravki.Focus()
                res = False
                Exit Function
            End Try
        End If

        ' Only checks that a date is present; its format is left to the date input handlers.
        If Len(tbD_PRED.Text.Trim) = 0 Then
            Beep()
            MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
            tbD_PRED.Focus()
            res = False
            Exit Function
        End If

        ' NPP follows the same rule as the certificate number, being required and positive.
        If Len(Trim(tbNPP.Text)) > 0 Then
            Try
                intNumber = (tbNPP.Text.Trim)
                If intNumber <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                    tbNPP.Focus()
                    res = False
                    Exit Function
                End If

            Catch ex As Exception
                Beep()
                MsgBox("Некорректное значение номера п/п", MsgBoxStyle.Exclamation, Me.Text)
                tbNPP.Focus()
                res = False
                Exit Function
            End Try
        Else
            Beep()
            MsgBox("Отсутствует номер п/п.", MsgBoxStyle.Exclamation, Me.Text)
            tbNPP.Focus()
            res = False
            Exit Function
        End If

        ' Notice number, operation code, account, certificate date, direction and payment currency
        ' must all be non-blank; only their text is checked here.
        If Len(Trim(tbN_UVED.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует номер уведомления (расчетного документа).", MsgBoxStyle.Exclamation, Me.Text)
            tbN_UVED.Focus()
            res = False
            Exit Function
        End If

        If Len(Trim(cmbKODOP.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует код вида валютной операции.", MsgBoxStyle.Exclamation, Me.Text)
            cmbKODOP.Focus()
            res = False
            Exit Function
        End If

        If Len(Trim(cmbNumSchet.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует номер счета.", MsgBoxStyle.Exclamation, Me.Text)
            cmbNumSchet.Focus()
            res = False
            Exit Function
        End If

        If Len(Trim(tbD_SPR.Text)) = 0 Then
            Beep()
            MsgBox("Некорректное значение даты.", MsgBoxStyle.Exclamation, Me.Text)
            tbD_SPR.Focus()
            res = False
            Exit Function
        End If

        If Len(Trim(cmbDIRECTION.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует направление платежа.", MsgBoxStyle.Exclamation, Me.Text)
            cmbDIRECTION.Focus()
            res = False
            Exit Function
        End If

        If Len(Trim(cmbVALP.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует код валюты платежа.", MsgBoxStyle.Exclamation, Me.Text)
            cmbVALP.Focus()
            res = False
            Exit Function
        End If


        ' The payment sum must be present and positive; text that does not convert fails without
        ' any message.
        If Len(Trim(tbSUMP.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует сумма платежа.", MsgBoxStyle.Exclamation, Me.Text)
            tbSUMP.Focus()
            res = False
            Exit Function
        Else
            Try
                dblValue = (tbSUMP.Text)
                If dblValue <= 0 Then
                    Beep()
                    MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                    tbSUMP.Focus()
                    res = False
                    Exit Function
                End If

            Catch ex As Exception
                res = False
                Exit Function
            End Try
        End If

        ' Reservation date and number go together: either both are filled or both are left blank.
        If Len(Trim(tbD_ZA.Text)) > 0 Then
            If Len(tbN_ZA.Text.Trim) = 0 Then
                Beep()
                MsgBox("Отсутствует номер заявления о резервировании.", MsgBoxStyle.Exclamation, Me.Text)
                tbN_ZA.Focus()
                res = False
                Exit Function
            End If
        End If

        If Len(Trim(tbN_ZA.Text)) > 0 Then
            If Len(tbD_ZA.Text.Trim) = 0 Then
                Beep()
                MsgBox("Отсутствует дата заявления о резервировании.", MsgBoxStyle.Exclamation, Me.Text)
                tbD_ZA.Focus()
                res = False
                Exit Function
            End If
        End If

        ' With the contract currency missing, res becomes False but the function does not exit, so
        ' it runs on to the end and returns False.
        If Len(Trim(cmbVALK.Text)) = 0 Then
            Beep()
            MsgBox("Отсутствует код валюты цены контракта.", MsgBoxStyle.Exclamation, Me.Text)
            cmbVALK.Focus()
            res = False
        Else

            ' Sums and cross rate are only checked once a contract currency is present.
            If Len(Trim(tbSUMK.Text)) = 0 Then
                Beep()
                MsgBox("Отсутствует сумма платежа в валюте цены контракта.", MsgBoxStyle.Exclamation, Me.Text)
                tbSUMK.Focus()
                res = False
            Else
                Try
                    dblValue = (tbSUMK.Text)
                    If dblValue <= 0 Then
                        Beep()
                        MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                        tbSUMK.Focus()
                        res = False
                        Exit Function
                    End If

                Catch ex As Exception
                    res = False
                    Exit Function
                End Try

                Try
                    ' The cross rate must also convert and be positive; an empty rate fails the
                    ' conversion and returns False without a message.
                    dblValue = (tbKKURS.Text)
                    If dblValue <= 0 Then
                        Beep()
                        MsgBox("Некорректное значение суммы.", MsgBoxStyle.Exclamation, Me.Text)
                        tbKKURS.Focus()
                        res = False
                        Exit Function
                    End If

                Catch ex As Exception
                    res = False
                    Exit Function
                End Try


                ' tbKKURS.Text = 1 compares the text numerically with 1. Same currencies require
                ' rate 1: codes "X"/"X" with rate 1.00000000 pass, but with 0.5 they are refused.
                If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) And Not tbKKURS.Text = 1 Then
                    res = False
                    Beep()
                    MsgBox("Некорректное значение кросскурса. " + vbNewLine + "Кросскурс должен быть = 1 т.к. код валюты платежа и код валюты цены контракта совпадают.", MsgBoxStyle.Exclamation, Me.Text)
                    tbKKURS.Focus()
                    Exit Function
                End If

                ' Different currencies must not have rate 1: "X"/"Y" with 1.00000000 is refused.
                If Trim(cmbVALP.Text) <> Trim(cmbVALK.Text) And tbKKURS.Text = 1 Then
                    res = False
                    Beep()
                    MsgBox("Некорректное значение кросскурса. " + vbNewLine + "Кросскурс не должен быть = 1 т.к. код валюты платежа и код валюты цены контракта не совпадают.", MsgBoxStyle.Exclamation, Me.Text)
                    tbKKURS.Focus()
                    Exit Function
                End If

                ' Equal sums with a rate other than 1 are refused, e.g. 100 and 100 at rate 0.9.
                If CDbl(Trim(tbSUMK.Text)) = CDbl(Trim(tbSUMP.Text)) And Not tbKKURS.Text = 1 Then
                    res = False
                    Beep()
                    MsgBox("Одинаковые значения суммы платежа в валюте платежа и в валюте цены контракта при разных валютах и кросскурсе <> 1.", MsgBoxStyle.Exclamation, Me.Text)
                    tbSUMK.Focus()
                    Exit Function
                End If

                ' Same currencies at rate 1 require equal sums, e.g. 100 and 90 for "X"/"X" are
                ' refused.
                If Not CDbl(Trim(tbSUMK.Text)) = CDbl(Trim(tbSUMP.Text)) And tbKKURS.Text = 1 And Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
                    res = False
                    Beep()
                    MsgBox("Разные значения суммы платежа в валюте платежа и в валюте цены контракта при одинаковых валютах и кросскурсе = 1.", MsgBoxStyle.Exclamation, Me.Text)
                    tbSUMK.Focus()
                    Exit Function
                End If

            End If
        End If

        ' Only a run that reaches this line can return True.
        Check = res
        Exit Function
    End Function

    ''' <summary>
    ''' Filtering runs while typing and formatting runs on focus loss, the pattern used for each
    ''' date box here.
    ''' </summary>
    Private Sub tbD_PRED_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.TextChanged
        FiltrInputDate(tbD_PRED)
    End Sub

    Private Sub tbD_PRED_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_PRED.LostFocus
        FormatInputDate(tbD_PRED)
    End Sub

    Private Sub tbD_ZA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_ZA.TextChanged
        FiltrInputDate(tbD_ZA)
    End Sub

    Private Sub tbD_ZA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_ZA.LostFocus
        FormatInputDate(tbD_ZA)
    End Sub

    ''' <summary>
    ''' Enter moves focus through the fields in entry order; the last box, tbKKURS, sends it back to
    ''' the start or to the remark.
    ''' </summary>
    Private Sub tbNumberSpravki_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNumberSpravki.KeyDown
        If e.KeyCode = Keys.Enter Then tbD_PRED.Focus()
    End Sub

    Private Sub tbD_PRED_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_PRED.KeyDown
        If e.KeyCode = Keys.Enter Then tbNPP.Focus()
    End Sub


    Private Sub tbNPP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNPP.KeyDown
        If e.KeyCode = Keys.Enter Then tbN_UVED.Focus()
    End Sub

    ''' <summary>
    ''' Clearing the selection keeps the text from being left highlighted after focus moves on.
    ''' </summary>
    Private Sub tbN_UVED_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbN_UVED.LostFocus
        tbN_UVED.SelectionLength = 0
    End Sub

    Private Sub tbN_UVED_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbN_UVED.KeyDown
        If e.KeyCode = Keys.Enter Then cmbNumSchet.Focus()
    End Sub

    Private Sub cmbNumSchet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNumSchet.KeyDown
        If e.KeyCode = Keys.Enter Then tbD_SPR.Focus()
    End Sub

    Private Sub tbD_SPR_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_SPR.GotFocus
        tbD_SPR.SelectionLength = 0
    End Sub

    Private Sub tbD_SPR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_SPR.KeyDown
        If e.KeyCode = Keys.Enter Then cmbDIRECTION.Focus()
    End Sub

    Private Sub cmbDIRECTION_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbDIRECTION.KeyDown
        If e.KeyCode = Keys.Enter Then cmbKODOP.Focus()
    End Sub

    Private Sub cmbKODOP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbKODOP.KeyDown
        If e.KeyCode = Keys.Enter Then cmbVALP.Focus()
    End Sub

    Private Sub cmbVALP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbVALP.KeyDown
        If e.KeyCode = Keys.Enter Then tbSUMP.Focus()
    End Sub

    Private Sub tbSUMP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMP.KeyDown
        If e.KeyCode = Keys.Enter Then tbD_ZA.Focus()
    End Sub

    Private Sub tbN_ZA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbN_ZA.LostFocus
        tbN_ZA.SelectionLength = 0
    End Sub

    Private Sub tbN_ZA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbN_ZA.KeyDown
        If e.KeyCode = Keys.Enter Then cmbPS.Focus()
    End Sub

    Private Sub cmbPS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbPS.KeyDown
        If e.KeyCode = Keys.Enter Then cmbVALK.Focus()
    End Sub

    Private Sub tbSUMK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSUMK.KeyDown
        If e.KeyCode = Keys.Enter Then tbKKURS.Focus()
    End Sub

    ''' <summary>
    ''' In correction mode tbNumberSpravki is disabled, so focus goes to the remark, the one field
    ''' left editable.
    ''' </summary>
    Private Sub tbKKURS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKKURS.KeyDown
        If e.KeyCode = Keys.Enter Then
            If tbNumberSpravki.Enabled Then
                tbNumberSpravki.Focus()
            Else
                tbPrim.Focus()
            End If
        End If
    End Sub

    Private Sub tbD_ZA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbD_ZA.KeyDown
        If e.KeyCode = Keys.Enter Then tbN_ZA.Focus()
    End Sub

    ''' <summary>
    ''' Marks the Enter character as handled at form level; the combo box handlers below do the same
    ''' for their own controls.
    ''' </summary>
    Private Sub FrmSPR_VAL_OPRD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' The KeyDown handler moves focus on Enter, and this stops the Enter character from being
    ''' processed further by the combo.
    ''' </summary>
    Private Sub cmbNumSchet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNumSchet.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbDIRECTION_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbDIRECTION.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub


    Private Sub cmbKODOP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbKODOP.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbVALP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbVALP.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbNameVALP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameVALP.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbPS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbPS.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A non-blank code must match a list item exactly; if not, an error is shown and focus returns
    ''' to the combo. A blank code only clears the tooltip.
    ''' </summary>
    Private Sub cmbKODOP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.Validated
        If Len(cmbKODOP.Text.Trim) <> 0 Then
            cmbKODOP.SelectedIndex = cmbKODOP.FindStringExact(cmbKODOP.Text.Trim)
            If cmbKODOP.SelectedIndex < 0 Then
                MsgError("Код вида валютной операции отсутствует в справочнике." & vbNewLine, "Сообщение")
                cmbKODOP.Focus()
                Exit Sub
            End If
        Else
            ToolTipKODOP.SetToolTip(cmbKODOP, "")
        End If
    End Sub

    ''' <summary>
    ''' Re-resolves the index from the typed text so the selection follows what the user typed.
    ''' </summary>
    Private Sub cmbKODOP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKODOP.LostFocus
        cmbKODOP.SelectionLength = 0
        If Len(cmbKODOP.Text.Trim) <> 0 Then
            cmbKODOP.SelectedIndex = cmbKODOP.FindStringExact(cmbKODOP.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' The code and name combos mirror each other by index; assigning the index they already hold
    ''' raises no further change event, so the pair does not loop.
    ''' </summary>
    Private Sub cmbVALP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALP.SelectedIndexChanged
        cmbNameVALP.SelectedIndex = cmbVALP.SelectedIndex
    End Sub

    Private Sub cmbNameVALP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALP.SelectedIndexChanged
        cmbVALP.SelectedIndex = cmbNameVALP.SelectedIndex
    End Sub

    ''' <summary>
    ''' Same exact-match rule as the operation code; on failure the name combo is cleared as well.
    ''' </summary>
    Private Sub cmbVALP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALP.Validated
        If Len(cmbVALP.Text.Trim) <> 0 Then
            cmbVALP.SelectedIndex = cmbVALP.FindStringExact(cmbVALP.Text.Trim)
            If cmbVALP.SelectedIndex < 0 Then
                MsgError("Код валюты отсутствует в справочнике." & vbNewLine, "Сообщение")
                cmbVALP.Focus()
                cmbNameVALP.SelectedIndex = -1
            End If
        Else
            cmbNameVALP.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Choosing a passport replaces the contract currency list with the one read for that
    ''' passport's PS_ID, then fills code and name from the KVALK and NAMEV columns of the matching
    ''' DS_PS row.
    ''' </summary>
    Private Sub cmbPS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPS.SelectedIndexChanged
        Dim i As Integer
        Dim rc As Integer
        i = cmbPS.SelectedIndex
        If i >= 0 Then
            cmbVALK.Items.Clear()
            cmbNameVALK.Items.Clear()
            rc = VK.KontraktVALWRead(DS_PS.Tables(0).Rows(i).Item("PS_ID"), cmbVALK, cmbNameVALK)
            ' A passport without KVALK leaves the code unselected, while its name is still taken
            ' from NAMEV.
            If IsDBNull(DS_PS.Tables(0).Rows(i).Item("KVALK")) Then
                cmbVALK.SelectedIndex = -1
            Else
                cmbVALK.Text = Trim(CType(DS_PS.Tables(0).Rows(i).Item("KVALK"), String))
            End If


            If IsDBNull(DS_PS.Tables(0).Rows(i).Item("NAMEV")) Then
                cmbNameVALK.Text = ""
            Else
                cmbNameVALK.Text = Trim(CType(DS_PS.Tables(0).Rows(i).Item("NAMEV"), String))
            End If
        Else
            ' With no passport selected the contract currency is only deselected; the full list
            ' comes back in cmbPS_Validated.
            cmbVALK.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' A typed passport must match an item exactly; a blank passport restores the full currency
    ''' list that Load uses.
    ''' </summary>
    Private Sub cmbPS_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPS.Validated
        Dim rc As Integer
        If Len(cmbPS.Text.Trim) <> 0 Then
            cmbPS.SelectedIndex = cmbPS.FindStringExact(cmbPS.Text.Trim)
            If cmbPS.SelectedIndex < 0 Then
                MsgError("Паспорт сделки не найден." & vbNewLine, "Сообщение")
                cmbPS.Focus()
                cmbVALK.SelectedIndex = -1
            End If
        Else
            ' Both combos are reloaded together so their indexes keep pointing at the same
            ' currency.
            cmbVALK.Items.Clear()
            cmbNameVALK.Items.Clear()
            rc = VK.VALWRead_For_2(cmbVALK, cmbNameVALK)
            If rc = 0 Then
                cmbVALK.Text = ""
                cmbNameVALK.Text = ""
            End If
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub tbD_SPR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_SPR.TextChanged
        FiltrInputDate(tbD_SPR)
    End Sub

    Private Sub tbD_SPR_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbD_SPR.LostFocus
        FormatInputDate(tbD_SPR)
    End Sub

    ''' <summary>
    ''' Sums use the sum filter while typing and the sum formatter on focus loss.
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

    Private Sub tbSUMK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.GotFocus
        tbSUMK.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' After formatting, keeps the cross rate in step with the sums: same currency codes force rate
    ''' 1 and copy the payment sum; otherwise the rate is contract sum divided by payment sum with 8
    ''' decimals.
    ''' </summary>
    Private Sub tbSUMK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSUMK.LostFocus
        FormatInputSum(tbSUMK)
        ' Overwrites any typed contract sum whenever the two codes match.
        If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
            tbKKURS.Text = CType("1", Decimal).ToString("N8")
            tbSUMK.Text = tbSUMP.Text
            Exit Sub
        End If
        If Len(tbSUMP.Text.Trim) > 0 And Len(tbSUMK.Text.Trim) > 0 Then
            If CType(tbSUMP.Text.Trim, Decimal) > 0 Then
                ' For example 150 / 200 gives 0.75000000, and 1500 / 1000 gives 1.50000000.
                tbKKURS.Text = (CType(tbSUMK.Text, Decimal) / CType(tbSUMP.Text, Decimal)).ToString("N8")
            Else
                ' A zero payment sum produces rate 0 in place of a division by zero; Check later
                ' refuses a rate of 0.
                tbKKURS.Text = (CType("0", Decimal)).ToString("N8")
            End If
        End If
    End Sub

    Private Sub tbKKURS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.GotFocus
        tbKKURS.SelectionLength = 0
    End Sub

    Private Sub tbKKURS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.TextChanged
        FiltrInputSum(tbKKURS)
    End Sub
    ''' <summary>
    ''' The rate uses the sum filter while typing but FormatInputKOEF when focus leaves.
    ''' </summary>
    Private Sub tbKKURS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKKURS.LostFocus
        FormatInputKOEF(tbKKURS)
    End Sub
    ''' <summary>
    ''' Certificate number and NPP accept numbers only through FiltrInputNumber.
    ''' </summary>
    Private Sub tbNumberSpravki_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumberSpravki.TextChanged
        FiltrInputNumber(tbNumberSpravki)
    End Sub

    Private Sub tbNPP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNPP.TextChanged
        FiltrInputNumber(tbNPP)
    End Sub

    ''' <summary>
    ''' Same index mirroring as the payment currency pair.
    ''' </summary>
    Private Sub cmbVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.SelectedIndexChanged
        cmbNameVALK.SelectedIndex = cmbVALK.SelectedIndex
    End Sub

    Private Sub cmbVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbVALK.KeyDown
        If e.KeyCode = Keys.Enter Then tbSUMK.Focus()
    End Sub

    Private Sub cmbVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbVALK.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same-currency rule as soon as the contract currency is left, before a contract
    ''' sum is entered.
    ''' </summary>
    Private Sub cmbVALK_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.LostFocus
        If Trim(cmbVALP.Text) = Trim(cmbVALK.Text) Then
            tbKKURS.Text = CType("1", Decimal).ToString("N8")
            tbSUMK.Text = tbSUMP.Text
        End If
    End Sub

    ''' <summary>
    ''' When a passport is chosen the list holds only that contract's currencies, so the message
    ''' says the code is missing from the list rather than from the reference book.
    ''' </summary>
    Private Sub cmbVALK_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVALK.Validated
        If Len(cmbVALK.Text.Trim) <> 0 Then
            cmbVALK.SelectedIndex = cmbVALK.FindStringExact(cmbVALK.Text.Trim)
            If cmbVALK.SelectedIndex < 0 Then
                If Len(cmbPS.Text.Trim) = 0 Then
                    MsgError("Код валюты отсутствует в справочнике." & vbNewLine, "Сообщение")
                Else
                    MsgError("Код валюты отсутствует в списке." & vbNewLine, "Сообщение")
                End If

                cmbVALK.Focus()
                cmbNameVALK.SelectedIndex = -1
            End If
        Else
            cmbNameVALK.SelectedIndex = -1
        End If
    End Sub

    Private Sub cmbNameVALK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNameVALK.SelectedIndexChanged
        cmbVALK.SelectedIndex = cmbNameVALK.SelectedIndex
    End Sub

    Private Sub cmbNameVALK_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNameVALK.KeyDown
        If e.KeyCode = Keys.Enter Then tbSUMK.Focus()
    End Sub

    Private Sub cmbNameVALK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNameVALK.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Add mode from "FrmOplata": choosing a certificate fills its date and the next NPP. DS_SPR
    ''' row N must match item N, and an index of -1 would address no row, so this expects a real
    ''' selection.
    ''' </summary>
    Private Sub cmbNumberSpravki_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumberSpravki.SelectedIndexChanged
        tbD_PRED.Text = Format(DS_SPR.Tables(0).Rows(cmbNumberSpravki.SelectedIndex).Item("D_PRED"), "dd.MM.yyyy")
        ' NextFreeNPP receives the SPR_ID of the chosen row, and its result becomes the proposed
        ' NPP.
        tbNPP.Text = CStr(VK.NextFreeNPP(DS_SPR.Tables(0).Rows(cmbNumberSpravki.SelectedIndex).Item("SPR_ID")))
    End Sub
    Private Sub cmbNumberSpravki_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNumberSpravki.KeyDown
        If e.KeyCode = Keys.Enter Then tbNPP.Focus()
    End Sub

    Private Sub cmbNumberSpravki_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbNumberSpravki.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The tooltip shows the operation name from the DS_KODOP row whose index equals the exact text
    ''' match in the combo; with no match it is cleared.
    ''' </summary>
    Private Sub cmbKODOP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbKODOP.SelectedIndexChanged
        Dim rowindex As Integer = cmbKODOP.FindStringExact(cmbKODOP.Text.Trim)
        If rowindex >= 0 Then
            ToolTipKODOP.Active = False
            ' The tooltip is turned off while its text changes and then on again so the new text
            ' is shown.
            ToolTipKODOP.SetToolTip(cmbKODOP, CType(DS_KODOP.Tables(0).Rows(rowindex).Item("NAMEOP"), String))
            ToolTipKODOP.Active = True
        Else
            ToolTipKODOP.SetToolTip(cmbKODOP, "")
        End If
    End Sub

    ''' <summary>
    ''' Any typing clears the tooltip; it comes back only when an exact match selects an item.
    ''' </summary>
    Private Sub cmbKODOP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbKODOP.TextChanged
        ToolTipKODOP.SetToolTip(cmbKODOP, "")
    End Sub

    Private Sub tbPrim_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPrim.TextChanged

    End Sub

    ''' <summary>
    ''' From the remark, Enter returns focus to NPP.
    ''' </summary>
    Private Sub tbPrim_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPrim.KeyDown
        If e.KeyCode = Keys.Enter Then tbNPP.Focus()
    End Sub
End Class
