' Shared module for the W3_VK program. AppMain starts it: it loads settings, checks security and
' the user role, picks the bank, loads that bank's record, validates the program key and opens the
' main form. Most other routines run one stored procedure through the shared connection gConString
' and copy the rows into a ComboBox, a TextBox or ByRef strings. Each database routine closes
' gConString in its Finally block. They read the current bank and resident from gBANK_ID and
' gCurID, so those globals must be set before any of them is called. The remaining routines
' prepare outgoing files: a working directory, a protocol file, ARJ32 archive remarks, a count of
' archive volumes and the protocol footer.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Windows.Forms
Imports System.Data.SqlTypes

Module VK
   ''' <summary>
   ''' Used as the section name when LastBANK_ID is written to BCCAS.INI in AppMain.
   ''' </summary>
   Public Const gAppName As String = "W3_VK"
   Public blnFlagViewSendCB_PS As Boolean
   Public blnFlagViewSendCB_VBK As Boolean

#Region "Другие общие функции"
   ''' <summary>
   ''' Startup sequence. Each check either passes to the next or jumps to a label that shows a
   ''' message and ends the process with End. The main form is shown only when every check passes,
   ''' so a maintainer adding a step must keep it before FrmMain is created.
   ''' </summary>
   Public Sub AppMain()   'начальная процедура
      Dim mainForm As FrmMain
      Dim errlev As Integer

      ' Common.ReadBCCASINI and Common.CheckSecurity report success as 0. Any other value goes to
      ' the generic critical-error message.
      errlev = Common.ReadBCCASINI()
      If errlev <> 0 Then GoTo ErrorsLabel

      errlev = Common.CheckSecurity()
      If errlev <> 0 Then GoTo ErrorsLabel

      ' Only accounts with the ordinary user role may run this program. Any other role, such as an
      ' administrator, goes to NotUserLabel.
      If gUserRole = gRoleUSER Then

         'пользователи ПАК ВК
         Common.MakeConnectionString()
         ' The connection string must be built before CheckNumbersOptions and SelectInfBank run. A
         ' False result from CheckNumbersOptions ends the program at once and shows no message
         ' here.
         If CheckNumbersOptions() = False Then
            End
         End If

         'определить номер своего банка
         If UBound(g_Array_BANK_ID) > 1 Then
            ' When the upper bound of g_Array_BANK_ID is greater than 1, the user picks a bank in
            ' frmSelBank. Otherwise element 0 becomes both the user's bank and the working bank,
            ' and its BANKS record is loaded directly. A nonzero result from SelectInfBank ends
            ' the program.
            Dim selBankForm As frmSelBank
            selBankForm = New frmSelBank()
            selBankForm.ShowDialog()
         Else
            gUserBANK_ID = g_Array_BANK_ID(0)  'писать номер первого банка
            gBANK_ID = g_Array_BANK_ID(0)    'писать номер первого банка
            errlev = SelectInfBank(gBANK_ID)
            If errlev <> 0 Then End
         End If

         ' Both branches must leave a nonzero gBANK_ID. A zero value at this point ends the
         ' program silently.
         If gBANK_ID = 0 Then
            End
         End If

         ' gKEY_PRG comes from the KEY_PRG column that SelectInfBank read. A blank key stops the
         ' program and tells the user where to enter one.
         If Len(Trim(gKEY_PRG)) = 0 Then
            GoTo KeyPrgIsEmptyLabel
         End If
         ' Common.DeCod splits the key into the registered bank number, a count, a type and a
         ' date, stored in the gChk globals. A False result means the key could not be decoded.
         If Not Common.DeCod(gKEY_PRG, gChkBankRegNumber, gChkCount, gChkType, gChkDate) Then GoTo BadKeyPrgLabel
         ' For any key type other than "Z", the bank number inside the key must equal
         ' gBankRegNumber, which was loaded from BANKS. A key issued for another bank therefore
         ' stops the program.
         If gChkType <> "Z" AndAlso gChkBankRegNumber <> gBankRegNumber Then GoTo DifferentBankLabel
         ' The chosen bank is remembered as LastBANK_ID in BCCAS.INI under the Windows directory.
         ' The file name is rebuilt here, so that is the path shown if the write fails.
         gBCCASINIFileName = WindowsDirectory() & "\BCCAS.INI"
         ' The unstructured handler covers only the INI write. On Error GoTo 0 switches it off
         ' right after, so later faults are not reported as file-write errors.
         On Error GoTo ErrorSaveLabel
         SetPrivateIni(gAppName, "LastBANK_ID", gBANK_ID.ToString(), gBCCASINIFileName)
         On Error GoTo 0
         ' A Z-type key counts as a demo key. CheckDemo compares its date plus two months with the
         ' current year and month, and an expired demo closes the program.
         If UCase(gChkType) = "Z" AndAlso Not CheckDemo() Then GoTo CheckDemoLabel

         ' The main form is shown modelessly and AppMain then returns, so the message loop must be
         ' run by the caller of AppMain.
         mainForm = New FrmMain()
         mainForm.Show()
      Else
         GoTo NotUserLabel
      End If
      Exit Sub

' The labels below are reached only through GoTo, because the normal path leaves by Exit Sub. Each
' beeps, shows its own message and terminates the process with End.
ErrorsLabel:
      Beep()
      MsgBox("Критическая ошибка." & vbCrLf & "Приложение будет закрыто.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Сообщение об ошибке")
      End

NotUserLabel:
      Beep()
      MsgBox("Отказано в доступе к данному приложению." & vbCrLf & _
             "Возможно Вы являетесь Администратором или Авторизаторором Пользователей." & vbCrLf & _
             "При входе в данное приложение укажите Имя и Пароль Пользователя.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Сообщение об ошибке")
      End


