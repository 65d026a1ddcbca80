''' <summary>
''' Converts between Date values and fixed-position text forms (yyyyMMdd, dd-MM-yy hh:mm:ss,
''' hh:mm:ss) and renders a quoted SQL-style date literal. The parsing functions cut characters out
''' by position and convert them with CInt, so malformed input throws instead of returning a
''' default.
''' </summary>
Public Module DateFormatter
    Public Function GetMonthDifference(ByVal StartDate As Date, ByVal EndDate As Date) As Integer
        Dim ActualDate As Date = Nothing
        Dim DateDifference As TimeSpan
        If EndDate > StartDate Then
            DateDifference = EndDate.Subtract(StartDate)
        Else
            DateDifference = StartDate.Subtract(EndDate)
        End If
        ' Adding the absolute span to the zero date (January of year 1) turns it into calendar
        ' fields. For example, 74 days lands in March of year 1, which gives (1-1)*12 + (3-1) = 2
        ' months; argument order doesn't matter.
        ActualDate = ActualDate.Add(DateDifference)
        Dim YearSpan As Integer = ActualDate.Year - 1
        Dim MonthSpan As Integer = ActualDate.Month - 1
        MonthSpan = MonthSpan + (YearSpan * 12)
        Return MonthSpan
    End Function
    Public Function ParseDate(ByVal val As DateTime) As String
        ' The value is cut to its date first, so the time part always prints as 00:00:00.000.
        val = val.Date
        Return "'" & val.Year & "-" & Format(val.Month, "00") & "-" & Format(val.Day, "00") & " " & AddZero(Hour(val)) & ":" & AddZero(Minute(val)) & ":" & AddZero(Second(val)) & "." & AddZero(val.Millisecond, 3) & "'"
    End Function
    Private Function AddZero(ByVal str As String, Optional ByVal DestLength As Integer = 2) As String
        Return str.PadLeft(DestLength, "0")
    End Function
    ''' <summary>
    ''' Characters 1-4 are the year, 5-6 the month and the last two the day, so the input must be
    ''' exactly eight characters long.
    ''' </summary>
    Public Function ConvertDateStringToDate(ByVal YYYYMMDD As String) As DateTime
        Return New DateTime(CInt(Left(YYYYMMDD, 4)), CInt(Mid(YYYYMMDD, 5, 2)), CInt(Right(YYYYMMDD, 2)))
    End Function
    Public Function ConvertDateTimeStringDD_MM_YY_H24_mm_SSToDate(ByVal DD_MM_YY_h24_mm_SS As String) As DateTime
        Return New DateTime(CInt(Mid(DD_MM_YY_h24_mm_SS, 7, 2)) + 2000, CInt(Mid(DD_MM_YY_h24_mm_SS, 4, 2)), CInt(Left(DD_MM_YY_h24_mm_SS, 2)), _
                            CInt(Mid(DD_MM_YY_h24_mm_SS, 10, 2)), CInt(Mid(DD_MM_YY_h24_mm_SS, 13, 2)), CInt(Mid(DD_MM_YY_h24_mm_SS, 16, 2)))
    End Function
    Public Function ConvertTimeStringH24_mm_SSToSec(ByVal H24_mm_SS As String) As Integer
        ' For example, "01:02:03" gives 3600 + 120 + 3 = 3723.
        Return CInt(Left(H24_mm_SS, 2)) * 3600 + CInt(CDbl(Mid(H24_mm_SS, 4, 2)) * 60) + (CInt(Right(H24_mm_SS, 2)))
    End Function
    Public Function ConvertDateToString(ByVal dateVal As DateTime) As String
        Return dateVal.Year & Format(dateVal.Month, "00") & Format(dateVal.Day, "00")
    End Function
End Module
