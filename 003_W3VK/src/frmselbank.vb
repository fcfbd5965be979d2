' Shows the bank records returned by the BANKS_SELECT stored procedure in a read-only grid and
' copies the chosen row into application-wide bank globals. Loading starts from the form's Load
' event, where Load_Grid fills the grid and stores the row count in lngBANKSCount. It then warns
' and closes when there are no rows, picks a single row automatically, or moves the cursor to the
' row whose id matches gBANK_ID. Double-clicking the grid or pressing the select button copies the
' current row through SelectBank, while the exit button clears the globals first. SearchInGRID and
' the row-highlighting handler both depend on lngBANKSCount having been set by Load_Grid.
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Public Class frmselbank

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Row count from the last Load_Grid call. SearchInGRID uses it as its loop bound, and the grid
    ''' handlers use it to skip row selection when the grid is empty.
    ''' </summary>
    Public lngBANKSCount As Long

    Public Sub Load_Grid(ByVal sender As System.Windows.Forms.Form)
        Dim dtsBANKS As New DataSet
        Dim daBANKS As SqlDataAdapter
        Dim tsBANKS As DataGridTableStyle
        ' Declared as Object, so the property assignments below are late-bound, which is why the
        ' lowercase width still resolves.
        Dim tcBANKS As Object
        Dim strCODE As String
        Dim lngCOLUMNS As Integer

        ' Reset before the query so an empty result leaves 0 here.
        lngBANKSCount = 0
        Try
            daBANKS = New SqlDataAdapter("EXECUTE BANKS_SELECT", gConString)
            ' The table is named BANKS so that DataMember and the style's MappingName below can
            ' refer to it by name.
            daBANKS.Fill(dtsBANKS, "BANKS")
            'свяжем таблицу с DataGrid
            grdBANKS.TableStyles.Clear()
            grdBANKS.DataSource = dtsBANKS
            grdBANKS.DataMember = "BANKS"
            lngBANKSCount = dtsBANKS.Tables.Item(0).Rows.Count
            'настраиваем вид и размеры таблицы 
            tsBANKS = New DataGridTableStyle
            tsBANKS.AllowSorting = True
            tsBANKS.ReadOnly = True
            ' Column headers are hidden, so the HeaderText values set below do not appear on
            ' screen.
            tsBANKS.ColumnHeadersVisible = False
            tsBANKS.MappingName = "BANKS"
            tsBANKS.RowHeadersVisible = True
            tsBANKS.AlternatingBackColor = Color.LightGray
            For lngCOLUMNS = 0 To dtsBANKS.Tables.Item(0).Columns.Count - 1
                tcBANKS = New DataGridTextBoxColumn
                tcBANKS.ReadOnly = True
                tcBANKS.NullText = ""
                strCODE = Trim(dtsBANKS.Tables.Item(0).Columns.Item(lngCOLUMNS).ColumnName)
                Select Case strCODE
                    Case "BANK_ID"
                        tcBANKS.HeaderText = "BANK_ID"
                        tcBANKS.MappingName = "BANK_ID"
                        ' Width 0 hides the id from view while it stays in the bound table, where
                        ' SelectBank and SearchInGRID read it as column 0.
                        tcBANKS.width = 0
                        tcBANKS.Alignment = HorizontalAlignment.Left
                    Case "NAMEB"
                        tcBANKS.HeaderText = "Полное наименование"
                        tcBANKS.MappingName = "NAMEB"
                        tcBANKS.width = 300
                        tcBANKS.Alignment = HorizontalAlignment.Left
                    Case "OGRNB"
                        tcBANKS.HeaderText = "Основн.гос.рег.ном."
                        tcBANKS.MappingName = "OGRNB"
                        tcBANKS.width = 130
                        tcBANKS.Alignment = HorizontalAlignment.Center
                    Case "REGNB"
                        tcBANKS.HeaderText = "Рег.ном./пор.ном."
                        tcBANKS.MappingName = "REGNB"
                        tcBANKS.width = 130
                        tcBANKS.Alignment = HorizontalAlignment.Center
                    Case "OKPOB"
                        tcBANKS.HeaderText = "Код ОКПО"
                        tcBANKS.MappingName = "OKPOB"
                        tcBANKS.width = 80
                        tcBANKS.Alignment = HorizontalAlignment.Center
                    Case "BIK"
                        tcBANKS.HeaderText = "БИК"
                        tcBANKS.MappingName = "BIK"
                        tcBANKS.width = 80
                        tcBANKS.Alignment = HorizontalAlignment.Center
                    Case "OKATO"
                        tcBANKS.HeaderText = "ОКАТО"
                        tcBANKS.MappingName = "OKATO"
                        tcBANKS.width = 100
                        tcBANKS.Alignment = HorizontalAlignment.Center
                    Case "ADRES"
                        tcBANKS.HeaderText = "Юридический адрес"
                        tcBANKS.MappingName = "ADRES"
                        tcBANKS.width = 300
                        tcBANKS.Alignment = HorizontalAlignment.Left
                    Case "POST_ADRES"
                        tcBANKS.HeaderText = "Почтовый адрес"
                        tcBANKS.MappingName = "POST_ADRES"
                        tcBANKS.width = 300
                        tcBANKS.Alignment = HorizontalAlignment.Left
                    Case "KEY_PRG"
                        tcBANKS.HeaderText = "Ключ программного средства"
                        tcBANKS.MappingName = "KEY_PRG"
                        ' KEY_PRG is hidden in the same way as BANK_ID but is still copied by
                        ' SelectBank.
                        tcBANKS.width = 0
                        tcBANKS.Alignment = HorizontalAlignment.Left
                End Select
                tsBANKS.GridColumnStyles.Add(tcBANKS)
            Next
            grdBANKS.TableStyles.Clear()
            grdBANKS.TableStyles.Add(tsBANKS)
        Catch SQLExc As Exception
            ' On a failed query the user sees the full exception text and the method returns
            ' early, so none of the row-count checks below run.
            MsgError("Ошибка чтения информации из таблицы BANKS." & vbCrLf & SQLExc.ToString, Me.Text)
            Exit Sub
        Finally
            ' Runs on success and on failure, including after the Exit Sub in the Catch block, so
            ' the shared connection is closed either way.
            gConString.Close()
        End Try
        ' With no rows there is nothing to select, so gBANK_ID is set to 0 and the form closes
        ' after telling the user to fill in the bank data.
        If lngBANKSCount = 0 Then
            gBANK_ID = 0
            Beep()
            MsgBox("Отсутствует учетная информация для Банка / Филиала Банка" & vbCrLf & "Стартуйте приложение ""Настройка программных средств"" и заполните учетную информацию для Банка / Филиала Банка", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, Me.Text)
            Me.Close()
        End If
        ' Exactly one bank is chosen without asking the user: SelectBank copies row 0 into the
        ' globals.
        If lngBANKSCount = 1 Then
            SelectBank()
            Me.Close()
        End If
        ' For example, with ids 5, 7 and 9 and gBANK_ID = 7, the cursor lands on row 1 and that
        ' row is highlighted.
        If lngBANKSCount > 0 Then
            SearchInGRID(gBANK_ID)
            grdBANKS.Select(grdBANKS.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from the database each time the form loads.
    ''' </summary>
    Private Sub frmselbank_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Load_Grid(Me)
    End Sub
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        SelectBank()
    End Sub
    ''' <summary>
    ''' Reads the current row by column position, not by name. Index 0 is the bank id and indexes 1
    ''' to 9 go to the globals in the order listed, so the column order returned by BANKS_SELECT
    ''' must match this list. DBNull becomes 0 or an empty string, text is trimmed, and the form is
    ''' then closed with Me.Close(). A current row is needed, so this must not run on an empty grid.
    ''' </summary>
    Private Sub SelectBank()
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 0)) Then
            gBANK_ID = 0
        Else
            gBANK_ID = grdBANKS.Item(grdBANKS.CurrentRowIndex, 0)
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 1)) Then
            gBankOGRN = ""
        Else
            gBankOGRN = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 1))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 2)) Then
            gBankRegNumber = ""
        Else
            gBankRegNumber = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 2))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 3)) Then
            gBankName = ""
        Else
            gBankName = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 3))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 4)) Then
            gBankOKPO = ""
        Else
            gBankOKPO = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 4))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 5)) Then
            gBankBIK = ""
        Else
            gBankBIK = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 5))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 6)) Then
            gBankOKATO = ""
        Else
            gBankOKATO = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 6))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 7)) Then
            gBankAdres = ""
        Else
            gBankAdres = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 7))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 8)) Then
            gBankPostAdres = ""
        Else
            gBankPostAdres = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 8))
        End If
        If IsDBNull(grdBANKS.Item(grdBANKS.CurrentRowIndex, 9)) Then
            gKEY_PRG = ""
        Else
            gKEY_PRG = Trim(grdBANKS.Item(grdBANKS.CurrentRowIndex, 9))
        End If
        Me.Close()
    End Sub
    Private Sub grdBANKS_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles grdBANKS.Navigate

    End Sub
    Private Sub grdBANKS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.DoubleClick
        SelectBank()
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Clearing before Dispose leaves gBANK_ID at 0, the same value Load_Grid sets when no bank
        ' exists.
        UnSelectBank()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Resets the bank globals that SelectBank fills, except gKEY_PRG, which keeps its previous
    ''' value.
    ''' </summary>
    Private Sub UnSelectBank()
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
    ''' Linear scan of column 0 for the given id. If the id is missing, row 0 becomes current and
    ''' gBANK_ID is overwritten with that row's id. For example, with ids 5, 7 and 9 and an input of
    ''' 0, row 0 is chosen and gBANK_ID becomes 5.
    ''' </summary>
    Private Sub SearchInGRID(ByVal intBANK_ID As Integer)
        Dim intGRDIDX As Integer
        Dim blnSEARCH As Boolean

        blnSEARCH = False
        ' The bound is lngBANKSCount, not the grid itself, so Load_Grid must have set it first.
        For intGRDIDX = 0 To lngBANKSCount - 1
            ' The cell value is an Object, so this comparison with the integer id is resolved at
            ' run time.
            If grdBANKS.Item(intGRDIDX, 0) = intBANK_ID Then
                blnSEARCH = True
                Exit For
            End If
        Next
        If blnSEARCH Then
            grdBANKS.CurrentRowIndex = intGRDIDX
        Else
            grdBANKS.CurrentRowIndex = 0
            gBANK_ID = grdBANKS.Item(0, 0)
        End If
    End Sub

    Private Sub grdBANKS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.Click

    End Sub

    ''' <summary>
    ''' Highlights the whole current row whenever the current cell moves. The count check avoids
    ''' selecting a row in an empty grid.
    ''' </summary>
    Private Sub grdBANKS_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBANKS.CurrentCellChanged
        If lngBANKSCount > 0 Then
            grdBANKS.Select(grdBANKS.CurrentRowIndex)
        End If
    End Sub
End Class
