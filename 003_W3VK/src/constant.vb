''' <summary>
''' Shared constants: role codes, a CR+LF line break, window-state codes from -1 (nothing) through 3
''' (hide), and a three-ampersand marker string.
''' </summary>
Module constant

    Public Const gRoleADMIN As String = "ADMIN"
    Public Const gRoleAUTOR As String = "AUTOR"
    Public Const gRoleUSER As String = "USER"
    Public Const gRoleWEB As String = "WEB"
    Public Const gCRLF As String = Chr(13) + Chr(10)

    Public Const gWinStateNothing As Integer = -1
    Public Const gWinStateNormal As Integer = 0
    Public Const gWinStateMin As Integer = 1
    Public Const gWinStateMax As Integer = 2
    Public Const gWinStateHide As Integer = 3

    Public Const gLenStr As String = "&&&"

End Module
