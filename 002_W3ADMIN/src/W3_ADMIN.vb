' Starts the administration tool and supports its user-editing screens. AppMain reads the ini
' settings, checks security and the ADMIN role, builds the connection, fixes the working bank and
' opens FrmMain. The data methods run stored procedures on the shared connection gConString, scope
' each query by gBANK_ID and close the connection in a Finally. FillCmbResidents fills the client
' combo on FrmUserD and the parallel aRESIDENT_ID array, which InsertUser and UpdateUser index by
' the combo selection. FillUsersKlientBank binds the user grid on FrmMain, which those writers and
' DeleteUser reload after writing, each acting only when StateWork holds its value.
Option Strict Off
Option Explicit On 
Imports System.Data
Imports System.Data.SqlClient

Module W3_ADMIN
	
	'Приложение, запускающее на выполнение основную форму программного средства
	'Проверка корректности указанных реквизитов в файле W3_ADMIN.ini
	
	'Общие переменные
	Public Const gAppName As String = "W3_ADMIN"
	''' <summary>
	''' Holds "EDIT", "DEL", "INS" or "VIEW". UpdateUser, DeleteUser and InsertUser do nothing
	''' unless it holds their value.
	''' </summary>
	Public StateWork As String
	''' <summary>
	''' InsertUser does nothing unless this is True, whatever StateWork holds.
	''' </summary>
	Public NewPassword As Boolean
	''' <summary>
	''' Resident IDs in the same order as the items of FrmUserD.FBOX, so the combo's SelectedIndex
	''' picks the ID; FillCmbResidents rebuilds both together.
	''' </summary>
	Public aRESIDENT_ID() As Integer
    Friend FFrmUserd As New FrmUserD
    Public n As Integer
    Public NextIndex As Integer
	'+---------------------------------------------------------------------------+
	'|   входная функция. От нее по коду ошибки BCCASIni все и отлавливается.    |
	'+---------------------------------------------------------------------------+
	Public Sub AppMain()
		
		Dim rc As Integer
		
		'Считываем ини-файл на диске D:\BCCAS.INI
		rc = ReadBCCASINI
		' ReadBCCASINI and CheckSecurity report success as 0; any other code from either drops to
		' the critical-error message below and ends the process.
		If rc = 0 Then
			'если все пройдет нормально, то не циклим его, т.к. есть глюки
			'выполняем проверку на уровне секьюрности, если Тру, то все ОК
			rc = CheckSecurity
			If rc = 0 Then
				' The role must equal "ADMIN" exactly; any other value goes to the access-denied
				' message.
				If gUserRole <> "ADMIN" Then GoTo NOT_AVAILABLE
				
				'Соединяемся с базой данных WORK
				Call MakeConnectionString()
				
				'Проверка корректности web-серверных настроек
				If Not CheckNumbersOptions() Then
					End
				End If
				
				'Если у пользователя не указан банк, то выдать список Банков до тех пор, пока пользователь
				'не указан Банк или не откажется от работы в приложении
				If gUserBANK_ID = 0 Then
					' With no bank fixed for the user the selection dialog is shown modally; its
					' outcome is read only through gBANK_ID afterward.
					Dim fm As New frmselbank
					
					fm.ShowDialog()
					
				Else
					' A preset bank is copied to gBANK_ID and its details are loaded into the bank
					' globals; SelectInfBank returns 8 when the bank row is missing and 16 on a
					' read error, and either ends the application.
					gBANK_ID = gUserBANK_ID
					rc = SelectInfBank(gBANK_ID)
					If rc <> 0 Then
						End
					End If
				End If
				
				' Still 0 here means the dialog closed without a bank being chosen, so the
				' application ends.
				If gBANK_ID = 0 Then
					End
				Else
					
					'Записываем последний введенный код Банка в ини-файл BCCAS.INI в каталоге Windows
					gBCCASINIFileName = WindowsDirectory() & "\BCCAS.INI"
					' gBCCASINIFileName has just been pointed at BCCAS.INI in the Windows
					' directory, so the write goes there; the handler covers only this call, and
					' On Error GoTo 0 right after restores normal error raising.
					On Error GoTo Error_GBANK
					Call SetPrivateIni(gAppName, "LastBANK_ID", gBANK_ID.ToString, gBCCASINIFileName)
					On Error GoTo 0
					
				End If
				
				'Вывод на экран формы с чтением требуемых полей и т.д.
				Dim frm As New FrmMain
                
                ' The main form is shown modeless and the sub returns at once, skipping the error
                ' blocks below.
                frm.Show()
				Exit Sub
				
			End If
		End If
		' Reached only when reading the ini or the security check returned a non-zero code.
		Beep()
		MsgBox("Критическая ошибка." & vbNewLine & "Приложение будет закрыто.", MsgBoxStyle.Critical, "Сообщение об ошибке")
		End
		
NOT_AVAILABLE: 
		Beep()
		MsgBox("Отказано в доступе к данному приложению." & vbNewLine & "Возможно Вы являетесь Администратором или Авторизаторором Пользователей." & vbNewLine & "При входе в данное приложение укажите Имя и Пароль Пользователя.", MsgBoxStyle.Critical, "Сообщение об ошибке")
		End
		
Error_GBANK: 
		Beep()
		MsgBox("Ошибка записи информации в файл " & vbNewLine & gBCCASINIFileName & vbNewLine & Err.Description, MsgBoxStyle.Exclamation, "Сообщение об ошибке")
		End
		
NOT_KEY_PRG: 
		Beep()
		MsgBox("Неправильное значение ключа программного средства." & vbNewLine & "Приложение будет закрыто.", 64, "Сообщение об ошибке")
		End
		
NOT_KEY_PRG_NRB: 
		Beep()
		MsgBox("Ключ программного средства не соответствует учетной информации Вашего Банка." & vbNewLine & "Приложение будет закрыто.", 64, "Сообщение об ошибке")
		End
		
NOT_KEY_PRG_BLANK: 
		Beep()
		MsgBox("Укажите Ключ программного средства в приложении ""Настройка программных средств""." & vbNewLine & "Приложение будет закрыто.", 64, "Сообщение об ошибке")
		End
		
ERR_DEMO: 
		Beep()
		MsgBox("Срок действия демонстрационной версии программных средств АСВКБ истек." & vbNewLine & "Приложение будет закрыто.", 64, "Сообщение")
		End
	End Sub
	
	''' <summary>
	''' Loads the bank's clients, filtered by the user's NSET value, into FBOX and aRESIDENT_ID so
	''' that combo item i and aRESIDENT_ID(i) describe the same client. Example: rows (A,7) and
	''' (B,9) give items A, B and the array {7,9}.
	''' </summary>
	Public Sub FillCmbResidents()
		
		Dim SqlAdapter As SqlDataAdapter
		Dim myDataSet As New DataSet
		Dim i As Integer
		
		FrmUserD.FBOX.Items.Clear()
		' Resetting to one slot means an empty result leaves the combo empty but the array holding
		' a single 0.
		ReDim aRESIDENT_ID(0)
		
		Try
			gConString.Open()
			
			SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE W3_RESIDENTS_SELECT " & "        @BANK_ID = " & gBANK_ID & "," & "        @NSET = @NSET", gConString)
			' Concatenating with "" turns a Nothing gUserNSet into an empty string, so the
			' parameter always carries a value.
			SqlAdapter.SelectCommand.Parameters.AddWithValue("@NSET", "" & gUserNSet)
			
			SqlAdapter.Fill(myDataSet)
			
			
			For i = 0 To myDataSet.Tables(0).Rows.Count - 1
				FrmUserD.FBOX.Items.Add(myDataSet.Tables(0).Rows(i).Item("NAMER"))
				
				' Growing by one slot per row keeps the array length equal to the number of items
				' added.
				ReDim Preserve aRESIDENT_ID(i)
				aRESIDENT_ID(i) = myDataSet.Tables(0).Rows(i).Item("RESIDENT_ID")
			Next 
			
		Catch ex As Exception
			MsgError("Ошибка чтения информации из таблицы RESIDENTS." & vbNewLine & ex.ToString, "Сообщение об ошибке")
		Finally
			gConString.Close()
		End Try
		
	End Sub
	
	''' <summary>
	''' Saves the user open in the card, only in EDIT state. The resident comes from the combo
	''' selection through aRESIDENT_ID, the W3_ID from column 0 of the current FGRID row, and the
	''' rest from the arguments. The procedure's RC picks the message: 0 saved, 10 failed, 20
	''' duplicate; any other value shows nothing.
	''' </summary>
	Public Sub UpdateUser(ByVal UserName As String, ByVal UserPassword As String, ByVal D_beg As String, ByVal D_end As String, ByVal Blk As String)
		Dim SqlAdapter As SqlDataAdapter
		Dim FDataSet As New DataSet
		Dim rc As Integer
		
		If StateWork = "EDIT" Then
			
			Try
				
				gConString.Open()
				
				
				' Name, password and block flag go as parameters; bank, resident, W3_ID and the
				' two dates, after FormatDateForSQL, are spliced into the text. With no combo
				' selection SelectedIndex is -1, the array lookup throws and the Catch shows the
				' error message.
				SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE W3_USERS_UPDATE " & _
				"        @BANK_ID = " & gBANK_ID & "," & _
				"        @RESIDENT_ID = " & aRESIDENT_ID(FrmUserD.FBOX.SelectedIndex) & "," & _
				"        @W3_ID = " & FrmMain.FGRID(FrmMain.FGRID.CurrentRowIndex, 0) & "," & _
				"        @W3_USER_ID  = @W3_USER_ID," & _
				"        @W3_USER_PW  = @W3_USER_PW," & _
				"        @D_BEG  = " & FormatDateForSQL(D_beg) & "," & _
				"        @D_END  = " & FormatDateForSQL(D_end) & "," & _
				"        @BLK_FLAG  = @BLK_FLAG" & _
				"       , @RC =  0  ", gConString)
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@W3_USER_ID", If(UserName, ""))
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@W3_USER_PW", If(UserPassword, ""))
				' A block flag that is empty or only spaces is sent as NULL; anything else is sent
				' as given.
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@BLK_FLAG", IIf(Len(Trim(Blk)) = 0, DBNull.Value, Blk))
				
				SqlAdapter.Fill(FDataSet)
				
				' Only the first row of the first result table is read, and it must carry an RC
				' column.
				rc = FDataSet.Tables(0).Rows(0).Item("RC")
				
				Select Case rc
					Case 0
						MsgError("Изменения сохранены." & vbNewLine, "Корреция информации о пользователе")
					Case 10
						
						MsgBox("Ошибка при сохранении изменений", MsgBoxStyle.Information, "Корреция информации о пользователе")
					Case 20
						MsgBox("Дублирование информационных реквизитов при коррекции." & vbNewLine & "Пользователь с такими реквизитами уже есть.", MsgBoxStyle.Information, "Корреция информации о пользователе")
				End Select
				
			Catch Ex As Exception
				MsgError("Ошибка чтения информации из таблицы RESIDENTS." & vbNewLine & Ex.ToString, "Сообщение об ошибке")
				
			Finally
				gConString.Close()
			End Try
			
			' This runs after the Finally has closed gConString, because FillUsersKlientBank opens
			' the same connection itself. The grid is reloaded whatever RC came back, and also
			' after an error; it stays on the user of the open card (rows are in W3_ID order, and the
			' user may be gone), which the card's next save updates.
			Dim Row As Integer = FrmMain.FGRID.CurrentRowIndex
			FillUsersKlientBank()
			If Row < CType(FrmMain.FGRID.DataSource, DataSet).Tables("KLIENTS").Rows.Count Then FrmMain.FGRID.CurrentRowIndex = Row
		End If
	End Sub
	
	''' <summary>
	''' Returns the index of the first combo item at or after StartPos whose text contains Substr,
	''' or -1 after a message. Example: items "Alpha", "Beta", Substr "et", StartPos 0: index 0
	''' misses, index 1 "BETA" holds "ET", so 1 is returned and stays selected.
	''' </summary>
	Function FindSubStrInCMB(ByVal Cbox As System.Windows.Forms.ComboBox, ByVal Substr As String, ByVal StartPos As Integer) As Integer
		Dim Ret_Idx As Integer
		Dim i As Integer
		Ret_Idx = -1 ' при неудачном поиске
		If StartPos = 0 Then
			i = 0
		Else
			i = StartPos
		End If
		' ищем в цикле подстроку
		For i = i To Cbox.Items.Count - 1
			' The scan moves the combo selection item by item, and on a miss it is left on the
			' last item. Both sides are uppercased, so case is ignored. A StartPos past the last
			' item skips the loop and reports not found.
			Cbox.SelectedIndex = i
			' InStr returns the 1-based position or 0, and any non-zero position counts as a hit.
			If InStr(1, UCase(Cbox.Text), UCase(Substr), CompareMethod.Text) Then
				Ret_Idx = i
				Exit For
			End If
		Next i
		If Ret_Idx = -1 Then
			MsgBox("Клиент Банка не найден. Проверьте контекст поиска.", MsgBoxStyle.Information, "Поиск по наименованию Клиента Банка")
		End If
		' вернем значение индекса
		FindSubStrInCMB = Ret_Idx
	End Function
	
	
	''' <summary>
	''' Deletes the user with W3_ID User_id in DEL state, after an OK/Cancel prompt that defaults to
	''' Cancel. The result starts True and turns False only for RC 10 (user not found), RC 20 or an
	''' exception; Cancel keeps it True, so the grid is reloaded then too. Outside DEL it returns
	''' False and does nothing.
	''' </summary>
	Public Function DeleteUser(ByVal User_id As Integer) As Boolean
		Dim SqlAdapter As SqlDataAdapter
		Dim myDataSet As New DataSet
		Dim rc As Integer
		
		If StateWork = "DEL" Then
			DeleteUser = True
			rc = MsgBox("Вы действительно хотите удалить пользователя?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Удаление пользователя")
			
			If rc = MsgBoxResult.Ok Then
				Try
					gConString.Open()
					
					SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE W3_USERS_DELETE " & _
					"        @BANK_ID = " & gBANK_ID & "," & _
					"        @W3_ID = " & User_id, gConString)
					
					SqlAdapter.Fill(myDataSet)
					
					' Any RC other than 10 or 20, including 0, leaves the result True.
					rc = myDataSet.Tables(0).Rows(0).Item("RC")
					
					Select Case rc
						Case 10
							DeleteUser = False
							MsgError("Удаление невозможно. Пользователя нет в базе данных." & vbNewLine, "Удаление пользователя")
						Case 20
							DeleteUser = False
							MsgBox("Удаление невозможно. Ошибка", MsgBoxStyle.Information, "Удаление пользователя")
					End Select
					
				Catch Ex As Exception
					DeleteUser = False
					MsgError("Ошибка чтения информации из таблицы RESIDENTS." & vbNewLine & Ex.ToString, "Сообщение об ошибке")
					' Exit Function still runs the Finally, so the connection is closed, and the
					' grid is not reloaded.
					Exit Function
				Finally
					gConString.Close()
				End Try
			End If
			
            If DeleteUser Then
                FillUsersKlientBank()
            End If
		End If
		
	End Function
	
	
	''' <summary>
	''' Adds a new user, only in INS state with NewPassword True; the resident ID sent comes from
	''' the combo selection through aRESIDENT_ID. RC 0 reports saved and RC 10 a duplicate; the grid
	''' is reloaded afterward in every case, errors included.
	''' </summary>
	Public Sub InsertUser(ByVal UserName As String, ByVal UserPassword As String, ByVal ResidentId As Integer, ByVal D_beg As Date, ByVal D_end As Date, ByVal Blk As String)
		Dim SqlAdapter As SqlDataAdapter
		Dim FDataSet As New DataSet
		Dim rc As Integer
		
		If StateWork = "INS" And NewPassword = True Then
			Try
				
                gConString.Open()

                SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE W3_USERS_INSERT " & _
                  "        @BANK_ID = " & gBANK_ID & "," & _
                  "        @RESIDENT_ID = " & aRESIDENT_ID(FrmUserD.FBOX.SelectedIndex) & "," & _
                  "        @W3_USER_ID  = @W3_USER_ID  ," & _
                  "        @W3_USER_PW  = @W3_USER_PW," & _
                  "        @D_BEG  = " & FormatDateForSQL(D_beg) & "," & _
                  "        @D_END  = " & FormatDateForSQL(D_end) & "," & _
                  "        @BLK_FLAG  = @BLK_FLAG", gConString)
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@W3_USER_ID", If(UserName, ""))
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@W3_USER_PW", If(UserPassword, ""))
				SqlAdapter.SelectCommand.Parameters.AddWithValue("@BLK_FLAG", IIf(Len(Trim(Blk)) = 0, DBNull.Value, Blk))
				
				SqlAdapter.Fill(FDataSet)
				
				rc = FDataSet.Tables(0).Rows(0).Item("RC")
				
				Select Case rc
					Case 0
						MsgBox("Информация сохранена.", MsgBoxStyle.Information, "Ввод информации о пользователе")
					Case 10
						MsgBox("Повторный ввод (дублирование) реквизитов пользователя." & vbNewLine & "Информация не сохранена.", MsgBoxStyle.Information, "Ввод информации о пользователе")
				End Select
				
			Catch Ex As Exception
				MsgError("Ошибка чтения информации из таблицы RESIDENTS." & vbNewLine & Ex.ToString, "Сообщение об ошибке")
				
			Finally
				gConString.Close()
			End Try
			
			' Runs after the Finally has closed the connection, since FillUsersKlientBank opens it
			' again itself.
			FillUsersKlientBank()
		End If
	End Sub
	
	''' <summary>
	''' Reads the bank's users into table KLIENTS, binds it to FrmMain.FGRID and replaces the grid's
	''' table style with read-only text columns. The style's MappingName matches the DataMember
	''' "KLIENTS", which is what makes the grid apply it.
	''' </summary>
	Public Sub FillUsersKlientBank()
		
		Dim SqlAdapter As SqlDataAdapter
		Dim myDataSet As New DataSet
		Dim r As DataRow
		Dim newcol As Object
		Dim varColumnName As String
		Dim x, y As Integer
		Dim varBLK_FLAG As String
		
		Try
			
			gConString.Open()
			
			SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE W3_USERS_SELECT " & "        @BANK_ID = " & gBANK_ID, gConString)
			
			SqlAdapter.Fill(myDataSet, "KLIENTS")
			
			
			FrmMain.FGRID.TableStyles.Clear()
			FrmMain.FGRID.DataSource = myDataSet
			FrmMain.FGRID.DataMember = "KLIENTS"
			
			Dim TableStyle As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle
			TableStyle.AllowSorting = True
			TableStyle.ReadOnly = True
			TableStyle.ColumnHeadersVisible = False
			TableStyle.MappingName = "KLIENTS"
			TableStyle.RowHeadersVisible = True
			TableStyle.AlternatingBackColor = Color.LightGray
			
			' Rewrites a BLK_FLAG of "*" to the display word in the loaded rows, so the grid shows
			' text; other values and NULL are left as they are.
			For x = 0 To myDataSet.Tables(0).Rows.Count - 1
				r = myDataSet.Tables(0).Rows(x)
				If Not IsDBNull(r.Item("BLK_FLAG")) Then
					varBLK_FLAG = r.Item("BLK_FLAG")
					Select Case varBLK_FLAG
						Case "*"
							r.Item("BLK_FLAG") = "Блокирован"
					End Select
				Else
					varBLK_FLAG = ""
				End If
			Next x
			
			' Only the columns named in the Select Case get a style, so the grid shows just those.
			' They appear in the order the procedure returns them, and UpdateUser reads the W3_ID
			' from grid column 0, so that order matters.
			For y = 0 To myDataSet.Tables(0).Columns.Count - 1
				newcol = New System.Windows.Forms.DataGridTextBoxColumn
				newcol.ReadOnly = True
				newcol.NullText = ""
				newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Left
				varColumnName = Trim(myDataSet.Tables(0).Columns(y).ColumnName)
				
				Select Case varColumnName
					Case "W3_ID"
						newcol.HeaderText = "№ п/п"
						newcol.MappingName = "W3_ID"
						newcol.width = 40
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "W3_USER_ID"
						newcol.HeaderText = "Имя пользователя"
						newcol.MappingName = "W3_USER_ID"
						newcol.width = 130
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "NAMER"
						newcol.HeaderText = "Клиент Банка"
						newcol.MappingName = "NAMER"
						newcol.width = 200
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "D_BEG"
						newcol.HeaderText = "Дата начала работы"
						newcol.MappingName = "D_BEG"
						newcol.width = 150
						newcol.format = "dd.MM.yyyy"
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "D_END"
						newcol.HeaderText = "Дата окончания работы"
						newcol.MappingName = "D_END"
						newcol.width = 150
						newcol.format = "dd.MM.yyyy"
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "D_LAST_LOGIN"
						newcol.HeaderText = "Дата последнего сеанса"
						newcol.MappingName = "D_LAST_LOGIN"
						newcol.width = 150
						newcol.format = "dd.MM.yyyy"
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
					Case "BLK_FLAG"
						
						newcol.HeaderText = "Блокировка пользователя"
						newcol.MappingName = "BLK_FLAG"
						newcol.width = 150
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
						
					' The password column stays in the style with zero width, so it is present in
					' the grid but not visible.
					Case "W3_USER_PW"
						newcol.HeaderText = ""
						newcol.MappingName = "W3_USER_PW"
						newcol.width = 0
						newcol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
						TableStyle.GridColumnStyles.Add(newcol)
						
				End Select
				
			Next 
			
			' Styles are cleared again right before adding, so the grid ends with exactly one
			' table style.
			FrmMain.FGRID.TableStyles.Clear()
			FrmMain.FGRID.TableStyles.Add(TableStyle)
			
		Catch ex As Exception
			MsgError("Ошибка чтения информации из таблицы W3_USERS." & vbNewLine & ex.ToString, "Сообщение об ошибке")
		Finally
			gConString.Close()
		End Try
		
	End Sub
	
    ''' <summary>
    ''' Compares the two entries after trimming, so leading and trailing spaces don't count; shows a
    ''' message either way and returns whether they matched.
    ''' </summary>
    Public Function ConfirmPassword(ByVal oldPass As String, ByVal newPass As String) As Boolean
        If Trim(oldPass) = Trim(newPass) Then
            MsgBox("Введенный пароль авторизован", MsgBoxStyle.Exclamation, "Подтверждение пароля")
            ConfirmPassword = True
        Else
            MsgBox("Введенный пароль неверен", MsgBoxStyle.Exclamation, "Подтверждение пароля")
            ConfirmPassword = False
        End If
    End Function
	
	'+---------------------------------------------------------------------------+
	'|   Получение параметров Банка                                              |
	'|   Input: gBANK_ID - код Банка                                             |
	'|   Output: номер ошибки (если =0, выполнение успешное)                     |
	'|           запись параметров в Глобальные переменные                       |
	'+---------------------------------------------------------------------------+
	Function SelectInfBank(ByVal gBANK_ID As Integer) As Integer
		
		' Loads one bank's row into the bank globals; the parameter shadows the global gBANK_ID.
		' Returns 0 on success, 8 when no row comes back and 16 on an exception; each NULL column
		' becomes an empty string and the others are trimmed.
		Dim rc As Integer
		Dim SqlAdapter As SqlDataAdapter
		Dim myDataSet As New DataSet
		Dim r As DataRow
		
		rc = 0
		
		Try
			'Выполнение процедуры
			
			SqlAdapter = New SqlClient.SqlDataAdapter("EXECUTE BANKS_SELECT_BY_ID " & "@BANK_ID = " & gBANK_ID, gConString)
			
			' The connection isn't opened here; SqlDataAdapter.Fill opens a closed connection for
			' the call and closes it again.
			SqlAdapter.Fill(myDataSet, "BANKS")
			
			If myDataSet.Tables(0).Rows.Count = 0 Then
				MsgBox("Учетная запись Банка с номером " & gBANK_ID & " не найдена ." & vbNewLine & "Проверьте существование учетной записи Банка в приложении Настройка программных средств.", MsgBoxStyle.Information, "Сообщение")
				rc = 8
				' Jumping out of the Try still runs the Finally before the label is reached; the
				' bank globals keep whatever they held.
				GoTo END_SELECT_INF_BANK
				
			End If
			
			'Запишем значения реквизитов Банка
			
			r = myDataSet.Tables(0).Rows.Item(0)
			
			'ОГРН Банка
			If IsDBNull(r.Item("OGRNB")) Then
				gBankOGRN = ""
			Else
				gBankOGRN = Trim(r.Item("OGRNB"))
			End If
			
			
			'Регистрационный номер Банка
			If IsDBNull(r.Item("REGNB")) Then
				gBankRegNumber = ""
			Else
				gBankRegNumber = Trim(r.Item("REGNB"))
			End If
			
			'Наименование Банка
			If IsDBNull(r.Item("NAMEB")) Then
				gBankName = ""
			Else
				gBankName = Trim(r.Item("NAMEB"))
			End If
			'ОКПО Банка
			If IsDBNull(r.Item("OKPOB")) Then
				gBankOKPO = ""
			Else
				gBankOKPO = Trim(r.Item("OKPOB"))
			End If
			
			'БИК Банка
			If IsDBNull(r.Item("BIK")) Then
				gBankBIK = ""
			Else
				gBankBIK = Trim(r.Item("BIK"))
			End If
			
			'ОКАТО Банка
			If IsDBNull(r.Item("OKATO")) Then
				gBankOKATO = ""
			Else
				gBankOKATO = Trim(r.Item("OKATO"))
			End If
			
			'Адрес Банка
			
			If IsDBNull(r.Item("ADRES")) Then
				gBankAdres = ""
			Else
				gBankAdres = Trim(r.Item("ADRES"))
			End If
			
			
			'Почтовый адрес Банка
			If IsDBNull(r.Item("POST_ADRES")) Then
				gBankPostAdres = ""
			Else
				gBankPostAdres = Trim(r.Item("POST_ADRES"))
			End If
			
			
			'Ключ программного средства для Банка gKEY_PRG
			If IsDBNull(r.Item("KEY_PRG")) Then
				gKEY_PRG = ""
			Else
				gKEY_PRG = Trim(r.Item("KEY_PRG"))
			End If
			
			
		Catch ex As Exception
			MsgError("Ошибка чтения информации из таблицы BANKS." & vbNewLine & ex.ToString, "Сообщение об ошибке.")
			' Globals assigned before the failure keep their new values, and later ones keep their
			' old values.
			rc = 16
		Finally
			gConString.Close()
		End Try
		
END_SELECT_INF_BANK: 
		SelectInfBank = rc
		
	End Function

End Module
