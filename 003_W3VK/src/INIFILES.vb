Option Strict Off
Option Explicit On
''' <summary>
''' Thin wrappers over the kernel32 profile and folder calls; missing keys come back as an empty
''' string rather than Nothing.
''' </summary>
Module INIFILES
    Public Declare Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" (ByRef lpAppName As String, ByRef lpKeyName As String, ByRef lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Long) As Integer
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByRef lpApplicationName As String, ByRef lpKeyName As String, ByRef lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByRef lpFileName As String) As Integer
    Public Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByRef lpBuffer As String, ByVal nSize As Long) As Integer
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByRef lpBuffer As String, ByVal nSize As Long) As Integer
    Public Declare Function WriteProfileString Lib "kernel32" Alias "WriteProfileStringA" (ByRef lpszSection As String, ByRef lpszKeyName As String, ByRef lpszString As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByRef lpApplicationName As String, ByRef lpKeyName As String, ByRef lpString As String, ByRef lpFileName As String) As Integer

    Public Function GetIni(ByVal AppName As String, ByVal KeyWord As String) As String
        Dim ResultStr As String
        Dim ReturnCode As Integer
        Dim DefaultStr As String
        DefaultStr = ""
        ' Fixed 255-space buffer for the API to write into; values longer than this are cut short.
        ResultStr = Space(255)
        ReturnCode = GetProfileString(AppName, KeyWord, DefaultStr, ResultStr, Len(ResultStr))
        ' The API returns the number of characters copied, so Left drops the unused padding; a
        ' missing key yields 0 and thus "".
        Return Left(ResultStr, ReturnCode)
    End Function

    Public Function GetPrivateIni(ByVal AppName As String, ByVal KeyWord As String, ByVal FileName As String) As String
        Dim ResultStr As New System.Text.StringBuilder(255)
        Dim DefaultStr As String
        DefaultStr = ""
        GetPrivateProfileString(AppName, KeyWord, DefaultStr, ResultStr, ResultStr.Capacity, FileName)
        ' The return count is not used here; Trim removes any leading or trailing spaces from the
        ' stored value.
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
        ' 145-character buffer; the returned length tells how much of it holds the path.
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