ErrorSaveLabel:
      Beep()
      MsgBox("Ошибка записи информации в файл " & vbCrLf & gBCCASINIFileName & vbCrLf & Err.Description, _
             MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
      End

BadKeyPrgLabel:
      Beep()
      MsgBox("Неправильное значение ключа программного средства." & vbCrLf & _
             "Приложение будет закрыто.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
      End

DifferentBankLabel:
      Beep()
      MsgBox("Ключ программного средства не соответствует учетной информации Вашего Банка." & vbCrLf & _
             "Приложение будет закрыто.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
      End

KeyPrgIsEmptyLabel:
      Beep()
      MsgBox("Укажите Ключ программного средства в приложении ""Настройка программных средств""." & vbCrLf & _
             "Приложение будет закрыто.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
      End

CheckDemoLabel:
      Beep()
      MsgBox("Срок действия демонстрационной версии программных средств АСВКБ истек." & vbCrLf & _
             "Приложение будет закрыто.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение")
      End

    End Sub

    ''' <summary>
    ''' Calls refresh on every entry of MDIArray, from index 0 to its upper bound. Any entry that is
    ''' Nothing would raise an exception here, so the array must hold live forms.
    ''' </summary>
    Public Sub RefreshAllMDIForm()
        Dim i As Integer

        For i = 0 To UBound(MDIArray)
            MDIArray(i).refresh()
        Next i
    End Sub

#End Region

#Region "Функции заполнения XXX COMBO(списка)"


   'Функция заполнения списка валют
   Function VALWRead(ByRef CBtoFill As ComboBox) As Integer
      ' Shared return-code convention of the combo fillers in this region: 0 means rows were
      ' loaded, 8 means the reference table is empty, and 16 means an exception, which is reported
      ' through MsgError. Items are appended, never cleared, so a caller that refills a combo must
      ' clear it first.
      Dim SQLAdapter As SqlClient.SqlDataAdapter
      Dim DS As New DataSet
      Dim i As Integer

      Try
         ' SqlDataAdapter opens the connection for Fill when it is closed. The Finally block
         ' closes gConString again in every case.
         SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VALW_SELECT", gConString)
         SQLAdapter.Fill(DS)

         ' Exit Try on an empty result skips the loop but still runs the Finally block, so the
         ' return code stays 8.
         If DS.Tables(0).Rows.Count <= 0 Then
            VALWRead = 8
            Call MsgError("Заполните справочник валют." & vbCrLf, "Сообщение")
            Exit Try
         End If

         ' Only the KOD column is shown. Item index i in the combo matches row i of the result.
         For i = 0 To DS.Tables(0).Rows.Count - 1
            CBtoFill.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
         Next i

         VALWRead = 0
      Catch err As Exception
         VALWRead = 16
         Call MsgError("Ошибка чтения информации из таблицы VALW." & vbCrLf & err.ToString(), "Сообщение об ошибке")
      Finally
         gConString.Close()
      End Try
   End Function


   ' ф. заполнения списка валют по номеру контракта 
    Function KontraktVALWRead(ByVal PS_ID As Integer, ByRef CBtoFill As ComboBox, ByRef CBNameV As ComboBox) As Integer
        ' Fills two parallel combos: the currency codes of the contract PS_ID for the current bank
        ' and resident, and their names at the same indexes. An empty result returns 8 without any
        ' message.
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer
        Dim KRNAIM As String
        Try
            ' Bank, resident and contract ids are put into the command text as numbers, so
            ' gCurID.RESIDENT_ID must already be set for the current resident.
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE KONTRAKT_VALUTES @BANK_ID	   = " & _
                                                      CStr(gBANK_ID) & _
                                                      ",  @RESIDENT_ID = " & CStr(gCurID.RESIDENT_ID) & _
                                                      ",  @PS_ID       = " & CStr(PS_ID), gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                KontraktVALWRead = 8
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                ' KRNAIM is reset for each row so that a failed lookup adds an empty name. This
                ' keeps the two combos the same length.
                KRNAIM = ""
                CBtoFill.Items.Add(DS.Tables(0).Rows(i).Item("KVALK"))
                ' VALW_GetName runs its own query and closes gConString in its own Finally block.
                ' Its return code is ignored; a missing name simply leaves KRNAIM empty.
                Call VALW_GetName(CStr(DS.Tables(0).Rows(i).Item("KVALK")), KRNAIM)
                CBNameV.Items.Add(KRNAIM)
            Next i

            KontraktVALWRead = 0
        Catch err As Exception
            KontraktVALWRead = 16
            Call MsgError("Ошибка чтения информации из таблицы KONTRAKT." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    'Функция заполнения списка валют с наименованиями
    Function VALWRead_For_2(ByRef CBtoFill As ComboBox, ByRef CBNameV As ComboBox) As Integer
        ' Same query as VALWRead, but it also fills CBNameV with NAMEV at matching indexes, so a
        ' selected code index can be used to read its name.
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VALW_SELECT", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                VALWRead_For_2 = 8
                Call MsgError("Заполните справочник валют." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CBtoFill.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
                CBNameV.Items.Add(DS.Tables(0).Rows(i).Item("NAMEV"))
            Next i

            VALWRead_For_2 = 0
        Catch err As Exception
            VALWRead_For_2 = 16
            Call MsgError("Ошибка чтения информации из таблицы VALW." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the repayment-term codes. Each item is shown as "KOD - NAMEPOG", so callers that need
    ''' the code must split the text at " - ".
    ''' </summary>
    Function POGASHENRead(ByRef CBtoFill As ComboBox) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE POGASHEN_SELECT ", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                POGASHENRead = 8
                Call MsgError("Заполните справочник кодов сроков погашения." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                ' Concatenating a DBNull column with & gives an empty part rather than an
                ' exception.
                CBtoFill.Items.Add(DS.Tables(0).Rows(i).Item("KOD") & " - " & DS.Tables(0).Rows(i).Item("NAMEPOG"))
            Next i
            POGASHENRead = 0
        Catch err As Exception
            POGASHENRead = 16
            Call MsgError("Ошибка чтения информации из таблицы POGASHEN." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds LIBOR items from every LIBOR row combined with the currency code KODV. If KODV is
    ''' Nothing, Trim throws and the function returns 16.
    ''' </summary>
    Function LIBORRead(ByRef CBtoFill As ComboBox, ByVal KODV As String) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE LIBOR_SELECT ", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                LIBORRead = 8
                Call MsgError("Заполните справочник кодов ЛИБОР." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                ' Example: KOD "A" with KODV " B " gives "AB - " followed by NAMEL.
                CBtoFill.Items.Add(DS.Tables(0).Rows(i).Item("KOD") & KODV.Trim() & " - " & DS.Tables(0).Rows(i).Item("NAMEL"))
            Next i
            LIBORRead = 0
        Catch err As Exception
            LIBORRead = 16
            Call MsgError("Ошибка чтения информации из таблицы LIBOR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Looks up one currency name by code. Returns 0 with the name when found. When no row matches,
    ''' it returns 8 and sets the name to an empty string. It returns 16 on error.
    ''' </summary>
    Public Function VALW_GetName(ByVal KODE As String, ByRef KRNAIM As String) As Integer
        Dim SQLAdapter As New SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        Try
            ' The code is passed as a real SQL parameter. If(KODE, "") sends an empty string
            ' instead of Nothing.
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE  VALW_SELECT_NAME @KOD= @KOD", gConString)
            SQLAdapter.SelectCommand.Parameters.AddWithValue("@KOD", If(KODE, ""))
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                KRNAIM = ""
                VALW_GetName = 8
                Exit Try
            Else
                ' NAMEV is assigned without a DBNull check. A NULL name fails the conversion to
                ' String and ends in the 16 branch.
                KRNAIM = DS.Tables(0).Rows(0).Item("NAMEV")
                VALW_GetName = 0
            End If

        Catch err As Exception
            VALW_GetName = 16
            Call MsgError("Ошибка чтения информации из таблицы VALW." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

   'Функция заполнения списка государств
   Function CountryRead(ByRef CmbName As ComboBox, ByRef CmbKod As ComboBox) As Integer
      ' Fills two parallel combos from OKSMT: country names in CmbName and their codes in CmbKod
      ' at the same index. This keeps a name selection and its code in step.
      Dim SQLAdapter As SqlClient.SqlDataAdapter
      Dim DS As New DataSet
      Dim i As Integer

      Try
         SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE OKSMT_SELECT", gConString)
         SQLAdapter.Fill(DS)

         If DS.Tables(0).Rows.Count <= 0 Then
            CountryRead = 8
            Call MsgError("Заполните справочник Стран мира." & vbCrLf, "Сообщение")
            Exit Try
         End If

         ' Both combos get an item for every row, so their counts stay equal as long as both were
         ' empty beforehand.
         For i = 0 To DS.Tables(0).Rows.Count - 1
            CmbName.Items.Add(DS.Tables(0).Rows(i).Item("NAMES"))
            CmbKod.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
         Next i

         CountryRead = 0
      Catch err As Exception
         CountryRead = 16
         Call MsgError("Ошибка чтения информации из таблицы OKSMT." & vbCrLf & err.ToString(), "Сообщение об ошибке")
      Finally
         gConString.Close()
      End Try
   End Function


   'Функция заполнения списка кодов государств
   Function KODSRead(ByRef CmbKod As ComboBox) As Integer
      ' Same OKSMT query as CountryRead, but only the codes are loaded.
      Dim SQLAdapter As SqlClient.SqlDataAdapter
      Dim DS As New DataSet
      Dim i As Integer

      Try
         SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE OKSMT_SELECT", gConString)
         SQLAdapter.Fill(DS)

         If DS.Tables(0).Rows.Count <= 0 Then
            KODSRead = 8
            Call MsgError("Заполните справочник Стран мира." & vbCrLf, "Сообщение")
            Exit Try
         End If

         For i = 0 To DS.Tables(0).Rows.Count - 1
            CmbKod.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
         Next i
         KODSRead = 0
      Catch err As Exception
         KODSRead = 16
         Call MsgError("Ошибка чтения информации из таблицы OKSMT." & vbCrLf & err.ToString(), "Сообщение об ошибке")
      Finally
         gConString.Close()
      End Try
   End Function

    ''' <summary>
    ''' Loads the accounts of the current resident. The DataSet comes from the caller so that combo
    ''' index i can be matched to the full row i. An empty result returns 8 without a message.
    ''' </summary>
    Function Read_Schet(ByRef CmbSchet As ComboBox, ByRef DS As DataSet) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE SCHET_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(gCurID.RESIDENT_ID), gConString)
            ' DS is not cleared here. Rows from a second call on the same set are added to the
            ' same table, so the caller should pass a new or cleared DataSet.
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_Schet = 8
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbSchet.Items.Add(Trim(DS.Tables(0).Rows(i).Item("N_SCHET")))
            Next i

            Read_Schet = 0
        Catch err As Exception
            Read_Schet = 16
            Call MsgError("Ошибка чтения информации из таблицы  SCHET." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Account list for a report, by an explicit resident id instead of gCurID. A non-positive id
    ''' clears the combo and runs no query; the function then returns the default value 0.
    ''' </summary>
    Function Read_Schet_For_Otchet(ByRef CmbSchet As ComboBox, ByVal RESIDENT_ID As Integer) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer
        Dim DS As DataSet = New DataSet

        ' The success path appends to CmbSchet without clearing it first, so the caller must clear
        ' the combo before calling with a positive id.
        If RESIDENT_ID > 0 Then

            Try
                SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE SCHET_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(RESIDENT_ID), gConString)
                SQLAdapter.Fill(DS)

                If DS.Tables(0).Rows.Count <= 0 Then
                    Read_Schet_For_Otchet = 8
                    Exit Try
                End If

                For i = 0 To DS.Tables(0).Rows.Count - 1
                    CmbSchet.Items.Add(Trim(DS.Tables(0).Rows(i).Item("N_SCHET")))
                Next i

                Read_Schet_For_Otchet = 0
            Catch err As Exception
                Read_Schet_For_Otchet = 16
                Call MsgError("Ошибка чтения информации из таблицы  SCHET." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Finally
                gConString.Close()
            End Try

        Else

            ' Clearing here is what empties the account list when the report has no resident
            ' selected.
            CmbSchet.Items.Clear()

        End If

    End Function

    Function Read_PS_For_Otchet(ByRef CmbPS As ComboBox, ByVal RESIDENT_ID As Integer) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer
        Dim DS As DataSet = New DataSet

        If RESIDENT_ID > 0 Then

            Try
                ' The literal 0 for @TYPE is fixed here. Read_PS_By_Resident passes the same
                ' value.
                SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE PS_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(RESIDENT_ID) & _
                ", @TYPE        =0", gConString)
                SQLAdapter.Fill(DS)

                If DS.Tables(0).Rows.Count <= 0 Then
                    Read_PS_For_Otchet = 8
                    Exit Try
                End If

                For i = 0 To DS.Tables(0).Rows.Count - 1
                    CmbPS.Items.Add(Trim(DS.Tables(0).Rows(i).Item("N_PS")))
                Next i

                Read_PS_For_Otchet = 0
            Catch err As Exception
                Read_PS_For_Otchet = 16
                Call MsgError("Ошибка чтения информации из таблицы  PS." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Finally
                gConString.Close()
            End Try

        Else

            CmbPS.Items.Clear()

        End If

    End Function

    ''' <summary>
    ''' Fills the resident names of the current bank, filtered by the user's NSET value. The caller
    ''' keeps DS so a selected name's index leads to the same row.
    ''' </summary>
    Function Read_Residents(ByRef CmbResidents As ComboBox, ByRef DS As DataSet) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE RESIDENTS_SELECT         @BANK_ID = " & CStr(gBANK_ID) & _
                ",         @NSET = @NSET", gConString)
            ' "" & gUserNSet turns Nothing into an empty string before it is sent as the @NSET
            ' parameter.
            SQLAdapter.SelectCommand.Parameters.AddWithValue("@NSET", "" & gUserNSet)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_Residents = 8
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbResidents.Items.Add(Trim(DS.Tables(0).Rows(i).Item("NAMER")))
            Next i

            Read_Residents = 0
        Catch err As Exception
            Read_Residents = 16
            Call MsgError("Ошибка чтения информации из таблицы  RESIDENTS." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ' функция чтения счетов в рублях 
    Function Read_Rub_Schet(ByRef CmbSchet As ComboBox, ByRef DS As DataSet) As Integer
        ' Loads the ruble accounts of the current resident. Unlike Read_Schet, it clears DS first
        ' and tells the user with a message box when the list is empty.
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE SCHET_RUB_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(gCurID.RESIDENT_ID), gConString)
            ' Clearing before Fill keeps only this query's rows in the caller's DataSet, so combo
            ' indexes match row indexes.
            DS.Clear()
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_Rub_Schet = 8
                Call MsgBox("Список рублевых счетов пуст.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbSchet.Items.Add(Trim(DS.Tables(0).Rows(i).Item("N_SCHET")))
            Next i

            Read_Rub_Schet = 0
        Catch err As Exception
            Read_Rub_Schet = 16
            Call MsgError("Ошибка чтения информации из таблицы  SCHET." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function


    ' функция чтения паспортов сделок 
    Function Read_PS(ByRef CmbPS As ComboBox, ByRef DS As DataSet) As Integer
        ' Loads the contract numbers (N_PS) of the current resident through PS_VALW_SELECT into
        ' the combo and the caller's DataSet.
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE PS_VALW_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & _
            ", @RESIDENT_ID = " & CStr(gCurID.RESIDENT_ID), gConString)
            DS.Clear()
            SQLAdapter.Fill(DS)
            ' The combo is filled before the row count is checked, so an empty result adds nothing
            ' and returns 8 without a message.
            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbPS.Items.Add(Trim(DS.Tables(0).Rows(i).Item("N_PS")))
            Next i

            Read_PS = 0
            ' Return code 0 is set first and replaced by 8 only when no rows came back.
            If DS.Tables(0).Rows.Count <= 0 Then Read_PS = 8
        Catch err As Exception
            Read_PS = 16
            Call MsgError("Ошибка чтения информации из таблицы  PS." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try

    End Function

    Function Read_PS_By_Resident(ByRef CmbPS As ComboBox, ByRef DS As DataSet, ByVal RESIDENT_ID As Integer) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try

            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE PS_SELECT  @BANK_ID     = " & CStr(gBANK_ID) & _
            ", @RESIDENT_ID = " & CStr(RESIDENT_ID) & ", @TYPE        = 0", gConString)
            DS.Clear()
            SQLAdapter.Fill(DS)
            For i = 0 To DS.Tables(0).Rows.Count - 1
                ' N_PS is added as the raw column value without Trim, unlike the other readers, so
                ' any padding the column holds stays in the item text.
                CmbPS.Items.Add((DS.Tables(0).Rows(i).Item("N_PS")))
            Next i

            Read_PS_By_Resident = 0
            If DS.Tables(0).Rows.Count <= 0 Then Read_PS_By_Resident = 8

        Catch err As Exception
            Read_PS_By_Resident = 16
            Call MsgError("Ошибка чтения информации из таблицы  PS." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try

    End Function


    ''' <summary>
    ''' Shows the currency code KVALK of the current contract, identified by gCurID.PS_ID and
    ''' RESIDENT_ID.
    ''' </summary>
    Sub ReadCurrentPS(ByRef TxtBox As TextBox)
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        Try

            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE PS_SELECT_BY_ID  @BANK_ID     = " & CStr(gBANK_ID) & _
            ", @RESIDENT_ID = " & CStr(gCurID.RESIDENT_ID) & ", @PS_ID       = " & CStr(gCurID.PS_ID), gConString)
            SQLAdapter.Fill(DS)

            ' Exactly one row is required. Zero or several rows clear the TextBox and report an
            ' error. A NULL KVALK fails the assignment and is reported from the Catch block.
            If DS.Tables(0).Rows.Count = 1 Then
                TxtBox.Text = DS.Tables(0).Rows(0).Item("KVALK")
            Else
                TxtBox.Text = ""
                Call MsgError("Ошибка чтения информации из таблицы  PS.", "Сообщение об ошибке")
            End If

        Catch err As Exception
            Call MsgError("Ошибка чтения информации из таблицы  PS." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the operation-kind codes. An empty reference table returns 8 and shows a message.
    ''' </summary>
    Function Read_VIDOP(ByRef CmbVIDOP As ComboBox) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VIDOP_SELECT ", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_VIDOP = 8
                Call MsgError("Справочник видов операций пуст." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbVIDOP.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
            Next i

            Read_VIDOP = 0
        Catch err As Exception
            Read_VIDOP = 16
            Call MsgError("Ошибка чтения информации из таблицы  VIDOP." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ' чтение видов операций 
    Function Read_VIDOP_DS(ByRef CmbVIDOP As ComboBox, ByRef DS As DataSet) As Integer
        ' Same operation-kind query as Read_VIDOP, but the rows are kept in the caller's DataSet,
        ' which is cleared first so indexes line up with the combo.
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VIDOP_SELECT ", gConString)
            DS.Clear()
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_VIDOP_DS = 8
                Call MsgError("Справочник видов операций пуст." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbVIDOP.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
            Next i

            Read_VIDOP_DS = 0
        Catch err As Exception
            Read_VIDOP_DS = 16
            Call MsgError("Ошибка чтения информации из таблицы  VIDOP." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the security-kind codes from VIDOB. It uses the same 0/8/16 return codes.
    ''' </summary>
    Function Read_VIDOB(ByRef CmbKODOB As ComboBox) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VIDOB_SELECT", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_VIDOB = 8
                Call MsgError("Справочник видов обеспечений пуст." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbKODOB.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
            Next i

            Read_VIDOB = 0
        Catch err As Exception
            Read_VIDOB = 16
            Call MsgError("Ошибка чтения информации из таблицы  VIDOB." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the supporting-document codes from CONFIRM_DOC. It uses the same 0/8/16 return codes.
    ''' </summary>
    Function Read_CONFIRM_DOC(ByRef CmbKOD As ComboBox) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE CONFIRM_DOC_SELECT ", gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Read_CONFIRM_DOC = 8
                Call MsgError("Справочник подтверждающих документов пуст." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                CmbKOD.Items.Add(DS.Tables(0).Rows(i).Item("KOD"))
            Next i

            Read_CONFIRM_DOC = 0
        Catch err As Exception
            Read_CONFIRM_DOC = 16
            Call MsgError("Ошибка чтения информации из таблицы CONFIRM_DOC." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Looks up one country name by code. It uses the same pattern and return codes as
    ''' VALW_GetName, with the output in NAIM.
    ''' </summary>
    Public Function OKSMT_GetName(ByVal KODE As String, ByRef NAIM As String) As Integer
        Dim SQLAdapter As New SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE OKSMT_SELECT_NAME @KOD= @KOD", gConString)
            SQLAdapter.SelectCommand.Parameters.AddWithValue("@KOD", If(KODE, ""))
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                NAIM = ""
                OKSMT_GetName = 8
            Else
                ' NAMES is assigned without a DBNull check, so a NULL name raises an exception and
                ' the function returns 16.
                NAIM = DS.Tables(0).Rows(0).Item("NAMES")
                OKSMT_GetName = 0
            End If

        Catch err As Exception
            OKSMT_GetName = 16
            Call MsgError("Ошибка чтения информации из таблицы OKSMT." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the contract kinds of the given Type. Each item is "KOD-NAMEVID", joined by a single
    ''' hyphen with no spaces.
    ''' </summary>
    Function Vid_KontrRead(ByRef CmbName As ComboBox, ByVal Type As Integer) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim i As Integer

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE VID_KONTR_SELECT @TYPE	= " & CStr(Type), gConString)
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                Vid_KontrRead = 8
                Call MsgError("Заполните справочник видов контрактов (кредитных договоров)." & vbCrLf, "Сообщение")
                Exit Try
            End If

            For i = 0 To DS.Tables(0).Rows.Count - 1
                ' The hyphen separator differs from the " - " used by POGASHENRead and LIBORRead.
                ' Callers that parse the code back must use the matching separator.
                CmbName.Items.Add(DS.Tables(0).Rows(i).Item("KOD") & "-" & DS.Tables(0).Rows(i).Item("NAMEVID"))
            Next i

            Vid_KontrRead = 0
        Catch err As Exception
            Vid_KontrRead = 16
            Call MsgError("Ошибка чтения информации из таблицы VID_KONTR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Sets the resident id that most queries in this module read from gCurID. It must be called
    ''' before loading accounts, contracts or certificates for a newly chosen resident.
    ''' </summary>
    Sub Resident_Change(ByVal intRESIDENT_ID As Integer)
        gCurID.RESIDENT_ID = intRESIDENT_ID
    End Sub

    'проверка формата паспорта сделки
   Function Check_Format_PS(ByVal PS As String, ByRef Message As String) As Boolean
      ' Checks a contract number by fixed character positions. Positions 1-2 hold the year, 3-4
      ' the month, 5-8 the serial number, 10-13 the bank number, 15-18 the office number, 20 the
      ' contract kind and 22 the reserve digit. Positions 9, 14, 19 and 21 are not examined. The
      ' first failing part returns False with its message in Message. Example:
      ' "11050001/0001/0000/1/0" passes every check up to the year compared with today.
      Dim blnFlagResults As Boolean = True
      Dim intPart As Integer
      Dim strPart As String

      Message = ""

      '--- Проверки значений составных частей ---

      'год - первые 2 цифры
      strPart = Mid(PS, 1, 2)
      Try
         ' Mid returns an empty string past the end of PS, and CInt of that throws. A too-short
         ' number therefore fails in a Catch with the message for the first missing part.
         intPart = CInt(strPart)
         ' A two-digit year greater than the current year modulo 100 is rejected. Any year up to
         ' the current one, including 00, is accepted.
         If intPart > Today.Year Mod 100 Then
            blnFlagResults = False
            Message = "Некорректное значение года в номере Паспорта сделки."
            Return blnFlagResults
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение года в номере Паспорта сделки."
         Return blnFlagResults
      End Try

      'месяц - следующие 2 цифры
      strPart = Mid(PS, 3, 2)
      Try
         intPart = CInt(strPart)
         ' Month must be 1 to 12. For example "13" or "00" fails here.
         If intPart < 1 Or intPart > 12 Then
            blnFlagResults = False
            Message = "Некорректное значение месяца в номере Паспорта сделки."
            Return blnFlagResults
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение месяца в номере Паспорта сделки."
         Return blnFlagResults
      End Try

      'порядковый номер - следующие 4 цифры
      strPart = Mid(PS, 5, 4)
      Try
         intPart = CInt(strPart)
         ' Serial number must be 1 to 9999. Four digits can never exceed 9999, so in practice only
         ' "0000" fails.
         If intPart < 1 Or intPart > 9999 Then
            blnFlagResults = False
            Message = "Некорректное значение порядкового номера Паспорта сделки."
            Return blnFlagResults
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение порядкового номера Паспорта сделки."
         Return blnFlagResults
      End Try

      'регистрационный номер банка - следующие 4 цифры
      strPart = Mid(PS, 10, 4)
      Try

         ' The bank number must parse and must not be zero. It is not compared with gBankRegNumber
         ' here.
         intPart = CInt(strPart)
         If intPart = 0 Then
            blnFlagResults = False
            Message = "Некорректное значение регистрационного номера банка в номере Паспорта сделки."
            Return blnFlagResults
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение регистрационного номера банка в номере Паспорта сделки."
         Return blnFlagResults
      End Try

      'регистрационный номер дополнительного офиса - следующие 4 цифры
      strPart = Mid(PS, 15, 4)
      Try
         ' The office number only has to parse as an integer. Zero is allowed.
         intPart = CInt(strPart)
      Catch
         blnFlagResults = False
         Message = "Некорректное значение регистрационного номера банка в номере Паспорта сделки."
         Return blnFlagResults
      End Try

      'код вида контракта - 1 цифра
      strPart = Mid(PS, 20, 1)
      Try
         ' Contract kind must be a digit from 1 to 9.
         intPart = CInt(strPart)
         If intPart < 1 Or intPart > 9 Then
            blnFlagResults = False
            Message = "Некорректное значение кода вида контракта в номере Паспорта сделки."
            Return blnFlagResults
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение кода вида контракта в номере Паспорта сделки."
         Return blnFlagResults
      End Try

      'резервная позиция - 1 цифра
      strPart = Mid(PS, 22, 1)
      Try
         ' The reserve position must be 0. Unlike the other checks, this one falls through to the
         ' final Return instead of returning at once.
         intPart = CInt(strPart)
         If intPart <> 0 Then
            blnFlagResults = False
            Message = "Некорректное значение резервной позиции в номере Паспорта сделки."
            Exit Try
         End If
      Catch
         blnFlagResults = False
         Message = "Некорректное значение резервной позиции в номере Паспорта сделки."
      End Try

      ' True only if no check set the flag to False.
      Return blnFlagResults

    End Function


    ''' <summary>
    ''' Builds a Crystal Reports formula date literal. It assumes FormatDateForSQL returns the year
    ''' at characters 3-6, the month at 8-9 and the day at 11-12.
    ''' </summary>
    Function FormatDateForCrystal(ByVal strDate As String) As String
        Dim strBuffer As String = FormatDateForSQL(strDate)
        ' Any change to the format produced by FormatDateForSQL shifts these offsets and breaks
        ' the literal.
        Dim strYear As String = Mid(strBuffer, 3, 4)
        Dim strMonth As String = Mid(strBuffer, 8, 2)
        Dim strDay As String = Mid(strBuffer, 11, 2)


        ' Example result: year 2010, month 03, day 05 give "Date( 2010, 03, 05 )".
        FormatDateForCrystal = "Date( " & strYear & ", " & strMonth & ", " & strDay & " )"

    End Function

    '============================================================
    ' функция проверки номера ГТД № на совпадение с запретом
    '============================================================

    Function CheckGTD(ByVal strN_GTD As String) As Boolean

        Return True

    End Function

#End Region

#Region "Чтение информации банка"
    ''' <summary>
    ''' Loads one BANKS record into the gBank globals and gKEY_PRG. The parameter gBANK_ID shadows
    ''' the global of the same name, so the value passed in is what is queried. Returns 0 on
    ''' success, 8 if no record exists and 16 on error.
    ''' </summary>
    Function SelectInfBank(ByVal gBANK_ID As Integer) As Integer
        Dim TempError As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet
        Dim dr As DataRow

        ' The return value starts at 0 and is changed only by the not-found and exception
        ' branches.
        SelectInfBank = 0

        Try
            ' The result table is named BANKS, but the code reads it as Tables(0), which is the
            ' same table because the DataSet is new.
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE BANKS_SELECT_BY_ID @BANK_ID = " & CStr(gBANK_ID), gConString)
            SQLAdapter.Fill(DS, "BANKS")

            If DS.Tables(0).Rows.Count = 0 Then
                MsgBox("Учетная запись Банка с номером " & CStr(gBANK_ID) & " не найдена ." & vbCrLf & _
              "Проверьте существование учетной записи Банка в приложении Настройка программных средств.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение")
                SelectInfBank = 8
                Exit Try
            End If

            ' Only the first row is used. Each column below maps DBNull to an empty string and
            ' trims other values, so the globals never hold Nothing from this read.
            dr = DS.Tables(0).Rows(0)


            If IsDBNull(dr("OGRNB")) Then
                gBankOGRN = ""
            Else
                gBankOGRN = Trim(dr("OGRNB"))
            End If
            If IsDBNull(dr("REGNB")) Then
                gBankRegNumber = ""
            Else
                gBankRegNumber = Trim(dr("REGNB"))
            End If

            If IsDBNull(dr("NAMEB")) Then
                gBankName = ""
            Else
                gBankName = Trim(dr("NAMEB"))
            End If

            If IsDBNull(dr("OKPOB")) Then
                gBankOKPO = ""
            Else
                gBankOKPO = Trim(dr("OKPOB"))
            End If

            If IsDBNull(dr("BIK")) Then
                gBankBIK = ""
            Else
                gBankBIK = Trim(dr("BIK"))
            End If

            If IsDBNull(dr("OKATO")) Then
                gBankOKATO = ""
            Else
                gBankOKATO = Trim(dr("OKATO"))
            End If

            If IsDBNull(dr("ADRES")) Then
                gBankAdres = ""
            Else
                gBankAdres = Trim(dr("ADRES"))
            End If

            If IsDBNull(dr("POST_ADRES")) Then
                gBankPostAdres = ""
            Else
                gBankPostAdres = Trim(dr("POST_ADRES"))
            End If

            ' The program key read here is what AppMain later decodes and checks against
            ' gBankRegNumber.
            If IsDBNull(dr("KEY_PRG")) Then
                gKEY_PRG = ""
            Else
                gKEY_PRG = Trim(dr("KEY_PRG"))
            End If


        Catch err As Exception
            Call MsgError("Ошибка чтения информации из таблицы BANKS." & vbCrLf & err.ToString(), "Сообщение об ошибке.")
            SelectInfBank = 16
            ' Exit Function still runs the Finally block, so the connection is closed before
            ' returning 16.
            Exit Function
        Finally
            gConString.Close()
        End Try


    End Function

     
#End Region

#Region "Функции вывода информации в закладку ""Справочная информация"" основной формы (форма FrmMain)."

    ''' <summary>
    ''' Fills the certificate list for the current resident with display text "Справка №
    ''' &lt;SPR_ID&gt;  от &lt;D_PRED as dd.MM.yyyy&gt;". Both the combo and DS_SPR are cleared
    ''' first, so combo index i matches row i.
    ''' </summary>
    Sub ReadSPR_VAL_OPR(ByRef cmbSPR As ComboBox, ByRef DS_SPR As DataSet)
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim CountRows As Integer = 0

        Try
            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_VAL_OPR_SELECT @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)


            ' Clearing both before Fill keeps the combo and the DataSet the same length after a
            ' refill.
            cmbSPR.Items.Clear()
            DS_SPR.Clear()
            SQLAdapaterSPR.Fill(DS_SPR, "SPR_COMBO")

            For CountRows = 0 To DS_SPR.Tables(0).Rows.Count - 1
                ' CDate of a NULL D_PRED throws. The rows added before it stay in the combo, and
                ' the error is reported.
                cmbSPR.Items.Add("Справка № " & Trim(DS_SPR.Tables(0).Rows(CountRows).Item("SPR_ID")) & "  от " & Format(CDate(DS_SPR.Tables(0).Rows(CountRows).Item("D_PRED")), "dd.MM.yyyy"))
            Next

        Catch err As Exception
            Call MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Sub
        Finally
            gConString.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same query and clearing as ReadSPR_VAL_OPR, but each item is just the trimmed SPR_ID.
    ''' </summary>
    Sub SPR_VAL_OPR_TO_COMBOBOX(ByRef cmbSPR As ComboBox, ByRef DS_SPR As DataSet)
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim CountRows As Integer = 0

        Try
            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_VAL_OPR_SELECT @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            cmbSPR.Items.Clear()
            DS_SPR.Clear()
            SQLAdapaterSPR.Fill(DS_SPR, "SPR_COMBO")

            For CountRows = 0 To DS_SPR.Tables(0).Rows.Count - 1
                cmbSPR.Items.Add(Trim(DS_SPR.Tables(0).Rows(CountRows).Item("SPR_ID")))
            Next

        Catch err As Exception
            Call MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Sub
        Finally
            gConString.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Ruble-certificate counterpart of SPR_VAL_OPR_TO_COMBOBOX, reading SPR_RUB_SELECT for the
    ''' current resident.
    ''' </summary>
    Sub SPR_RUB_TO_COMBOBOX(ByRef cmbSPR As ComboBox, ByRef DS_SPR As DataSet)
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim CountRows As Integer = 0

        Try
            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_RUB_SELECT @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            cmbSPR.Items.Clear()
            DS_SPR.Clear()
            SQLAdapaterSPR.Fill(DS_SPR, "SPR_COMBO")

            For CountRows = 0 To DS_SPR.Tables(0).Rows.Count - 1
                cmbSPR.Items.Add(Trim(DS_SPR.Tables(0).Rows(CountRows).Item("SPR_ID")))
            Next

        Catch err As Exception
            Call MsgError("Ошибка чтения информации из таблицы SPR_RUB." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Sub
        Finally

            gConString.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Returns how many certificates the current resident has. An error also returns 0, after a
    ''' message, so a caller cannot tell an error apart from an empty list by the value alone.
    ''' </summary>
    Function CountSPR_VAL_OPR() As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        CountSPR_VAL_OPR = 0
        Try
            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_VAL_OPR_SELECT @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)


            SQLAdapaterSPR.Fill(DS_SPR)

            ' Counts rows of the first result table of SPR_VAL_OPR_SELECT.
            CountSPR_VAL_OPR = DS_SPR.Tables(0).Rows.Count
        Catch err As Exception
            CountSPR_VAL_OPR = 0
            Call MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Ruble-certificate counterpart of CountSPR_VAL_OPR. It also returns 0 on error.
    ''' </summary>
    Function CountSPR_RUB() As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        CountSPR_RUB = 0
        Try


            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_RUB_SELECT @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            CountSPR_RUB = DS_SPR.Tables(0).Rows.Count

        Catch err As Exception
            CountSPR_RUB = 0
            Call MsgError("Ошибка чтения информации из таблицы SPR_RUB." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' Asks SPR_VAL_OPR_DEF_NPP for the next free line number within certificate SPR_ID for the
    ''' current resident. Returns -1 on any failure.
    ''' </summary>
    Function NextFreeNPP(ByVal SPR_ID As Integer) As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        ' -1 is the failure marker. Callers must test for it before using the value as a number.
        NextFreeNPP = -1
        Try


            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_VAL_OPR_DEF_NPP @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID) & ", @SPR_ID = " & _
                                               CStr(SPR_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            ' Only the NPP column of the first row is read. No row, or a NULL value, throws and
            ' ends in the -1 branch with a message.
            NextFreeNPP = DS_SPR.Tables(0).Rows(0).Item("NPP")

        Catch err As Exception
            NextFreeNPP = -1
            Call MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Ruble counterpart of NextFreeNPP, using SPR_RUB_DEF_NPP. It has the same -1 failure marker
    ''' and reads the first-row NPP in the same way.
    ''' </summary>
    Function NextFreeNPP_RUB(ByVal SPR_ID As Integer) As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        NextFreeNPP_RUB = -1
        Try


            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_RUB_DEF_NPP @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID) & ", @SPR_ID = " & _
                                               CStr(SPR_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            NextFreeNPP_RUB = DS_SPR.Tables(0).Rows(0).Item("NPP")

        Catch err As Exception
            NextFreeNPP_RUB = -1
            Call MsgError("Ошибка чтения информации из таблицы SPR_RUB." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Next free certificate id for the current resident, taken from the SPR_ID column of the first
    ''' row. Returns -1 if the procedure returns no row or fails.
    ''' </summary>
    Function NextFreeNSPR() As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        NextFreeNSPR = -1

        Try


            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_VAL_OPR_DEF_SPR_ID @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            NextFreeNSPR = DS_SPR.Tables(0).Rows(0).Item("SPR_ID")
        Catch err As Exception
            NextFreeNSPR = -1
            Call MsgError("Ошибка чтения информации из таблицы SPR_VAL_OPR." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Next free payment line number for the current resident from OPLATA_DEF_NPP. Returns -1 on
    ''' failure.
    ''' </summary>
    Function NextFreeOplataNPP() As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        NextFreeOplataNPP = -1

        Try


            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE OPLATA_DEF_NPP @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            NextFreeOplataNPP = DS_SPR.Tables(0).Rows(0).Item("NPP")
        Catch err As Exception
            NextFreeOplataNPP = -1
            Call MsgError("Ошибка чтения информации из таблицы OPLATA." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Ruble counterpart of NextFreeNSPR. Returns -1 on failure.
    ''' </summary>
    Function NextFreeNSPR_RUB() As Integer
        Dim SQLAdapaterSPR As SqlClient.SqlDataAdapter
        Dim DS_SPR As New DataSet

        NextFreeNSPR_RUB = -1
        Try
            SQLAdapaterSPR = New SqlClient.SqlDataAdapter("EXECUTE SPR_RUB_DEF_SPR_ID @BANK_ID = " & _
                                             CStr(gBANK_ID) & ", @RESIDENT_ID = " & _
                                              CStr(gCurID.RESIDENT_ID), gConString)

            SQLAdapaterSPR.Fill(DS_SPR)
            NextFreeNSPR_RUB = DS_SPR.Tables(0).Rows(0).Item("SPR_ID")

        Catch err As Exception
            NextFreeNSPR_RUB = -1
            Call MsgError("Ошибка чтения информации из таблицы SPR_RUB." & vbCrLf & err.ToString(), "Сообщение об ошибке")
            Exit Function
        Finally
            gConString.Close()
        End Try
    End Function

#End Region

#Region "Функции для работы с формированием передаваемой информации в ВК"

    ''' <summary>
    ''' Prepares the working directory. It creates strPath if Dir finds no directory there;
    ''' otherwise it deletes the files inside. Returns 0 on success and -16 after a message on
    ''' failure.
    ''' </summary>
    Function MakeTempDir(ByVal strPath As String) As Integer
        MakeTempDir = 0
        'делаем каталог передаваемой информации
        If Len(Trim(Dir(strPath, FileAttribute.Directory))) = 0 Then
            Try
                ' MkDir creates only the last level, so the parent directory must already exist.
                MkDir(strPath)
            Catch e As Exception
                Beep()
                MsgBox("Ошибка при создании каталога " & strPath & vbCrLf & e.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
                MakeTempDir = -16
                Exit Function
            End Try
        ElseIf Len(Trim(Dir(strPath & "\", FileAttribute.Directory))) <> 0 Then
            'каталог есть, очищаем его
            Try
                ' The second Dir call, with a trailing backslash, must also return a name before
                ' the files are deleted. The pattern *.* removes files only; subdirectories stay.
                Kill(strPath & "\*.*")
            Catch e As Exception
                Beep()
                MsgBox("Ошибка при удалении информации из каталога " & strPath & vbCrLf & e.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
                MakeTempDir = -16
                Exit Function
            End Try
        End If
        MakeTempDir = 0
    End Function
    ''' <summary>
    ''' Creates an empty protocol file and returns its VB file number through intNFileProtokol. The
    ''' caller writes with Print, passes the number to MakeFootProtokol and must close it with
    ''' FileClose.
    ''' </summary>
    Function MakeProtokol(ByVal strNameFileProtokol As String, ByRef intNFileProtokol As Integer) As Integer
        'делаем файл протокола
        MakeProtokol = 0
        Try
            ' Errors from deleting an old protocol, for example when none exists, are deliberately
            ' ignored.
            Kill(strNameFileProtokol)
        Catch e As Exception
        End Try

        ' FreeFile must be called just before FileOpen so the number is not taken by another open
        ' in between.
        intNFileProtokol = FreeFile()
        Try
            FileOpen(intNFileProtokol, strNameFileProtokol, OpenMode.Output)
        Catch e As Exception
            Beep()
            MsgBox("Ошибка при создании файла " & strNameFileProtokol & vbCrLf & e.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
            MakeProtokol = -16
            Exit Function
        End Try

        MakeProtokol = 0
    End Function
    ''' <summary>
    ''' Checks, in order, the directories for Central Bank output, protocols and temporary files.
    ''' The first missing one shows its message and returns False, so later directories are not
    ''' checked.
    ''' </summary>
    Function CheckPathSendCB() As Boolean
        'проверка наличия всех каталогов     
        Dim blnFlagResult As Boolean = True
        ' A blank or Nothing path also yields an empty Dir result, so unset settings are reported
        ' as missing directories.
        If Len(Trim(Dir(gPathCentralBank, FileAttribute.Directory))) = 0 Then
            Beep()
            MsgBox("Каталог для информации передаваемой в ЦБ России (указанный в настройке программных средств) не найден.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
            blnFlagResult = False
            GoTo EndPointLabel
        End If
        If Len(Trim(Dir(gPathProtokol, FileAttribute.Directory))) = 0 Then
            Beep()
            MsgBox("Каталог для протоколов (указанный в настройке программных средств) не найден.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
            blnFlagResult = False
            GoTo EndPointLabel
        End If
        If Len(Trim(Dir(gPathTemp, FileAttribute.Directory))) = 0 Then
            Beep()
            MsgBox("Каталог для временных файлов (указанный в настройке программных средств) не найден.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Сообщение об ошибке")
            blnFlagResult = False
            GoTo EndPointLabel
        End If
EndPointLabel:
        Return blnFlagResult
    End Function
    ''' <summary>
    ''' Closes the file number first and then deletes the file, because an open file cannot be
    ''' deleted. Delete errors are ignored.
    ''' </summary>
    Sub FileCloseKill(ByVal strFileXMLName As String, ByVal intNFileXML As Integer)
        FileClose(intNFileXML)
        Try
            Kill(strFileXMLName)
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a remark file to an ARJ archive by running ARJ32.EXE from the BCCAS program directory.
    ''' Returns -4 when the executable is missing, -16 on an exception and 0 once the process has
    ''' ended.
    ''' </summary>
    Function AddFileReMark(ByVal strNameFileReMark As String, ByVal strNameFileArc As String) As Integer
        Dim FindFlagArj As Boolean
        Dim curProcess As New Process

        Dim strProcessName As String
        ' The last character of the trimmed path decides whether a backslash is inserted. A path
        ' ending in "\" gets ARJ32.EXE appended directly; otherwise "\ARJ32.EXE" is added.
        If Mid(Trim(gAppBCCASPath), Len(Trim(gAppBCCASPath)), 1) = "\" Then
            strProcessName = gAppBCCASPath & "ARJ32.EXE"
        Else
            strProcessName = gAppBCCASPath & "\ARJ32.EXE"
        End If
        If Not File.Exists(strProcessName) Then
            Beep()
            MsgBox("Не найден файл " & strProcessName & vbCrLf & "Файл ремарки " & strNameFileReMark & vbCrLf & _
                  "не добавлен в архив " & strNameFileArc, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
            AddFileReMark = -4
            Exit Function
        End If

        Try
            curProcess.StartInfo.FileName = strProcessName
            curProcess.StartInfo.WorkingDirectory = gAppBCCASPath
            ' Both the archive and remark names are wrapped in double quotes (Chr(34)) so paths
            ' with spaces survive as single arguments.
            curProcess.StartInfo.Arguments = "a -e -y " & Chr(34) & Trim(strNameFileArc) & Chr(34) & " " & Chr(34) & strNameFileReMark & Chr(34)
            curProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            FindFlagArj = curProcess.Start()

            ' The calling thread waits in WaitFiveSeconds steps until the archiver exits, so the
            ' program does not respond during archiving. The exit code is not read.
            While Not curProcess.HasExited
                WaitFiveSeconds()
            End While

            curProcess.Close()
            curProcess.Dispose()


        Catch e As Exception
            AddFileReMark = -16
            MsgError("Ошибка при добавление файла ремарки в архивный файл." & vbCrLf & e.ToString(), "Сообщение об ошибке")
            Exit Function
        End Try
        ' 0 is reached only after the process has exited and been disposed.
        AddFileReMark = 0
    End Function

    ''' <summary>
    ''' Counts consecutive archive volumes named strNameFileArc plus the extension ARJ, A01 to A09,
    ''' A10 to A99, then 100 and up. It stops at the first missing one. Example: .ARJ, .A01 and .A02
    ''' exist and .A03 does not, giving a count of 3 and last name ".A02". If no volume exists,
    ''' strLastNameFileArc is left unchanged.
    ''' </summary>
    Function DefCountVolumes(ByVal strNameFileArc As String, ByRef lngCountVolumes As Long, ByRef strLastNameFileArc As String) As Integer
        Dim lngKVol As Long
        Dim strVol As String

        DefCountVolumes = 0
        lngCountVolumes = 0
        ' The loop upper bound only limits the search. In practice it ends at the first missing
        ' volume.
        For lngKVol = 0 To 99999
            If lngKVol = 0 Then strVol = "ARJ"
            If lngKVol >= 1 And lngKVol < 10 Then strVol = "A0" & CStr(lngKVol)
            If lngKVol >= 10 And lngKVol <= 99 Then strVol = "A" & CStr(lngKVol)
            If lngKVol >= 100 Then strVol = CStr(lngKVol)
            ' File.Exists checks the exact built name, so volumes must follow this naming without
            ' gaps.
            If File.Exists(strNameFileArc & "." & strVol) Then
                lngCountVolumes = lngCountVolumes + 1
                strLastNameFileArc = strNameFileArc & "." & strVol
            Else
                Exit For
            End If
        Next lngKVol

        DefCountVolumes = 0

    End Function
    ''' <summary>
    ''' Appends the summary block to an already open protocol. The archive lines appear only when at
    ''' least one volume exists, and they report the error-free count as the number archived.
    ''' Returns -16 after a message if writing fails.
    ''' </summary>
    Function MakeFootProtokol(ByVal strNameFileProtokol As String, ByVal intNFileProtokol As Integer, ByVal lngCountAll As Long, ByVal lngCountError As Long, ByVal lngCountNoError As Long, ByVal lngCountVolumes As Long) As Integer
        MakeFootProtokol = 0
        Try
            Print(intNFileProtokol, "==============================================================" & Chr(13) & Chr(10))
            Print(intNFileProtokol, " " & Chr(13) & Chr(10))
            Print(intNFileProtokol, "Всего обработано документов: " & CStr(lngCountAll) & Chr(13) & Chr(10))
            Print(intNFileProtokol, "Из них: " & Chr(13) & Chr(10))
            Print(intNFileProtokol, "- без ошибок               : " & CStr(lngCountNoError) & Chr(13) & Chr(10))
            Print(intNFileProtokol, "- c ошибками               : " & CStr(lngCountError) & Chr(13) & Chr(10))
            Print(intNFileProtokol, " " & Chr(13) & Chr(10))
            ' No archive lines are written when the volume count is 0.
            If lngCountVolumes > 0 Then
                Print(intNFileProtokol, "В архив включено документов: " & CStr(lngCountNoError) & Chr(13) & Chr(10))
                Print(intNFileProtokol, "Количество томов в архиве  : " & CStr(lngCountVolumes) & Chr(13) & Chr(10))
            End If
        Catch e As Exception
            Beep()
            MsgBox("Ошибка записи в файл протокола " & strNameFileProtokol & vbCrLf & e.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Сообщение об ошибке")
            MakeFootProtokol = -16
            Exit Function
        End Try
        MakeFootProtokol = 0
    End Function

    ''' <summary>
    ''' Currency-name lookup for batch work. It shows no message; instead it returns 0, -8 when the
    ''' code is not found, or -32 on an exception with the text in strError. A NULL NAMEV becomes an
    ''' empty name.
    ''' </summary>
    Function ReadValutaName(ByVal KODE As String, ByRef KRNAIM As String, ByRef strError As String) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        strError = ""
        ReadValutaName = 0

        Try
            ' Same parameterized VALW_SELECT_NAME call as VALW_GetName, with Nothing sent as an
            ' empty string.
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE  VALW_SELECT_NAME @KOD= @KOD", gConString)
            SQLAdapter.SelectCommand.Parameters.AddWithValue("@KOD", If(KODE, ""))
            SQLAdapter.Fill(DS)

            If DS.Tables(0).Rows.Count <= 0 Then
                KRNAIM = ""
                ReadValutaName = -8
                Exit Try
            Else
                ' This DBNull check is what lets a NULL name return 0 here, whereas VALW_GetName
                ' would fail on it.
                If IsDBNull(DS.Tables(0).Rows(0).Item("NAMEV")) Then
                    KRNAIM = ""
                Else
                    KRNAIM = Trim(DS.Tables(0).Rows(0).Item("NAMEV"))
                End If
                ReadValutaName = 0
            End If

        Catch e As Exception
            ' -32 distinguishes an exception from the not-found code -8. The caller decides how to
            ' report strError.
            ReadValutaName = -32
            strError = e.ToString
            Exit Try
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Reads one resident of the current bank into the ByRef strings, mapping every NULL column to
    ''' an empty string. Returns -4 when no row is found, leaving the outputs unchanged, and -16 on
    ''' an exception with the text in strError. It shows no message.
    ''' </summary>
    Function ReadResidentInfo(ByVal intRESIDENT_ID As Integer, ByRef strResident As String, ByRef strSubject As String, ByRef strRajon As String,
                              ByRef strGorod As String, ByRef strNPunkt As String, ByRef strUlica As String, ByRef strDom As String,
                              ByRef strKorpus As String, ByRef strOfis As String, ByRef strRegNum As String, ByRef strDateReestr As String,
                              ByRef strInn As String, ByRef strError As String) As Integer
        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        strError = ""
        ReadResidentInfo = 0

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE RESIDENTS_SEL_BY_ID @BANK_ID = " &
                                                      CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(intRESIDENT_ID), gConString)
            SQLAdapter.Fill(DS)

            ' With no row, only the return code and strError are set. The caller must check for -4
            ' before using the outputs.
            If DS.Tables(0).Rows.Count <= 0 Then
                ReadResidentInfo = -4
                Exit Try
            Else

                If IsDBNull(DS.Tables(0).Rows(0).Item("NAMER")) Then
                    strResident = ""
                Else
                    strResident = Trim(DS.Tables(0).Rows(0).Item("NAMER"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("SUB")) Then
                    strSubject = ""
                Else
                    strSubject = Trim(DS.Tables(0).Rows(0).Item("SUB"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("REGION")) Then
                    strRajon = ""
                Else
                    strRajon = Trim(DS.Tables(0).Rows(0).Item("REGION"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("CITY")) Then
                    strGorod = ""
                Else
                    strGorod = Trim(DS.Tables(0).Rows(0).Item("CITY"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("PUNKT")) Then
                    strNPunkt = ""
                Else
                    strNPunkt = Trim(DS.Tables(0).Rows(0).Item("PUNKT"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("STREET")) Then
                    strUlica = ""
                Else
                    strUlica = Trim(DS.Tables(0).Rows(0).Item("STREET"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("HOUSE")) Then
                    strDom = ""
                Else
                    strDom = Trim(DS.Tables(0).Rows(0).Item("HOUSE"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("KORPUS")) Then
                    strKorpus = ""
                Else
                    strKorpus = Trim(DS.Tables(0).Rows(0).Item("KORPUS"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("OFFICE")) Then
                    strOfis = ""
                Else
                    strOfis = Trim(DS.Tables(0).Rows(0).Item("OFFICE"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("OGRN")) Then
                    strRegNum = ""
                Else
                    strRegNum = Trim(DS.Tables(0).Rows(0).Item("OGRN"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("DGR")) Then
                    strDateReestr = ""
                Else
                    ' DGR is formatted as dd.MM.yyyy and then passed to ChangeSepDate, so the
                    ' separator in the result depends on that helper.
                    strDateReestr = ChangeSepDate(Format(CDate(DS.Tables(0).Rows(0).Item("DGR")), "dd.MM.yyyy"))
                End If

                Dim strInn1 As String
                Dim strInn2 As String

                ' strInn combines INN and KPP. Both present give "INN/KPP", for example INN "123"
                ' and KPP "456" give "123/456". Only one present gives that value alone, and
                ' neither gives an empty string.
                strInn = ""
                If IsDBNull(DS.Tables(0).Rows(0).Item("INN")) Then
                    strInn1 = ""
                Else
                    strInn1 = Trim(DS.Tables(0).Rows(0).Item("INN"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("KPP")) Then
                    strInn2 = ""
                Else
                    strInn2 = Trim(DS.Tables(0).Rows(0).Item("KPP"))
                End If

                ' Values are already trimmed, so the length tests treat blank-only columns as
                ' absent.
                If Len(Trim(strInn1)) > 0 Then
                    strInn = strInn1
                End If

                ' The slash is added only when an INN was found first. A KPP alone never gets a
                ' leading slash.
                If Len(Trim(strInn2)) > 0 Then
                    If Len(Trim(strInn)) > 0 Then
                        strInn = strInn & "/" & strInn2
                    Else
                        strInn = strInn2
                    End If
                End If

                ReadResidentInfo = 0

            End If

        Catch e As Exception
            ReadResidentInfo = -16
            strError = e.ToString
            Exit Try
        Finally
            gConString.Close()
        End Try

    End Function

    ''' <summary>
    ''' Reads one partner of a resident into strP01 to strP03: the NAMEP, NAMES and KODS columns, in
    ''' that order. It uses the same -4, -16 and strError convention as ReadResidentInfo.
    ''' </summary>
    Function ReadPartnerInfo(ByVal intRESIDENT_ID As Integer, ByVal intPARTNER_ID As Integer, ByRef strP01 As String, ByRef strP02 As String,
                                ByRef strP03 As String, ByRef strError As String) As Integer

        Dim SQLAdapter As SqlClient.SqlDataAdapter
        Dim DS As New DataSet

        strError = ""
        ReadPartnerInfo = 0

        Try
            SQLAdapter = New SqlClient.SqlDataAdapter("EXECUTE IN_PART_SEL_BY_ID @BANK_ID = " &
                                                      CStr(gBANK_ID) & ", @RESIDENT_ID = " & CStr(intRESIDENT_ID) & " , @PARTNER_ID = " & CStr(intPARTNER_ID), gConString)
            SQLAdapter.Fill(DS)

            ' No row returns -4 and leaves the three outputs as they were.
            If DS.Tables(0).Rows.Count <= 0 Then
                ReadPartnerInfo = -4
                Exit Try
            Else

                If IsDBNull(DS.Tables(0).Rows(0).Item("NAMEP")) Then
                    strP01 = ""
                Else
                    strP01 = Trim(DS.Tables(0).Rows(0).Item("NAMEP"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("NAMES")) Then
                    strP02 = ""
                Else
                    strP02 = Trim(DS.Tables(0).Rows(0).Item("NAMES"))
                End If

                If IsDBNull(DS.Tables(0).Rows(0).Item("KODS")) Then
                    strP03 = ""
                Else
                    strP03 = Trim(DS.Tables(0).Rows(0).Item("KODS"))
                End If

                ReadPartnerInfo = 0

            End If

        Catch e As Exception
            ReadPartnerInfo = -16
            strError = e.ToString
            Exit Try
        Finally
            gConString.Close()
        End Try

    End Function

#End Region

#Region "Проверка срока действия демонстрационной версии"
    ''' <summary>
    ''' Demo-key expiry check. gChkDate holds two month digits followed by two year digits. The key
    ''' month plus two, rolled into the next year past 12, is compared as a YYMM string with the
    ''' current YYMM. Returns True while the current month is not later than that limit.
    ''' </summary>
    Private Function CheckDemo() As Boolean
        Dim dtBuffer As DateTime = DateTime.Now
        Dim intMonth As Integer
        Dim intYear As Integer
        Dim strBufMonth As String
        Dim strBufYear As String
        Dim strRigth As String
        Dim strBuffer As String = ""
        ' Current YYMM string: the last two digits of the year followed by the month padded to two
        ' digits.
        strBuffer = Mid(dtBuffer.Year.ToString(), 3, 2)
        strBufMonth = IIf(dtBuffer.Month < 10, "0", "") & dtBuffer.Month.ToString()
        strBuffer = strBuffer & strBufMonth

        ' A leading "0" is skipped and only the second digit is parsed. This gives the same number
        ' as parsing both digits.
        If Mid(gChkDate, 1, 1) = "0" Then
            intMonth = CInt(Mid(gChkDate, 2, 1))
        Else
            intMonth = CInt(Mid(gChkDate, 1, 2))
        End If

        If Mid(gChkDate, 3, 1) = "0" Then
            intYear = CInt(Mid(gChkDate, 4, 1))
        Else
            intYear = CInt(Mid(gChkDate, 3, 2))
        End If
        ' Example: month 11 of year 5 becomes month 13, which rolls over to month 1 of year 6,
        ' giving "0601".
        intMonth = intMonth + 2
        If intMonth > 12 Then
            intYear = intYear + 1
            intMonth = intMonth - 12
        End If
        strBufYear = IIf(intYear < 10, "0", "") & CStr(intYear)
        strBufMonth = IIf(intMonth < 10, "0", "") & CStr(intMonth)
        strRigth = (strBufYear & strBufMonth)

        ' Equal-length digit strings compare in the same order as the numbers, so the limit month
        ' itself still passes.
        If strRigth >= strBuffer Then
            CheckDemo = True
        Else
            CheckDemo = False
        End If
    End Function

#End Region


End Module
