' SQL Server stand-in (a development stand-in, not part of the product; see README.md).
' Listens on 127.0.0.1:SQL_PORT (default 1433), speaks the server side of TDS 7.4 (Microsoft's MS-TDS specification)
' to Mono's System.Data.SqlClient and hands every call on to MariaDB through MySqlConnector, logged in with the
' caller's own user, password and database. It holds no product logic: SQL batches "EXECUTE NAME @A = value, ...",
' sp_executesql with such a text, and procedure RPCs all become CALL NAME(...) of the same-named MariaDB procedure,
' whose parameters are bound by name (@X -> p_X); result sets, output parameters and errors go back as TDS tokens.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports MySqlConnector

Module Program
    Sub Main()
        Text.Encoding.RegisterProvider(Text.CodePagesEncodingProvider.Instance)
        Dim port = CInt(If(Environment.GetEnvironmentVariable("SQL_PORT"), "1433"))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim s As New Session(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module

''' <summary>One client connection (one thread): TDS packets in and out, and its own MariaDB connection.</summary>
Partial Class Session
    ' Cyrillic_General_CI_AS: LCID 0x0419, ignore case/kana/width, sort id 0 (code page 1251 for char/varchar)
    Friend Shared ReadOnly Collation As Byte() = {&H19, &H4, &HD0, 0, 0}
    Private ReadOnly client As TcpClient
    Private stream As NetworkStream
    Private db As MySqlConnection
    Private packetSize As Integer = 4096

    Sub New(c As TcpClient)
        client = c
    End Sub

    Sub Run()
        Try
            stream = client.GetStream()
            Do
                Dim type, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                Dim w As New TdsWriter()
                ' status 0x08/0x10: the client's pool reuses this connection; acknowledge the reset
                If (status And &H18) <> 0 Then w.EnvChange(18, New Byte() {}, New Byte() {})
                Select Case type
                    Case &H12 : Prelogin(w)
                    Case &H10
                        If Not Login(msg, w) Then Send(w) : Exit Do
                    Case &H1 : Batch(msg, w)
                    Case &H3 : Rpc(msg, w)
                    Case &H6 : w.Done(&HFD, &H20, 0) ' ATTENTION: acknowledged (each request is answered in full)
                    Case Else
                        Console.WriteLine("unsupported TDS message type " & type)
                        Exit Do
                End Select
                Send(w)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Console.WriteLine("connection ended: " & ex.ToString())
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads one message (its packets up to end-of-message); Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Dim first = True
        Do
            If Not ReadFull(header) Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim data(((CInt(header(2)) << 8) Or header(3)) - 9) As Byte
            If Not ReadFull(data) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFull(buf As Byte()) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = stream.Read(buf, got, buf.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends the tokens as a tabular-result message, split into packets of the agreed size.</summary>
    Private Sub Send(w As TdsWriter)
        Dim data = w.ToArray()
        Dim pos = 0, id = 1, last = False
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = 4
            pkt(1) = CByte(If(last, 1, 0))
            pkt(2) = CByte((n + 8) >> 8)
            pkt(3) = CByte((n + 8) And &HFF)
            pkt(6) = CByte(id And &HFF)
            Array.Copy(data, pos, pkt, 8, n)
            stream.Write(pkt, 0, pkt.Length)
            pos += n
            id += 1
        Loop Until last
    End Sub

    ''' <summary>PRELOGIN answer: version, encryption not supported, no instance, no MARS.</summary>
    Private Sub Prelogin(w As TdsWriter)
        Dim opts = New Byte()() {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.B(i) : w.BE16(offset) : w.BE16(opts(i).Length)
            offset += opts(i).Length
        Next
        w.B(&HFF)
        For Each o In opts
            w.Raw(o)
        Next
    End Sub

    ''' <summary>LOGIN7: opens the MariaDB connection with the caller's user, password and database.</summary>
    Private Function Login(m As Byte(), w As TdsWriter) As Boolean
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)))
        Dim user = LoginText(m, 40), database = LoginText(m, 68)
        Dim ib = BitConverter.ToUInt16(m, 44), cch = BitConverter.ToUInt16(m, 46)
        Dim pw(cch * 2 - 1) As Byte
        For i = 0 To pw.Length - 1
            Dim b As Integer = m(ib + i) Xor &HA5
            pw(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next
        Dim cs As New MySqlConnectionStringBuilder With {
            .Server = "127.0.0.1", .Port = 3306, .UserID = user, .Password = Text.Encoding.Unicode.GetString(pw),
            .Database = database, .CharacterSet = "utf8mb4", .AllowUserVariables = True, .TreatTinyAsBoolean = False,
            .ConvertZeroDateTime = True, .GuidFormat = MySqlGuidFormat.None, .Pooling = False}
        Try
            db = New MySqlConnection(cs.ConnectionString)
            db.Open()
        Catch ex As MySqlException
            Console.WriteLine("login failed for " & user & ": " & ex.Message)
            w.Error(18456, 14, "Login failed for user '" & user & "'. " & ex.Message)
            w.Done(&HFD, 2, 0)
            Return False
        End Try
        w.EnvChange(1, database, "master")
        w.EnvChange(7, Collation, New Byte() {})
        w.EnvChange(4, packetSize.ToString(), "4096")
        Dim ack As New TdsWriter()
        ack.B(1) : ack.Raw(New Byte() {&H74, 0, 0, 4}) : ack.BVarChar("Microsoft SQL Server") : ack.Raw(New Byte() {15, 0, 7, 208})
        w.B(&HAD) : w.U16(ack.Length) : w.Raw(ack.ToArray())
        w.Done(&HFD, 0, 0)
        Return True
    End Function

    Private Shared Function LoginText(m As Byte(), at As Integer) As String
        Return Text.Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
    End Function
End Class
