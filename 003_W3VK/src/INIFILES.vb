' Wraps Windows profile calls to read and write string values by section and key, in either the
' default profile or a named file, and fetches the system and Windows directory paths. Each reader
' passes a fixed-size buffer and trims the result to the characters actually filled.
Option Strict Off
Option Explicit On
Module INIFILES

    Public Function GetIni(ByVal AppName As String, ByVal KeyWord As String) As String
        Dim ResultStr As String
        Dim ReturnCode As Integer
        Dim DefaultStr As String
        DefaultStr = ""
        ' Fills a 255-space buffer; the returned count cuts off the padding, so a missing key
        ' gives the empty default and count 0, returning "".
        ResultStr = Space(255)
        ReturnCode = GetProfileString(AppName, KeyWord, DefaultStr, ResultStr, Len(ResultStr))
        Return Left(ResultStr, ReturnCode)
    End Function

    Public Function GetPrivateIni(ByVal AppName As String, ByVal KeyWord As String, ByVal FileName As String) As String
        Dim ResultStr As New System.Text.StringBuilder(255)
        Dim DefaultStr As String
        DefaultStr = ""
        ' The returned count is ignored here, so Trim removes leftover whitespace instead.
        GetPrivateProfileString(AppName, KeyWord, DefaultStr, ResultStr, ResultStr.Capacity, FileName)
        Return Trim(ResultStr.ToString)
    End Function

    Public Sub SetIni(ByVal AppName As String, ByVal KeyWord As String, ByVal KeyVal As String)
        WriteProfileString(AppName, KeyWord, KeyVal)
    End Sub

    Public Sub SetPrivateIni(ByVal AppName As String, ByVal KeyWord As String, ByVal KeyVal As String, ByVal FileName As String)
        WritePrivateProfileString(AppName, KeyWord, KeyVal, FileName)
    End Sub

    Public Function SystemDirectory() As String
        Dim ResultStr As String
        Dim ReturnCode As Integer
        ResultStr = ""
        ' Pads a 145-character buffer; the returned length keeps only the path.
        ResultStr = ResultStr.PadRight(145)
        ReturnCode = GetSystemDirectory(ResultStr, Len(ResultStr))
        Return Left(ResultStr, ReturnCode)
    End Function

    Public Function WindowsDirectory() As String
        Dim ResultStr As String
        Dim ReturnCode As Integer
        ResultStr = ""
        ResultStr = ResultStr.PadRight(145)
        ReturnCode = GetWindowsDirectory(ResultStr, Len(ResultStr))
        Return Left(ResultStr, ReturnCode)
    End Function
End Module
