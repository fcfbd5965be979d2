''' <summary>
''' Formats dates and decimals as text, either as SQL Server CONVERT expressions to splice into
''' query strings or as display strings. All three date formatters pad month and day the same way
''' and keep only the date part, dropping any time.
''' </summary>
Module convert

    '------------------------------------------------------------------------------
    Public Function FmtSmallDatetime(ByRef dDate As System.DateTime) As String
        Dim strYYYY, strMM, strDD As String

        strYYYY = dDate.Year.ToString
        ' Month and day are zero-padded by hand, so month 3 becomes 03 while 12 stays 12; the year
        ' is not padded.
        strMM = IIf(dDate.Month < 10, "0", "") & dDate.Month.ToString
        strDD = IIf(dDate.Day < 10, "0", "") & dDate.Day.ToString
        FmtSmallDatetime = "CONVERT(smalldatetime, '" & strYYYY & "-" & strMM & "-" & strDD & "')"
    End Function
    '------------------------------------------------------------------------------
    Public Function FmtDatetime(ByRef dDate As System.DateTime) As String
        Dim strYYYY, strMM, strDD As String

        strYYYY = dDate.Year.ToString
        strMM = IIf(dDate.Month < 10, "0", "") & dDate.Month.ToString
        strDD = IIf(dDate.Day < 10, "0", "") & dDate.Day.ToString
        FmtDatetime = "CONVERT(datetime, '" & strYYYY & "-" & strMM & "-" & strDD & "')"
    End Function

    '------------------------------------------------------------------------------
    Public Function FmtOKURS(ByVal OKURS As Decimal) As String
        ' Invariant culture keeps a period as the decimal separator whatever the machine locale,
        ' so 1.5 yields CONVERT(decimal(10,4),1.5).
        FmtOKURS = "CONVERT(decimal(10,4)," & OKURS.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
    End Function
    '------------------------------------------------------------------------------
    Public Function FmtOKURSToString(ByVal OKURS As String) As String
        ' CDec parses with the current culture; the pattern always prints four decimals and omits
        ' a zero integer part, so 0.5 gives .5000.
        FmtOKURSToString = Format(CDec(OKURS), "######.###0")
    End Function

    '------------------------------------------------------------------------------
    Public Function FmtDateToString(ByVal dDate As System.DateTime) As String
        Dim strYYYY, strMM, strDD As String

        strYYYY = dDate.Year.ToString
        strMM = IIf(dDate.Month < 10, "0", "") & dDate.Month.ToString
        strDD = IIf(dDate.Day < 10, "0", "") & dDate.Day.ToString
        FmtDateToString = strYYYY & "-" & strMM & "-" & strDD
    End Function

    '------------------------------------------------------------------------------
    Public Function FmtSumToStr(ByVal strSum As String) As String
        Dim decSum As Decimal

        ' Blank input or a lone decimal symbol counts as zero instead of failing in CDec; other
        ' unparsable text still throws.
        If Len(Trim(strSum)) = 0 Or Trim(strSum) = Common.strDecimalSymbol Then
            decSum = CDec(0)
        Else
            decSum = CDec(strSum)
        End If

        ' N2 rounds to two decimals with thousands grouping in the current culture.
        FmtSumToStr = decSum.ToString("N2")
    End Function

End Module
