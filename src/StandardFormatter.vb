''' <summary>
''' Formats dates and decimal amounts for display. Every language code, known or not, yields the
''' same dd MMMM, yyyy pattern, with month names taken from the current culture. Amounts get group
''' separators and a fixed count of 0 to 4 decimals.
''' </summary>
Public Module StandardFormatter
    Public Function GetDateString(ByVal dt As System.DateTime, ByVal LanguageCode As String) As String
        Select Case LanguageCode
            Case "ENG"
                Return Format(dt, "dd MMMM, yyyy")

            Case "JPN"
                Return Format(dt, "dd MMMM, yyyy")

            Case "FRE"
                Return Format(dt, "dd MMMM, yyyy")

            Case "CHS"
                Return Format(dt, "dd MMMM, yyyy")

            Case "CHT"
                Return Format(dt, "dd MMMM, yyyy")

            Case "DUT"
                Return Format(dt, "dd MMMM, yyyy")

            Case "THA"
                Return Format(dt, "dd MMMM, yyyy")

            Case Else
                Return Format(dt, "dd MMMM, yyyy")
        End Select
    End Function
    Public Function GetAmountString(ByVal amount As Decimal, ByVal decimalPoint As Byte) As String
        ' For example, 1234.5 with 2 decimals gives 1,234.50 in a culture that groups with commas;
        ' 5 or more decimals falls back to ToString, giving 1234.5.
        Select Case decimalPoint
            Case 0
                Return Format(amount, "#,##0")
            Case 1
                Return Format(amount, "#,##0.0")
            Case 2
                Return Format(amount, "#,##0.00")
            Case 3
                Return Format(amount, "#,##0.000")
            Case 4
                Return Format(amount, "#,##0.0000")
            Case Else
                Return amount.ToString
        End Select
    End Function
End Module
