Imports ValbeRel

Public Class FormatterTests
    ''' <summary>
    ''' Day has a time part, so the tests can check that ParseDate drops it and the DD_MM_YY parse
    ''' keeps it.
    ''' </summary>
    Private ReadOnly Day As New DateTime(2026, 12, 15, 13, 45, 10)

    <Fact>
    Public Sub DateStringIsTheSameForEveryLanguageCode()
        For Each code As String In New String() {"ENG", "JPN", "FRE", "CHS", "CHT", "DUT", "THA", "XXX"}
            ' XXX, a code outside the others, must give the same text as the real codes.
            Assert.Equal("15 December, 2026", StandardFormatter.GetDateString(Day, code))
        Next
    End Sub

    <Fact>
    Public Sub AmountStringHasSeparatorsAndTheGivenDecimals()
        ' With 0 decimals, 1,234,567.891 rounds up to 1,234,568.
        Assert.Equal("1,234,568", StandardFormatter.GetAmountString(1234567.891D, 0))
        Assert.Equal("1,234,567.89", StandardFormatter.GetAmountString(1234567.891D, 2))
        Assert.Equal("1,234,567.8910", StandardFormatter.GetAmountString(1234567.891D, 4))
        ' With 5 decimals the value comes back with no group separators and no padding to five
        ' places, unlike with 0, 2 or 4.
        Assert.Equal("1234567.891", StandardFormatter.GetAmountString(1234567.891D, 5))
        Assert.Equal("0", StandardFormatter.GetAmountString(0D, 0))
        Assert.Equal("0.50", StandardFormatter.GetAmountString(0.5D, 2))
    End Sub

    <Fact>
    Public Sub MonthDifferenceCountsWholeMonthsInEitherOrder()
        Assert.Equal(11, DateFormatter.GetMonthDifference(New Date(2026, 1, 15), Day))
        Assert.Equal(11, DateFormatter.GetMonthDifference(Day, New Date(2026, 1, 15)))
        ' 15 January to 14 February is one day short of a month and counts as 0, while 15 January
        ' to 15 December counts as 11.
        Assert.Equal(0, DateFormatter.GetMonthDifference(New Date(2026, 1, 15), New Date(2026, 2, 14)))
    End Sub

    <Fact>
    Public Sub ParseDateGivesAQuotedSqlDateAtMidnight()
        Assert.Equal("'2026-12-15 00:00:00.000'", DateFormatter.ParseDate(Day))
    End Sub

    <Fact>
    Public Sub DateTextConversions()
        Assert.Equal(New Date(2026, 12, 15), DateFormatter.ConvertDateStringToDate("20261215"))
        Assert.Equal("20260105", DateFormatter.ConvertDateToString(New Date(2026, 1, 5)))
        Assert.Equal(Day, DateFormatter.ConvertDateTimeStringDD_MM_YY_H24_mm_SSToDate("15-12-26 13:45:10"))
        Assert.Equal(13 * 3600 + 45 * 60 + 10, DateFormatter.ConvertTimeStringH24_mm_SSToSec("13:45:10"))
    End Sub
End Class
