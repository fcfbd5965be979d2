' Test helper: what the desktop programs (002 W3ADMIN, 003 W3VK) start from in a test: a Windows directory with BCCAS.INI,
' a bank with two clients, and the program itself started on the virtual display and driven with xdotool.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Threading

Public Module Desktop
    ''' <summary>Makes the test's own Windows directory with a BCCAS.INI that leads to the project database through the SQL
    ''' Server stand-in, and sets WINDIR to it.</summary>
    Public Sub UseWindir(ByVal windir As String)
        Directory.CreateDirectory(windir)
        File.WriteAllText(Path.Combine(windir, "BCCAS.INI"), String.Format("[CONNECTION]{0}SQLServerName=127.0.0.1,{1}{0}DataBaseName={2}{0}UserTmp_ID={3}{0}UserTmp_PW={4}{0}",
            vbCrLf, Env("SQL_PORT"), Env("DB_NAME"), Env("DB_USER"), Env("DB_PASSWORD")))
        Environment.SetEnvironmentVariable("WINDIR", windir)
    End Sub

    Private Function Env(ByVal name As String) As String
        Return Environment.GetEnvironmentVariable(name)
    End Function

    ''' <summary>Inserts a bank (registration number "R" and its id) with two clients: 1 "ООО Альфа" and 2 "ЗАО Бета" (and the id).</summary>
    Public Sub NewBank(ByVal bank As Integer)
        Db.Sql(String.Format("INSERT INTO BANKS (BANK_ID, NAMEB, REGNB) VALUES ({0}, 'Банк {0}', 'R{0}');" &
            "INSERT INTO RESIDENTS (BANK_ID, RESIDENT_ID, NAMER) VALUES ({0}, 1, 'ООО Альфа {0}'), ({0}, 2, 'ЗАО Бета {0}');", bank))
    End Sub

    ''' <summary>Starts the program as given (its refusals end the process), types the name, Enter and the password into the
    ''' first window it shows (the sign-in form) and presses Enter in each window; answers the titles of the windows it showed.</summary>
    Public Function RunProgram(ByVal psi As ProcessStartInfo, ByVal name As String, ByVal password As String) As List(Of String)
        Dim titles As New List(Of String)
        ' Mono names no process on its windows: the windows already there are not the program's
        Dim handled As New HashSet(Of String)(Toplevels())
        Using p = Process.Start(psi)
            Dim until = DateTime.Now.AddSeconds(40)
            While Not p.HasExited AndAlso DateTime.Now < until
                For Each w In Toplevels()
                    If handled.Contains(w) Then Continue For
                    Dim title = Xdotool("getwindowname " & w)
                    If title = "" Then Continue For
                    handled.Add(w)
                    titles.Add(title)
                    Xdotool("windowfocus --sync " & w)
                    Thread.Sleep(300)
                    If titles.Count = 1 Then Xdotool("type " & name) : Xdotool("key Return") : Xdotool("type " & password)
                    Xdotool("key Return")
                Next
                Thread.Sleep(200)
            End While
            If Not p.HasExited Then p.Kill()
            Assert.True(p.WaitForExit(5000), "the program did not end")
        End Using
        Return titles
    End Function

    ''' <summary>The visible top-level windows of the display.</summary>
    Private Function Toplevels() As String()
        Return Xdotool("search --onlyvisible --maxdepth 1 --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Function Xdotool(ByVal args As String) As String
        Dim psi As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.StandardOutputEncoding = System.Text.Encoding.UTF8
        Using p = Process.Start(psi)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function
End Module
