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
End Module
