' Loads bank records from BANKS_SELECT into a read-only DataGrid and writes the chosen row into
' globals that the rest of the program reads. The Load event calls Load_Grid, which fills a
' DataSet and builds one column style per returned column. It then closes at once for zero or one
' row, or else moves the cursor to the row matching the current gBANK_ID. A button or double-click
' runs SelectBank, which reads cells by column position.
Imports System.Data.SqlClient

''' <summary>
''' Lists the rows returned by BANKS_SELECT and copies the chosen row into the shared gBank* fields.
''' Load_Grid (no rows or exactly one) and SelectBank close the form with Me.Close(); the Exit
''' button disposes it. No code sets a DialogResult; only the Exit button's designer setting
''' (Cancel) does.
''' </summary>
Public Class frmselbank
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row count of the last fill, or zero while loading and after a failed read. Serves as the
    ''' loop bound in SearchInGRID and the guard in the CurrentCellChanged handler.
    ''' </summary>
    Public lngBANKSCount As Long ' количество Банков в GRID-е

    ''' <summary>
    ''' The sender argument is not used. If reading or styling throws, the error is shown and the
    ''' method leaves before any row-count branch runs, while the Finally block still closes
    ''' gConString.
    ''' </summary>
    Public Sub Load_Grid(ByVal sender As Form)
		Dim myDataSet As New DataSet
		Dim myDataAdapter As SqlDataAdapter
		Dim CurCol As Integer
		Dim GridTableStyle As DataGridTableStyle
		Dim textcolumn As Object
		Dim strColumnName As String

		lngBANKSCount = 0
		Try
			' чтение таблицы BANKS
			Try
				myDataAdapter = New SqlDataAdapter("EXECUTE BANKS_SELECT", gConString)
				myDataAdapter.Fill(myDataSet, "BANKS")
				' Styles are cleared before the new data is bound, and again before the new style
				' is added, so only the style built here maps BANKS.
				Me.grdBANKS.TableStyles.Clear()
				Me.grdBANKS.DataSource = myDataSet
				Me.grdBANKS.DataMember = "BANKS"
				lngBANKSCount = myDataSet.Tables(0).Rows.Count

				GridTableStyle = New DataGridTableStyle
				GridTableStyle.AllowSorting = True
				GridTableStyle.ReadOnly = True
				GridTableStyle.ColumnHeadersVisible = False
				GridTableStyle.MappingName = "BANKS"
				GridTableStyle.RowHeadersVisible = True
				GridTableStyle.AlternatingBackColor = Color.LightGray

				' Named columns get a header, mapping, width and alignment, while a column with
				' any other name is added with none of these set. BANK_ID and KEY_PRG get width 0,
				' so they stay in the grid and can be read by position but are not shown.
				For CurCol = 0 To myDataSet.Tables(0).Columns.Count - 1
					textcolumn = New DataGridTextBoxColumn
					textcolumn.ReadOnly = True
					textcolumn.NullText = ""
					strColumnName = Trim(myDataSet.Tables(0).Columns(CurCol).ColumnName)
					If strColumnName = "BANK_ID" Then
						textcolumn.HeaderText = "BANK_ID"
						textcolumn.MappingName = "BANK_ID"
						textcolumn.width = 0
						textcolumn.Alignment = HorizontalAlignment.Left
					ElseIf strColumnName = "NAMEB" Then
						textcolumn.HeaderText = "Полное наименование"
						textcolumn.MappingName = "NAMEB"
						textcolumn.width = 300
						textcolumn.Alignment = HorizontalAlignment.Left
					ElseIf strColumnName = "OGRNB" Then
						textcolumn.HeaderText = "Основн.гос.рег.ном."
						textcolumn.MappingName = "OGRNB"
						textcolumn.width = 130
						textcolumn.Alignment = HorizontalAlignment.Center
					ElseIf strColumnName = "REGNB" Then
						textcolumn.HeaderText = "Рег.ном./пор.ном."
						textcolumn.MappingName = "REGNB"
						textcolumn.width = 130
						textcolumn.Alignment = HorizontalAlignment.Center
					ElseIf strColumnName = "OKPOB" Then
						textcolumn.HeaderText = "Код ОКПО"
						textcolumn.MappingName = "OKPOB"
						textcolumn.width = 80
						textcolumn.Alignment = HorizontalAlignment.Center
					ElseIf strColumnName = "BIK" Then
						textcolumn.HeaderText = "БИК"
						textcolumn.MappingName = "BIK"
						textcolumn.width = 80
						textcolumn.Alignment = HorizontalAlignment.Center
					ElseIf strColumnName = "OKATO" Then
						textcolumn.HeaderText = "ОКАТО"
						textcolumn.MappingName = "OKATO"
						textcolumn.width = 100
						textcolumn.Alignment = HorizontalAlignment.Center
					ElseIf strColumnName = "ADRES" Then
						textcolumn.HeaderText = "Юридический адрес"
						textcolumn.MappingName = "ADRES"
						textcolumn.width = 300
						textcolumn.Alignment = HorizontalAlignment.Left
					ElseIf strColumnName = "POST_ADRES" Then
						textcolumn.HeaderText = "Почтовый адрес"
						textcolumn.MappingName = "POST_ADRES"
						textcolumn.width = 300
						textcolumn.Alignment = HorizontalAlignment.Left
					ElseIf strColumnName = "KEY_PRG" Then
						textcolumn.HeaderText = "Ключ программного средства"
						textcolumn.MappingName = "KEY_PRG"
						textcolumn.width = 0
						textcolumn.Alignment = HorizontalAlignment.Left
					End If
					GridTableStyle.GridColumnStyles.Add(textcolumn)
				Next

				Me.grdBANKS.TableStyles.Clear()
				Me.grdBANKS.TableStyles.Add(GridTableStyle) ' здесь GridTable - тип DataGridTableStyle
			Catch ex As Exception
				MsgError("Ошибка чтения информации из таблицы BANKS." & vbCrLf & ex.ToString, Me.Text)
				Exit Sub
			End Try
		Finally
			gConString.Close()
		End Try

		' Default settings
		If lngBANKSCount = 0 Then
			' Zero tells callers that no bank is available.
			gBANK_ID = 0
			Beep()
			MsgBox("Отсутствует учетная информация для Банка / Филиала Банка" & vbCrLf & _
				"Стартуйте приложение ""Настройка программных средств"" и заполните учетную информацию для Банка / Филиала Банка", _
				MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information + MsgBoxStyle.OKOnly, Me.Text)
			Me.Close()
		End If

		' With a single row there is nothing to choose, so that row goes straight into the
		' globals. No Exit follows Close, so the block below also runs for this row.
		If lngBANKSCount = 1 Then
			Call SelectBank()
			Me.Close()
		End If

		If lngBANKSCount > 0 Then
			Call SearchInGRID(gBANK_ID) ' ищем в grid-е данные о тек. Банка / Филиала Банка
			grdBANKS.Select(grdBANKS.CurrentRowIndex)
		End If

	End Sub

	Private Sub frmselbank_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Call Load_Grid(Me)
	End Sub

	Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
		Call SelectBank()
	End Sub

	''' <summary>
	''' Copies the current row by column position, not by name: 0 id, 1 OGRN, 2 registration number,
	''' 3 name, 4 OKPO, 5 BIK, 6 OKATO, 7 legal address, 8 postal address, 9 KEY_PRG. This relies on
	''' BANKS_SELECT returning its columns in that order. A DBNull text cell becomes an empty
	''' string, and other text is trimmed.
	''' </summary>
	Private Sub SelectBank()
		' выбираем значение текущей строки

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 0)) Then
			gBANK_ID = Nothing
		Else
			gBANK_ID = CInt(grdBANKS.Item(grdBANKS.CurrentRowIndex, 0))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 1)) Then
			gBankOGRN = ""
		Else
			gBankOGRN = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 1)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 2)) Then
			gBankRegNumber = ""
		Else
			gBankRegNumber = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 2)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 3)) Then
			gBankName = ""
		Else
			gBankName = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 3)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 4)) Then
			gBankOKPO = ""
		Else
			gBankOKPO = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 4)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 5)) Then
			gBankBIK = ""
		Else
			gBankBIK = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 5)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 6)) Then
			gBankOKATO = ""
		Else
			gBankOKATO = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 6)))
		End If

		If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 7)) Then
			gBankAdres = ""
		Else
			gBankAdres = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 7)))
		End If

        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 8)) Then
            gBankPostAdres = ""
        Else
            gBankPostAdres = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 8)))
        End If

        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 9)) Then
            gKEY_PRG = ""
        Else
            gKEY_PRG = Trim(CStr(grdBANKS.Item(grdBANKS.CurrentRowIndex, 9)))
        End If

        Me.Close()

	End Sub

	Private Sub grdBANKS_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles grdBANKS.Navigate
	End Sub

	Private Sub grdBANKS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.DoubleClick
		Call SelectBank()
	End Sub

	''' <summary>
	''' Clears the shared bank fields before disposing, so leaving without a choice does not keep
	''' the previous bank.
	''' </summary>
	Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
		Call UnSelectBank()
		Me.Dispose()
	End Sub

	Private Sub UnSelectBank()
		' сброс информации о текущем Банке / Филиале Банка
		gBANK_ID = 0
		gBankRegNumber = ""
		gBankOGRN = ""
		gBankName = ""
		gBankBIK = ""
		gBankOKPO = ""
		gBankOKATO = ""
		gBankAdres = ""
        gBankPostAdres = ""
    End Sub

	''' <summary>
	''' Scans the first lngBANKSCount rows, comparing column 0 with the wanted id. For ids 5, 7, 9
	''' and intBANK_ID 7 the loop stops at row 1. For intBANK_ID 0 nothing matches, so row 0 becomes
	''' current and gBANK_ID is overwritten with 5. On a miss only gBANK_ID changes; the other
	''' globals are set only by SelectBank.
	''' </summary>
	Private Sub SearchInGRID(ByVal intBANK_ID As Integer)
		Dim blnBANKFound As Boolean
		Dim intCurrentRow As Integer
		blnBANKFound = False

		' поиск в grid-е
		For intCurrentRow = 0 To lngBANKSCount - 1
			If grdBANKS.Item(intCurrentRow, 0) = intBANK_ID Then
				blnBANKFound = True
				Exit For
			End If
		Next

		If blnBANKFound Then
			grdBANKS.CurrentRowIndex = intCurrentRow
		Else
			grdBANKS.CurrentRowIndex = 0
			gBANK_ID = CInt(grdBANKS.Item(0, 0))
		End If

	End Sub

	Private Sub grdBANKS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.Click
	End Sub

	''' <summary>
	''' Re-selects the current row after each cell move so the whole row stays highlighted. The
	''' count check avoids selecting in an empty grid.
	''' </summary>
	Private Sub grdBANKS_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.CurrentCellChanged
		If lngBANKSCount > 0 Then
			grdBANKS.Select(grdBANKS.CurrentRowIndex)
		End If
	End Sub
End Class
