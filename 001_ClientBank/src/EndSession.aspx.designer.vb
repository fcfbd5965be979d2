Option Strict On
Option Explicit On

Partial Public Class EndSession
End Class
