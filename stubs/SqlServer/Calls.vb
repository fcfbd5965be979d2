' SQL Server stand-in: SQL batches and RPCs, turned into calls of the MariaDB procedures (or, for other SQL, run as is).
Imports System.Globalization
Imports System.Text
Imports MySqlConnector

Partial Class Session
    ''' <summary>SQL batch: ALL_HEADERS, then the text (UTF-16).</summary>
    Private Sub Batch(m As Byte(), w As TdsWriter)
        Dim start = BitConverter.ToInt32(m, 0)
        Answer(w, False, Sub() Execute(Encoding.Unicode.GetString(m, start, m.Length - start), Nothing, w, False))
    End Sub

    ''' <summary>RPC: procedure name or id (10 = sp_executesql), option flags, parameters.</summary>
    Private Sub Rpc(m As Byte(), w As TdsWriter)
        Dim r As New TdsReader(m, BitConverter.ToInt32(m, 0))
        Dim n = r.U16(), name As String
        If n = &HFFFF Then name = If(r.U16() = 10, "sp_executesql", "?") Else name = r.Ucs2(n)
        r.U16()
        Answer(w, True,
            Sub()
                Dim args As New List(Of Arg)
                While Not r.AtEnd AndAlso r.Peek < &H80
                    args.Add(r.Param(args.Count))
                End While
                Select Case name.ToLowerInvariant()
                    Case "sp_executesql" ' statement, declarations, then the values of its @placeholders
                        Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For Each a In args.Skip(2)
                            vars(a.Name) = a.Value
                        Next
                        Execute(CStr(args(0).Value), vars, w, True)
                    Case "sp_reset_connection"
                    Case Else
                        CallProc(name, args, w, True)
                End Select
            End Sub)
    End Sub

    ''' <summary>Runs the work and closes the answer (DONEPROC for an RPC, DONE for a batch); an error becomes
    ''' an ERROR token (SqlException.Message shows its text) and a closing token with the error flag.</summary>
    Private Sub Answer(w As TdsWriter, rpc As Boolean, work As Action)
        Try
            work()
            w.Done(If(rpc, &HFE, &HFD), 0, 0)
        Catch ex As Exception
            Dim number = If(TypeOf ex Is MySqlException, CType(ex, MySqlException).Number, If(TypeOf ex Is TdsError, CType(ex, TdsError).Number, 50000))
            Console.WriteLine("error " & number & ": " & ex.Message)
            If Not TypeOf ex Is MySqlException AndAlso Not TypeOf ex Is TdsError Then Console.WriteLine(ex.ToString())
            w.Error(number, 16, ex.Message)
            w.Done(If(rpc, &HFE, &HFD), 2, 0)
        End Try
    End Sub

    ''' <summary>An EXECUTE text becomes a procedure call; any other text goes to MariaDB as it is.</summary>
    Private Sub Execute(text As String, vars As Dictionary(Of String, Object), w As TdsWriter, rpc As Boolean)
        Dim name As String = Nothing
        Dim args = ParseExec(text, vars, name)
        If args IsNot Nothing Then CallProc(name, args, w, rpc) : Return
        Console.WriteLine("sql: " & text)
        Using cmd As New MySqlCommand(text, db)
            If vars IsNot Nothing Then
                For Each kv In vars
                    cmd.Parameters.AddWithValue("@" & kv.Key, kv.Value)
                Next
            End If
            WriteResults(cmd, w, rpc)
        End Using
        If rpc Then w.ReturnStatus(0)
    End Sub

    ''' <summary>Calls a procedure: arguments bound by name (@X to p_X, or by position), a left-out parameter as NULL;
    ''' OUT parameters go through user variables and come back as RETURNVALUE tokens under the caller's names.</summary>
    Private Sub CallProc(name As String, args As List(Of Arg), w As TdsWriter, rpc As Boolean)
        name = name.Replace("[", "").Replace("]", "")
        name = name.Substring(name.LastIndexOf("."c) + 1)
        Console.WriteLine("call " & name & "(" & String.Join(", ", args.Select(Function(a) "@" & a.Name & "=" & Convert.ToString(a.Value, CultureInfo.InvariantCulture) & If(a.IsOutput, " OUT", ""))) & ")")
        Dim formals As New List(Of Object())
        Using c As New MySqlCommand("SELECT PARAMETER_NAME, PARAMETER_MODE, DATA_TYPE, NUMERIC_PRECISION, NUMERIC_SCALE, CHARACTER_MAXIMUM_LENGTH " &
                "FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA = DATABASE() AND SPECIFIC_NAME = @n " &
                "AND ROUTINE_TYPE = 'PROCEDURE' AND ORDINAL_POSITION > 0 ORDER BY ORDINAL_POSITION", db)
            c.Parameters.AddWithValue("@n", name)
            Using r = c.ExecuteReader()
                While r.Read()
                    Dim row(5) As Object
                    r.GetValues(row)
                    formals.Add(row)
                End While
            End Using
        End Using
        If formals.Count = 0 AndAlso args.Count > 0 Then
            Using c As New MySqlCommand("SELECT COUNT(*) FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_NAME = @n AND ROUTINE_TYPE = 'PROCEDURE'", db)
                c.Parameters.AddWithValue("@n", name)
                If Convert.ToInt64(c.ExecuteScalar()) = 0 Then Throw New TdsError(2812, "Could not find stored procedure '" & name & "'.")
            End Using
        End If
        Dim given(formals.Count - 1) As Arg
        For Each a In args
            Dim i = If(a.Name = "", args.IndexOf(a), formals.FindIndex(Function(f) String.Equals(CStr(f(0)), "p_" & a.Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(CStr(f(0)), a.Name, StringComparison.OrdinalIgnoreCase)))
            If i < 0 Then Throw New TdsError(8145, "@" & a.Name & " is not a parameter for procedure " & name & ".")
            If i >= formals.Count Then Throw New TdsError(8144, "Procedure or function " & name & " has too many arguments specified.")
            given(i) = a
        Next
        Dim cmd As New MySqlCommand() With {.Connection = db}
        Dim sets As New List(Of String), callArgs As New List(Of String)
        For i = 0 To formals.Count - 1
            cmd.Parameters.AddWithValue("@a" & i, If(given(i) Is Nothing, DBNull.Value, Coerce(given(i).Value, CStr(formals(i)(2)))))
            If CStr(formals(i)(1)) = "IN" Then
                callArgs.Add("@a" & i)
            Else
                sets.Add("@o" & i & " = @a" & i)
                callArgs.Add("@o" & i)
            End If
        Next
        cmd.CommandText = If(sets.Count > 0, "SET " & String.Join(", ", sets) & "; ", "") & "CALL `" & name & "`(" & String.Join(", ", callArgs) & ")"
        Using cmd
            WriteResults(cmd, w, rpc)
        End Using
        If Not rpc Then Return
        w.ReturnStatus(0)
        Dim outs = Enumerable.Range(0, formals.Count).Where(Function(i) given(i) IsNot Nothing AndAlso given(i).IsOutput AndAlso CStr(formals(i)(1)) <> "IN").OrderBy(Function(i) given(i).Ordinal).ToList()
        If outs.Count = 0 Then Return
        Using c As New MySqlCommand("SELECT " & String.Join(", ", outs.Select(Function(i) "@o" & i)), db)
            Using r = c.ExecuteReader()
                r.Read()
                For k = 0 To outs.Count - 1
                    Dim f = formals(outs(k))
                    w.ReturnValue(given(outs(k)), Col.ForSqlType(CStr(f(2)), Num(f(3)), Num(f(4)), Num(f(5))), r.GetValue(k))
                Next
            End Using
        End Using
    End Sub

    Private Shared Function Num(v As Object) As Integer?
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Return CInt(Math.Min(Integer.MaxValue, Convert.ToInt64(v)))
    End Function

    ''' <summary>Sends every result set: COLMETADATA, ROWs, then DONE (batch) or DONEINPROC (RPC) with more+count.</summary>
    Private Sub WriteResults(cmd As MySqlCommand, w As TdsWriter, rpc As Boolean)
        Using r = cmd.ExecuteReader()
            Do
                If r.FieldCount = 0 Then Continue Do
                Dim schema = r.GetColumnSchema()
                Dim cols(r.FieldCount - 1) As Col
                w.B(&H81) : w.U16(cols.Length)
                For i = 0 To cols.Length - 1
                    cols(i) = Col.ForType(r.GetFieldType(i), schema(i).NumericPrecision, schema(i).NumericScale, schema(i).ColumnSize)
                    w.I32(0) : w.U16(1) ' user type; flags: nullable
                    cols(i).WriteType(w)
                    w.BVarChar(r.GetName(i))
                Next
                Dim count = 0L
                Dim vals(cols.Length - 1) As Object
                While r.Read()
                    r.GetValues(vals)
                    Dim row As New TdsWriter() ' whole rows only, so that an error cannot cut one in two
                    row.B(&HD1)
                    For i = 0 To cols.Length - 1
                        cols(i).WriteValue(row, vals(i))
                    Next
                    w.Raw(row.ToArray())
                    count += 1
                End While
                w.Done(If(rpc, &HFF, &HFD), &H11, count)
            Loop While r.NextResult()
        End Using
    End Sub

    ''' <summary>A text value for a number or date parameter, read the way SQL Server reads it.</summary>
    Private Shared Function Coerce(v As Object, dataType As String) As Object
        Dim s = TryCast(v, String)
        If s Is Nothing Then Return If(TypeOf v Is Guid, v.ToString(), v)
        Select Case dataType
            Case "tinyint", "smallint", "mediumint", "int", "bigint", "decimal", "float", "double"
                Dim d As Decimal
                If Decimal.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Case "date", "datetime", "timestamp"
                Dim d As Date
                If Date.TryParseExact(s.Trim(), {"yyyy-MM-dd", "yyyyMMdd", "dd.MM.yyyy", "dd.MM.yy", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss",
                        "yyyy-MM-dd HH:mm:ss.fff", "yyyyMMdd HH:mm:ss", "dd.MM.yyyy H:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        End Select
        Return s
    End Function

    ''' <summary>Parses "EXEC[UTE] NAME @A = value, ..." (also without EXEC[UTE], and positional values); values are
    ''' integers, decimals, NULL, DEFAULT, N'...' or '...' (with ''), @placeholders from vars, an empty value (NULL)
    ''' or a bare word (a string); spaces, TABs and line breaks anywhere between tokens. Nothing for other texts.</summary>
    Private Shared Function ParseExec(t As String, vars As Dictionary(Of String, Object), ByRef name As String) As List(Of Arg)
        Dim p = 0
        Dim word = Ident(t, p)
        If word.Equals("EXEC", StringComparison.OrdinalIgnoreCase) OrElse word.Equals("EXECUTE", StringComparison.OrdinalIgnoreCase) Then
            name = Ident(t, p)
        Else
            name = word
            SkipWs(t, p)
            If p < t.Length AndAlso t(p) <> "@"c AndAlso t(p) <> ";"c Then Return Nothing
        End If
        If name = "" Then Return Nothing
        Dim args As New List(Of Arg)
        SkipWs(t, p)
        If p < t.Length AndAlso t(p) = ";"c Then p += 1
        SkipWs(t, p)
        While p < t.Length
            Dim a As New Arg With {.Ordinal = args.Count}
            If t(p) = "@"c Then
                Dim q = p + 1
                Dim nm = Ident(t, q)
                SkipWs(t, q)
                If q < t.Length AndAlso t(q) = "="c Then a.Name = nm : p = q + 1
            End If
            a.Value = ReadValue(t, p, vars)
            Dim r = p
            Dim kw = Ident(t, r)
            If kw.Equals("OUT", StringComparison.OrdinalIgnoreCase) OrElse kw.Equals("OUTPUT", StringComparison.OrdinalIgnoreCase) Then a.IsOutput = True : p = r
            args.Add(a)
            SkipWs(t, p)
            If p < t.Length AndAlso t(p) = ";"c Then
                p += 1
                SkipWs(t, p)
                If p < t.Length Then Throw SyntaxError(t, p)
            End If
            If p >= t.Length Then Exit While
            If t(p) <> ","c Then Throw SyntaxError(t, p)
            p += 1
            SkipWs(t, p)
        End While
        Return args
    End Function

    Private Shared Function ReadValue(t As String, ByRef p As Integer, vars As Dictionary(Of String, Object)) As Object
        SkipWs(t, p)
        If p >= t.Length OrElse t(p) = ","c OrElse t(p) = ";"c Then Return DBNull.Value ' "@W3_ID = ," : no value
        Dim c = t(p)
        If c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso p + 1 < t.Length AndAlso t(p + 1) = "'"c) Then
            p += If(c = "'"c, 1, 2)
            Dim sb As New StringBuilder()
            Do
                If p >= t.Length Then Throw New TdsError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
                If t(p) = "'"c AndAlso p + 1 < t.Length AndAlso t(p + 1) = "'"c Then
                    sb.Append("'"c) : p += 2
                ElseIf t(p) = "'"c Then
                    p += 1
                    Return sb.ToString()
                Else
                    sb.Append(t(p)) : p += 1
                End If
            Loop
        End If
        If c = "@"c Then
            p += 1
            Dim nm = Ident(t, p)
            If vars Is Nothing OrElse Not vars.ContainsKey(nm) Then Throw New TdsError(137, "Must declare the scalar variable ""@" & nm & """.")
            Return vars(nm)
        End If
        If Char.IsDigit(c) OrElse c = "-"c OrElse c = "+"c OrElse c = "."c Then
            Dim s = p
            p += 1
            While p < t.Length AndAlso (Char.IsDigit(t(p)) OrElse t(p) = "."c)
                p += 1
            End While
            Dim num = t.Substring(s, p - s), l As Long, d As Decimal
            If Long.TryParse(num, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, l) Then Return l
            If Decimal.TryParse(num, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return d
            Throw SyntaxError(t, s)
        End If
        Dim word = Ident(t, p)
        If word = "" Then Throw SyntaxError(t, p)
        If word.Equals("NULL", StringComparison.OrdinalIgnoreCase) OrElse word.Equals("DEFAULT", StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
        Return word
    End Function

    Private Shared Function SyntaxError(t As String, p As Integer) As TdsError
        Return New TdsError(102, "Incorrect syntax near '" & t.Substring(p, Math.Min(20, t.Length - p)) & "'.")
    End Function

    Private Shared Sub SkipWs(t As String, ByRef p As Integer)
        While p < t.Length AndAlso Char.IsWhiteSpace(t(p))
            p += 1
        End While
    End Sub

    ''' <summary>A name after optional white space: letters, digits, _ . [ ] # $.</summary>
    Private Shared Function Ident(t As String, ByRef p As Integer) As String
        SkipWs(t, p)
        Dim s = p
        While p < t.Length AndAlso (Char.IsLetterOrDigit(t(p)) OrElse "_.[]#$".IndexOf(t(p)) >= 0)
            p += 1
        End While
        Return t.Substring(s, p - s)
    End Function
End Class
