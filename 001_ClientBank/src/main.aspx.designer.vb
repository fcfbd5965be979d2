Option Strict On
Option Explicit On

Partial Public Class main
End Class
