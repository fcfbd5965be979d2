Option Explicit On

Imports System.Collections.Generic
Imports System.IO
Imports System.Text

''' <summary>
''' Stand-in (not product code) for the six kernel32 functions that INIFILES.vb declared: Mono has
''' no kernel32 and cannot marshal ByRef String. Same names and parameters; the profile functions
''' read and write real INI files (UTF-8), win.ini and the Windows directory live in the folder
''' named by the environment variable WINDIR. Backslashes in file names are taken as separators.
''' </summary>
Module kernel32

    Private Function IniPath(ByVal FileName As String) As String
        If Path.DirectorySeparatorChar <> "\"c Then FileName = FileName.Replace("\"c, Path.DirectorySeparatorChar)
        Return FileName
    End Function

    Private Function ReadValue(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal DefaultStr As String) As String
        Dim inSection As Boolean = False
        If Not File.Exists(IniPath(FileName)) Then Return DefaultStr
        For Each line As String In File.ReadAllLines(IniPath(FileName), Encoding.UTF8)
            Dim t As String = line.Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                Return t.Substring(t.IndexOf("="c) + 1).Trim()
            End If
        Next
        Return DefaultStr
    End Function

    Private Function WriteValue(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Value As String) As Integer
        Dim lines As New List(Of String)
        If File.Exists(IniPath(FileName)) Then lines.AddRange(File.ReadAllLines(IniPath(FileName), Encoding.UTF8))
        Dim sectionAt As Integer = -1, insertAt As Integer = -1
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                If sectionAt >= 0 Then Exit For
                If String.Equals(t.Substring(1, t.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase) Then sectionAt = i : insertAt = i + 1
            ElseIf sectionAt >= 0 Then
                If t.Length > 0 Then insertAt = i + 1
                If t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    lines(i) = Key & "=" & Value
                    File.WriteAllLines(IniPath(FileName), lines.ToArray(), New UTF8Encoding(False))
                    Return 1
                End If
            End If
        Next
        If sectionAt < 0 Then lines.Add("[" & Section & "]") : insertAt = lines.Count
        lines.Insert(insertAt, Key & "=" & Value)
        File.WriteAllLines(IniPath(FileName), lines.ToArray(), New UTF8Encoding(False))
        Return 1
    End Function

    Public Function GetProfileString(ByRef lpAppName As String, ByRef lpKeyName As String, ByRef lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Long) As Integer
        Dim s As String = ReadValue(GetWindowsDir() & "\win.ini", lpAppName, lpKeyName, lpDefault)
        If s.Length > nSize - 1 Then s = s.Substring(0, CInt(nSize) - 1)
        lpReturnedString = s
        Return s.Length
    End Function

    ''' <summary>
    ''' The file name is used as given, relative to the current directory. Windows looks for a name
    ''' without a full path in the Windows directory.
    ''' </summary>
    Public Function GetPrivateProfileString(ByRef lpApplicationName As String, ByRef lpKeyName As String, ByRef lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByRef lpFileName As String) As Integer
        Dim s As String = ReadValue(lpFileName, lpApplicationName, lpKeyName, lpDefault)
        If s.Length > nSize - 1 Then s = s.Substring(0, nSize - 1)
        lpReturnedString.Length = 0
        lpReturnedString.Append(s)
        Return s.Length
    End Function

    Private Function GetWindowsDir() As String
        Return Environment.GetEnvironmentVariable("WINDIR") & ""
    End Function

    ''' <summary>
    ''' nSize is ignored here and the full length is always returned. Windows returns the size
    ''' needed when the buffer is too small.
    ''' </summary>
    Public Function GetSystemDirectory(ByRef lpBuffer As String, ByVal nSize As Long) As Integer
        lpBuffer = GetWindowsDir() & "\system32"
        Return lpBuffer.Length
    End Function

    Public Function GetWindowsDirectory(ByRef lpBuffer As String, ByVal nSize As Long) As Integer
        lpBuffer = GetWindowsDir()
        Return lpBuffer.Length
    End Function

    Public Function WriteProfileString(ByRef lpszSection As String, ByRef lpszKeyName As String, ByRef lpszString As String) As Integer
        Return WriteValue(GetWindowsDir() & "\win.ini", lpszSection, lpszKeyName, lpszString)
    End Function

    ''' <summary>
    ''' Nothing as lpString is written as an empty value here. Windows deletes the key instead.
    ''' </summary>
    Public Function WritePrivateProfileString(ByRef lpApplicationName As String, ByRef lpKeyName As String, ByRef lpString As String, ByRef lpFileName As String) As Integer
        Return WriteValue(lpFileName, lpApplicationName, lpKeyName, lpString)
    End Function

End Module
