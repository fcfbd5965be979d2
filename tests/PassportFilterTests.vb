' The passport filter (PS.aspx) takes dates typed as ddMMyy and refuses anything else before it queries.
Public Class PassportFilterTests
    <Fact>
    Public Sub CheckDate_accepts_only_real_six_digit_dates()
        Dim page As New ClientBank.PS()
        Assert.True(page.CheckDate(New With {.text = "150324"}))
        Assert.False(page.CheckDate(New With {.text = "310224"}))
        Assert.False(page.CheckDate(New With {.text = "15.03.24"}))
    End Sub
End Class
