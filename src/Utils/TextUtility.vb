Namespace Utils
    ''' <summary>
    ''' Both functions keep characters from a fixed ASCII set and drop everything else, so "Ab-1 é"
    ''' becomes "Ab1".
    ''' </summary>
    Public Module TextUtility
        ''' <summary>
        ''' Trim all string to alphanumeric case only 
        ''' </summary>
        ''' <param name="StringVal"> String Value</param>
        ''' <returns>Trimmed Alphanumeric</returns>
        Public Function TrimToAlphaNumeric(ByVal StringVal As String) As String
            Dim c() As Char = StringVal

            Dim returnvalue As String = String.Empty
            ' Builds the result one kept character at a time; an empty input gives an empty
            ' string.
            For i As Integer = 0 To c.Length - 1
                If (ValidChar(c.GetValue(i))) Then
                    returnvalue = returnvalue & c.GetValue(i)
                End If
            Next
            Return returnvalue
        End Function
        ''' <summary>
        ''' Trim all string to alphanumeric case only 
        ''' </summary>
        ''' <param name="StringVal"> String Value  with Space</param>
        ''' <returns>Trimmed Alphanumeric</returns>
        Public Function TrimToAlphaNumericWithSpace(ByVal StringVal As String) As String
            Dim c() As Char = StringVal

            Dim returnvalue As String = String.Empty
            For i As Integer = 0 To c.Length - 1
                If (ValidCharForText(c.GetValue(i))) Then
                    returnvalue = returnvalue & c.GetValue(i)
                End If

            Next
            Return returnvalue
        End Function

        Private Function ValidChar(ByVal val As Char) As Boolean

            ' Asc gives the character's code in the current code page. Accented letters fall
            ' outside 48-57, 65-90 and 97-122 and are rejected.
            Dim letter As Integer = Asc(val)

            ' check if this is a number 
            If (letter >= 48 And letter <= 57) Then
                Return True
            ElseIf (letter >= 65 And letter <= 90) Then ' is this a uppercase letter?
                Return True
            ElseIf (letter >= 97 And letter <= 122) Then  ' is this a lowercase letter? 
                Return True
            End If

            Return False
        End Function
        Private Function ValidCharForText(ByVal val As Char) As Boolean

            Dim letter As Integer = Asc(val)

            ' check if this is a number 
            If (letter >= 48 And letter <= 57) Then
                Return True
            ElseIf (letter >= 65 And letter <= 90) Then ' is this a uppercase letter?
                Return True
            ElseIf (letter >= 97 And letter <= 122) Then  ' is this a lowercase letter? 
                Return True
            ElseIf letter = 32 Then
                Return True
            ElseIf letter = 46 Then 'add period to make sure that we can create a string like xyz.abc
                Return True
            End If

            Return False
        End Function

    End Module
End Namespace
