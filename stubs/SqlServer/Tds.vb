' SQL Server stand-in: TDS encoding and decoding (tokens out, RPC parameters in), after Microsoft's MS-TDS specification.
Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text

''' <summary>An error to answer with an ERROR token (SQL Server's number and text).</summary>
Class TdsError
    Inherits Exception
    Public ReadOnly Number As Integer
    Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

''' <summary>One argument of a call: name without "@" ("" when given by position), value, OUTPUT flag.</summary>
Class Arg
    Public Name As String = ""
    Public Value As Object = DBNull.Value
    Public IsOutput As Boolean
    Public Ordinal As Integer
End Class

''' <summary>Builds a token stream (little-endian).</summary>
Class TdsWriter
    Private ReadOnly ms As New MemoryStream()
    ReadOnly Property Length As Integer
        Get
            Return CInt(ms.Length)
        End Get
    End Property
    Function ToArray() As Byte()
        Return ms.ToArray()
    End Function
    Sub B(v As Integer)
        ms.WriteByte(CByte(v And &HFF))
    End Sub
    Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Sub BE16(v As Integer)
        B(v >> 8) : B(v)
    End Sub
    Sub I32(v As Integer)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Sub I64(v As Long)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Sub Raw(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub
    Sub BVarChar(s As String)
        B(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub UsVarChar(s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub Done(token As Integer, status As Integer, count As Long)
        B(token) : U16(status) : U16(0) : I64(count)
    End Sub
    Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        B(&HE3) : U16(3 + 2 * (newValue.Length + oldValue.Length)) : B(type) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub
    Sub EnvChange(type As Integer, newValue As Byte(), oldValue As Byte())
        B(&HE3) : U16(3 + newValue.Length + oldValue.Length) : B(type)
        B(newValue.Length) : Raw(newValue) : B(oldValue.Length) : Raw(oldValue)
    End Sub
    Sub [Error](number As Integer, severity As Integer, message As String)
        Dim e As New TdsWriter()
        ' The ERROR token always carries state 1, server name "W3SQL", an empty procedure name and
        ' line number 1. SQL Server fills these with the state given by the raiser, its own server
        ' name, and the procedure and line where the error arose.
        e.I32(number) : e.B(1) : e.B(severity) : e.UsVarChar(message) : e.BVarChar("W3SQL") : e.BVarChar("") : e.I32(1)
        B(&HAA) : U16(e.Length) : Raw(e.ToArray())
    End Sub
    Sub ReturnStatus(v As Integer)
        B(&H79) : I32(v)
    End Sub
    Sub ReturnValue(a As Arg, c As Col, value As Object)
        B(&HAC) : U16(a.Ordinal) : BVarChar("@" & a.Name) : B(1) : I32(0) : U16(1)
        c.WriteType(Me) : c.WriteValue(Me, value)
    End Sub
End Class

''' <summary>The TDS type of a result column or output parameter, and how its values are written.</summary>
Class Col
    Public Type, Size As Integer
    Public Prec As Integer = 38, Scale As Integer

    ''' <summary>integers: INTN (bigint as 8), bool: BITN, decimal: DECIMALN, float: FLTN, dates: DATETIMN,
    ''' bytes: VARBINARY(max), anything else: NVARCHAR (4000, or max when longer).</summary>
    Shared Function ForType(t As Type, prec As Integer?, scale As Integer?, size As Integer?) As Col
        Select Case System.Type.GetTypeCode(t)
            Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32
                Return New Col With {.Type = &H26, .Size = 4}
            Case TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                Return New Col With {.Type = &H26, .Size = 8}
            Case TypeCode.Boolean
                Return New Col With {.Type = &H68, .Size = 1}
            Case TypeCode.Decimal
                Dim p = Math.Max(1, Math.Min(38, If(prec, 38)))
                Return New Col With {.Type = &H6A, .Size = 17, .Prec = p, .Scale = Math.Max(0, Math.Min(p, If(scale, 0)))}
            Case TypeCode.Single, TypeCode.Double
                Return New Col With {.Type = &H6D, .Size = 8}
            Case TypeCode.DateTime
                Return New Col With {.Type = &H6F, .Size = 8}
        End Select
        If t Is GetType(Byte()) Then Return New Col With {.Type = &HA5, .Size = &HFFFF}
        ' Every column or output parameter that is not a number, bit, date or byte array goes out
        ' as NVARCHAR with the fixed Cyrillic collation in WriteType, whatever the MariaDB
        ' column's collation is. SQL Server reports each column's own collation.
        Return New Col With {.Type = &HE7, .Size = If(size.HasValue AndAlso size.Value > 0 AndAlso size.Value <= 4000, 8000, &HFFFF)}
    End Function

    ''' <summary>The column for a MariaDB parameter's DATA_TYPE (output parameters).</summary>
    Shared Function ForSqlType(dataType As String, prec As Integer?, scale As Integer?, size As Integer?) As Col
        Dim t As Type = GetType(String)
        Select Case dataType
            Case "tinyint", "smallint", "mediumint", "int" : t = GetType(Integer)
            Case "bigint" : t = GetType(Long)
            Case "decimal" : t = GetType(Decimal)
            Case "float", "double" : t = GetType(Double)
            Case "date", "datetime", "timestamp" : t = GetType(Date)
        End Select
        Return ForType(t, prec, scale, size)
    End Function

    Sub WriteType(w As TdsWriter)
        w.B(Type)
        Select Case Type
            Case &H6A : w.B(Size) : w.B(Prec) : w.B(Scale)
            Case &HE7 : w.U16(Size) : w.Raw(Session.Collation)
            Case &HA5 : w.U16(Size)
            Case Else : w.B(Size)
        End Select
    End Sub

    Sub WriteValue(w As TdsWriter, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        If isNull AndAlso Size <> &HFFFF AndAlso Type <> &HE7 Then w.B(0) : Return
        Select Case Type
            Case &H26
                w.B(Size)
                If Size = 4 Then w.I32(Convert.ToInt32(v)) Else w.I64(Convert.ToInt64(v))
            Case &H68
                w.B(1) : w.B(If(Convert.ToBoolean(v), 1, 0))
            Case &H6D
                w.B(8) : w.Raw(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case &H6F ' days since 1900-01-01, then 1/300 seconds since midnight
                Dim d = Convert.ToDateTime(v)
                w.B(8) : w.I32((d.Date - New Date(1900, 1, 1)).Days)
                w.I32(CInt(Math.Min(25919999.0, Math.Round((d - d.Date).Ticks * 300.0 / TimeSpan.TicksPerSecond))))
            Case &H6A ' sign, then the value times 10^scale as a 16-byte unsigned integer
                Dim d = Convert.ToDecimal(v)
                Dim mag = BigInteger.Parse(Math.Abs(d).ToString("F" & Scale, CultureInfo.InvariantCulture).Replace(".", "")).ToByteArray()
                Dim bytes(15) As Byte
                Array.Copy(mag, bytes, Math.Min(16, mag.Length))
                w.B(17) : w.B(If(d < 0, 0, 1)) : w.Raw(bytes)
            Case Else ' NVARCHAR / VARBINARY, PLP when Size is 0xFFFF (max)
                Dim data As Byte() = Nothing
                If Not isNull Then data = If(Type = &HE7, Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture)), CType(v, Byte()))
                If Size <> &HFFFF Then
                    If isNull Then w.U16(&HFFFF) Else w.U16(data.Length) : w.Raw(data)
                ElseIf isNull Then
                    w.I64(-1)
                Else
                    w.I64(data.Length)
                    If data.Length > 0 Then w.I32(data.Length) : w.Raw(data)
                    w.I32(0)
                End If
        End Select
    End Sub
End Class

''' <summary>Reads a request message: RPC header and parameters (TYPE_INFO and value of each).</summary>
Class TdsReader
    Private ReadOnly m As Byte()
    Private p As Integer
    Sub New(msg As Byte(), start As Integer)
        m = msg : p = start
    End Sub
    ReadOnly Property AtEnd As Boolean
        Get
            Return p >= m.Length
        End Get
    End Property
    ReadOnly Property Peek As Integer
        Get
            Return m(p)
        End Get
    End Property
    Function B() As Integer
        p += 1
        Return m(p - 1)
    End Function
    Function U16() As Integer
        p += 2
        Return BitConverter.ToUInt16(m, p - 2)
    End Function
    Function I32() As Integer
        p += 4
        Return BitConverter.ToInt32(m, p - 4)
    End Function
    Function I64() As Long
        p += 8
        Return BitConverter.ToInt64(m, p - 8)
    End Function
    Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(m, p, r, 0, n)
        p += n
        Return r
    End Function
    Function Ucs2(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    ''' <summary>One RPC parameter: name, status flags (0x01 = output), TYPE_INFO, value (DBNull for NULL).</summary>
    Function Param(ordinal As Integer) As Arg
        Dim a As New Arg With {.Ordinal = ordinal}
        a.Name = Ucs2(B()).TrimStart("@"c)
        a.IsOutput = (B() And 1) <> 0
        a.Value = If(Value(), DBNull.Value)
        Return a
    End Function

    Private Function Value() As Object
        Dim t = B()
        Select Case t
            Case &H30 : Return CByte(B())                 ' tinyint
            Case &H32 : Return B() <> 0                   ' bit
            Case &H34 : Return BitConverter.ToInt16(Bytes(2), 0)
            Case &H38 : Return I32()
            Case &H7F : Return I64()
            Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
            Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
            Case &H3C, &H7A : Return Money(If(t = &H3C, 8, 4))
            Case &H3D, &H3A : Return DateTimeValue(If(t = &H3D, 8, 4))
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN, BITN, FLTN, MONEYN, DATETIMN, GUID: max length, length
                B()
                Dim len = B()
                If len = 0 Then Return Nothing
                Select Case t
                    Case &H26
                        Select Case len
                            Case 1 : Return CByte(B())
                            Case 2 : Return BitConverter.ToInt16(Bytes(2), 0)
                            Case 4 : Return I32()
                            Case Else : Return I64()
                        End Select
                    Case &H68 : Return B() <> 0
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
                    Case &H6E : Return Money(len)
                    Case &H6F : Return DateTimeValue(len)
                    Case Else : Return New Guid(Bytes(16))
                End Select
            Case &H6A, &H6C, &H37, &H3F ' DECIMAL/NUMERIC: max length, precision, scale; value: sign, magnitude
                ' The DECIMAL/NUMERIC max length and precision are read and dropped, and only
                ' scale shapes the value. SQL Server checks the value against the declared
                ' precision.
                B() : B()
                Dim scale = B(), len = B()
                If len = 0 Then Return Nothing
                Dim positive = B() = 1
                Dim mag(15) As Byte
                Array.Copy(Bytes(len - 1), mag, len - 1)
                Return New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), Not positive, CByte(scale))
            Case &H28 ' DATE: days since 0001-01-01
                If B() = 0 Then Return Nothing
                Return New Date(1, 1, 1).AddDays(Days3())
            Case &H29, &H2A, &H2B ' TIME, DATETIME2, DATETIMEOFFSET: scale; value: time [, date [, offset]]
                Dim scale = B(), len = B()
                If len = 0 Then Return Nothing
                Dim tb(7) As Byte
                Dim timeLen = len - If(t = &H29, 0, If(t = &H2A, 3, 5))
                Array.Copy(Bytes(timeLen), tb, timeLen)
                Dim ticks = BitConverter.ToInt64(tb, 0) * CLng(Math.Pow(10, 7 - scale))
                If t = &H29 Then Return New TimeSpan(ticks)
                Dim d = New Date(1, 1, 1).AddDays(Days3()).AddTicks(ticks)
                If t = &H2B Then d = d.AddMinutes(BitConverter.ToInt16(Bytes(2), 0))
                Return d
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' (N)VARCHAR, (N)CHAR [+ collation], (VAR)BINARY; PLP when max
                Dim max = U16()
                Dim enc = If(t = &HA5 OrElse t = &HAD, Nothing, TextEncoding(t, Bytes(5)))
                Dim data As Byte()
                If max = &HFFFF Then
                    data = Plp()
                Else
                    Dim len = U16()
                    data = If(len = &HFFFF, Nothing, Bytes(len))
                End If
                If data Is Nothing Then Return Nothing
                Return If(enc Is Nothing, CObj(data), enc.GetString(data))
            Case &H63, &H23, &H22 ' NTEXT, TEXT [+ collation], IMAGE
                I32()
                Dim enc = If(t = &H22, Nothing, TextEncoding(t, Bytes(5)))
                Dim len = I32()
                If len = -1 Then Return Nothing
                Dim data = Bytes(len)
                Return If(enc Is Nothing, CObj(data), enc.GetString(data))
        End Select
        ' Any other TYPE_INFO byte, such as xml or sql_variant, ends the request with this
        ' TdsError. SQL Server accepts parameters of those types.
        Throw New TdsError(8009, "The stand-in does not read parameters of TDS type 0x" & t.ToString("X2") & ".")
    End Function

    Private Function Days3() As Integer
        Return B() Or (B() << 8) Or (B() << 16)
    End Function

    Private Function Money(len As Integer) As Decimal
        If len = 4 Then Return I32() / 10000D
        Dim hi As Long = I32()
        Dim lo As Long = CUInt(I32() And &HFFFFFFFFL)
        Return ((hi << 32) Or lo) / 10000D
    End Function

    Private Function DateTimeValue(len As Integer) As Date
        If len = 4 Then Return New Date(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
        Dim days = I32(), ticks300 = I32()
        Return New Date(1900, 1, 1).AddDays(days).AddTicks(CLng(Math.Round(ticks300 * (TimeSpan.TicksPerSecond / 300.0))))
    End Function

    Private Function Plp() As Byte()
        If I64() = -1 Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(Bytes(n), 0, n)
        Loop
    End Function

    ''' <summary>UTF-16 for N types; else the code page of the collation's locale (1251 for Cyrillic).</summary>
    Private Shared Function TextEncoding(t As Integer, collation As Byte()) As Encoding
        If t = &HE7 OrElse t = &HEF OrElse t = &H63 Then Return Encoding.Unicode
        ' Only the LCID picks the code page; the sort id in collation(4) is ignored, and an
        ' unknown LCID falls back to 1252. SQL Server takes the code page of a SQL collation from
        ' its sort id.
        Dim lcid = collation(0) Or (CInt(collation(1)) << 8) Or ((collation(2) And &HF) << 16)
        Try
            Return Encoding.GetEncoding(CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(1252)
        End Try
    End Function
End Class
