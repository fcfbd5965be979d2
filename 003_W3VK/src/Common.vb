Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Globals and helpers shared by W3VK and W3ADMIN (W3ADMIN compiles this file by link): the
''' BCCAS.INI settings, the sign-in through the stored procedure LOGIN, the working connection,
''' and the input filters/formatters of the date and sum boxes.
''' </summary>
Module Common

    ' текущие идентификаторы объектов выбранного Клиента
    Public Structure CurID
        Public RESIDENT_ID As Integer
        Public UPOLNOMR_ID As Integer
        Public PARTNER_ID As Integer
        Public SCHET_ID As Integer
        Public PS_ID As Integer
        Public OBESPECH_ID As Integer
        Public REZERV_ID As Integer
        Public REZERV_V_ID As Integer
        Public KREDIT_ID As Integer
    End Structure
    Public gCurID As CurID

    Public gConString As SqlConnection
    Public gBCCASINIFileName As String
    Public gAppUserName As String
    Public gAppUserPassword As String
    Public gUserName As String
    Public gUserRole As String
    Public gUserBANK_ID As Integer
    Public gUserNSet As String
    Public g_Array_BANK_ID() As Integer = New Integer() {0}

    Public gBANK_ID As Integer
    Public gBankOGRN, gBankRegNumber, gBankName, gBankOKPO, gBankBIK, gBankOKATO, gBankAdres, gBankPostAdres As String
    Public gKEY_PRG As String
    Public gChkBankRegNumber, gChkType, gChkDate As String
    Public gChkCount As Integer

    Public gUPOLNOMB_FIO As String
    Public gUPOLNOMB_DOL As String
    Public gAppBCCASPath, gPathCentralBank, gPathProtokol, gPathTemp As String
    Public strDecimalSymbol As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    ' [CONNECTION] из BCCAS.INI (пишет FrmConnection)
    Private sSQLServerName, sDataBaseName, sUserTmp_ID, sUserTmp_PW As String

    '============================================================
    ' чтение настроек из %WINDIR%\BCCAS.INI
    '============================================================
    Public Function ReadBCCASINI() As Integer
        gBCCASINIFileName = WindowsDirectory() & "\BCCAS.INI"
        sSQLServerName = GetPrivateIni("CONNECTION", "SQLServerName", gBCCASINIFileName)
        sDataBaseName = GetPrivateIni("CONNECTION", "DataBaseName", gBCCASINIFileName)
        sUserTmp_ID = GetPrivateIni("CONNECTION", "UserTmp_ID", gBCCASINIFileName)
        sUserTmp_PW = GetPrivateIni("CONNECTION", "UserTmp_PW", gBCCASINIFileName)
        If Len(sSQLServerName) = 0 Or Len(sDataBaseName) = 0 Then
            MsgError("Не указаны параметры соединения с SQL Server в файле " & gBCCASINIFileName, "Сообщение об ошибке")
            Return 1
        End If
        gBANK_ID = Val(GetPrivateIni(gAppName, "LastBANK_ID", gBCCASINIFileName))
        gUPOLNOMB_FIO = GetPrivateIni(gAppName, "UPOLNOMB_FIO", gBCCASINIFileName)
        gUPOLNOMB_DOL = GetPrivateIni(gAppName, "UPOLNOMB_DOL", gBCCASINIFileName)
        Return 0
    End Function

    Private Function ConnectionString(ByVal UserId As String, ByVal Password As String) As String
        Dim cb As New SqlConnectionStringBuilder()
        cb.DataSource = sSQLServerName
        cb.InitialCatalog = sDataBaseName
        cb.UserID = UserId
        cb.Password = Password
        Return cb.ConnectionString
    End Function

    '============================================================
    ' проверка Имени и Пароля пользователя (хранимая процедура LOGIN)
    '============================================================
    Public Function CheckSecurity() As Integer
        Dim ds As New DataSet()
        Try
            Dim cmd As New SqlCommand("LOGIN", New SqlConnection(ConnectionString(sUserTmp_ID, sUserTmp_PW)))
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@USER_ID", gAppUserName & "")
            cmd.Parameters.AddWithValue("@USER_PW", gAppUserPassword & "")
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(ds)
        Catch ex As Exception
            MsgError("Ошибка соединения с SQL Server." & vbCrLf & ex.Message, "Сообщение об ошибке")
            Return 16
        End Try
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Beep()
            MsgBox("Неверное Имя или Пароль пользователя.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Регистрация Пользователя")
            Return 8
        End If
        With ds.Tables(0).Rows(0)
            gUserName = gAppUserName
            gUserRole = Trim(.Item("ROLE") & "")
            gUserBANK_ID = IIf(IsDBNull(.Item("BANK_ID")), 0, .Item("BANK_ID"))
            gUserNSet = Trim(.Item("NSET") & "")
        End With
        ' список банков пользователя; последний элемент массива - запасной (UBound = числу банков)
        ReDim g_Array_BANK_ID(0)
        If ds.Tables.Count > 1 Then
            ReDim g_Array_BANK_ID(ds.Tables(1).Rows.Count)
            For i As Integer = 0 To ds.Tables(1).Rows.Count - 1
                g_Array_BANK_ID(i) = ds.Tables(1).Rows(i).Item("BANK_ID")
            Next
        End If
        Return 0
    End Function

    Public Sub MakeConnectionString()
        gConString = New SqlConnection(ConnectionString(sUserTmp_ID, sUserTmp_PW))
    End Sub

    '============================================================
    ' проверка настроек: соединение с базой данных открывается
    '============================================================
    Public Function CheckNumbersOptions() As Boolean
        Try
            gConString.Open()
            Return True
        Catch ex As Exception
            MsgError("Ошибка соединения с базой данных " & sDataBaseName & "." & vbCrLf & ex.Message, "Сообщение об ошибке")
            Return False
        Finally
            gConString.Close()
        End Try
    End Function

    ''' <summary>
    ''' The program key decoder. The key format is not in this code and is not to be made up here,
    ''' so DeCod refuses every key (returns False and leaves the outputs empty).
    ''' </summary>
    Public Function DeCod(ByVal KEY_PRG As String, ByRef BankRegNumber As String, ByRef Count As Integer, ByRef KeyType As String, ByRef KeyDate As String) As Boolean
        BankRegNumber = "" : Count = 0 : KeyType = "" : KeyDate = ""
        Return False
    End Function

    Public Sub MsgError(ByVal Message As String, ByVal Title As String)
        Beep()
        MsgBox(Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Title)
    End Sub

    Public Sub WaitFiveSeconds()
        System.Threading.Thread.Sleep(5000)
    End Sub

    '============================================================
    ' даты: формат программы dd.MM.yyyy
    '============================================================
    Private Function ParseDate(ByVal s As Object, ByRef d As Date) As Boolean
        If TypeOf s Is Date Then d = s : Return True
        Return Date.TryParseExact(Trim(s & ""), New String() {"dd.MM.yyyy", "d.M.yyyy", "ddMMyyyy", "dd.MM.yy", "ddMMyy"}, _
                                  CultureInfo.InvariantCulture, DateTimeStyles.None, d)
    End Function

    Public Function CheckDate(ByVal strDate As String) As Boolean
        Return Date.TryParseExact(Trim(strDate & ""), "dd.MM.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, Nothing)
    End Function

    ' True, если дата позже текущей
    Public Function CompareDateLTNow(ByVal strDate As String) As Boolean
        Dim d As Date
        Return CheckDate(strDate) AndAlso ParseDate(strDate, d) AndAlso d > Today
    End Function

    ' значение для сравнения дат (yyyyMMdd)
    Public Function FormatDateForEqual(ByVal strDate As String) As String
        Dim d As Date
        If Not ParseDate(strDate, d) Then Return ""
        Return d.ToString("yyyyMMdd")
    End Function

    ' литерал для текста EXECUTE: N'yyyy-MM-dd' (год - символы 3-6), пустая дата - NULL
    Public Function FormatDateForSQL(ByVal strDate As Object) As String
        Dim d As Date
        If Len(Trim(strDate & "")) = 0 Then Return "NULL"
        If Not ParseDate(strDate, d) Then d = CDate(strDate)
        Return "N'" & d.ToString("yyyy-MM-dd") & "'"
    End Function

    ' числовой литерал для текста EXECUTE, пустая сумма - NULL
    Public Function FormatSumForSQL(ByVal strSum As String) As String
        If Len(Trim(strSum & "")) = 0 Then Return "NULL"
        Return CDec(OnlyChars(strSum, "0123456789-" & strDecimalSymbol)).ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function ChangeSepDate(ByVal strDate As String) As String
        Return Replace(strDate, ".", "/")
    End Function

    '============================================================
    ' фильтры ввода (TextChanged) и форматирование (LostFocus)
    '============================================================
    Private Function OnlyChars(ByVal s As String, ByVal Allowed As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In s & ""
            If Allowed.IndexOf(c) >= 0 Then sb.Append(c)
        Next
        Return sb.ToString()
    End Function

    Private Sub Filtr(ByVal tb As TextBox, ByVal Allowed As String)
        Dim s As String = OnlyChars(tb.Text, Allowed)
        If s <> tb.Text Then
            Dim pos As Integer = tb.SelectionStart
            tb.Text = s
            tb.SelectionStart = Math.Min(pos, s.Length)
        End If
    End Sub

    Public Sub FiltrInputDate(ByVal tb As TextBox)
        Filtr(tb, "0123456789.")
    End Sub

    Public Sub FiltrInputSum(ByVal tb As TextBox)
        Filtr(tb, "0123456789" & strDecimalSymbol)
    End Sub

    Public Sub FiltrInputNumber(ByVal tb As TextBox)
        Filtr(tb, "0123456789")
    End Sub

    Public Sub FormatInputDate(ByVal tb As TextBox)
        Dim d As Date
        If Len(Trim(tb.Text)) > 0 AndAlso ParseDate(tb.Text, d) Then tb.Text = d.ToString("dd.MM.yyyy")
    End Sub

    Private Sub FormatNumber(ByVal tb As TextBox, ByVal Fmt As String)
        Dim s As String = Trim(tb.Text)
        If Len(s) = 0 Then Exit Sub
        If s = strDecimalSymbol Then s = "0"
        If IsNumeric(s) Then tb.Text = CDec(s).ToString(Fmt)
    End Sub

    Public Sub FormatInputSum(ByVal tb As TextBox)
        FormatNumber(tb, "N2")
    End Sub

    Public Sub FormatInputKOEF(ByVal tb As TextBox)
        FormatNumber(tb, "N8")
    End Sub

End Module
