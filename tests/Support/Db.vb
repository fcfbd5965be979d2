' Test helper: runs SQL against the project's MariaDB database with the mysql client (settings from run.sh's environment).
Imports System.Diagnostics

Public Module Db
    ''' <summary>Runs the statements and returns the rows of the last result, tab-separated, one line a row.</summary>
    Public Function Sql(ByVal statements As String) As String
        Dim psi As New ProcessStartInfo("mysql", String.Format("-N -B -h127.0.0.1 -u{0} -p{1} {2}",
            Environment.GetEnvironmentVariable("DB_USER"), Environment.GetEnvironmentVariable("DB_PASSWORD"),
            Environment.GetEnvironmentVariable("DB_NAME")))
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.StandardOutputEncoding = System.Text.Encoding.UTF8
        Using p As Process = Process.Start(psi)
            Dim input As New IO.StreamWriter(p.StandardInput.BaseStream, New System.Text.UTF8Encoding(False))
            input.Write("SET NAMES utf8mb4;" & vbLf & statements)
            input.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            Dim errors As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("mysql: " & errors)
            Return output.TrimEnd(ControlChars.Lf)
        End Using
    End Function

    ''' <summary>A number no other test run has taken, for unique names and ids.</summary>
    Public Function NewId() As Integer
        Static last As Integer = CInt(DateTime.Now.Ticks Mod 100000000L) \ 10
        last += 1
        Return last
    End Function

    ''' <summary>Runs the header's INSERT, then the line INSERT once a line ({0}: the line's values, @id: the header's new id); answers the id.</summary>
    Public Function NewRows(ByVal header As String, ByVal lineInsert As String, ByVal ParamArray lines() As String) As String
        Dim statements As String = header & "; SET @id = LAST_INSERT_ID();"
        For Each line In lines
            statements &= String.Format(lineInsert, line) & ";"
        Next
        Return Sql(statements & "SELECT @id;")
    End Function

    ''' <summary>Inserts a fresh bank, a client of it and its web user (valid today, not blocked).</summary>
    Public Function NewWebUser() As WebUser
        Dim u As New WebUser With {.BankId = NewId(), .ResidentId = NewId(), .Name = "u" & NewId(), .Password = "pw" & NewId()}
        Sql(String.Format("INSERT INTO BANKS (BANK_ID, NAMEB) VALUES ({0}, 'Банк {0}');" &
            "INSERT INTO RESIDENTS (BANK_ID, RESIDENT_ID, NAMER, INN, OGRN) VALUES ({0}, {1}, 'Клиент {1}', '77{1}', '10277{1}');" &
            "INSERT INTO W3_USERS (BANK_ID, RESIDENT_ID, W3_USER_ID, W3_USER_PW, D_BEG, D_END) " &
            "VALUES ({0}, {1}, '{2}', '{3}', CURDATE() - INTERVAL 1 DAY, CURDATE() + INTERVAL 1 YEAR);",
            u.BankId, u.ResidentId, u.Name, u.Password))
        Return u
    End Function
End Module

''' <summary>A web user made by Db.NewWebUser: sign-in name and password, and its bank and client.</summary>
Public Class WebUser
    Public Name As String
    Public Password As String
    Public BankId As Integer
    Public ResidentId As Integer
End Class
