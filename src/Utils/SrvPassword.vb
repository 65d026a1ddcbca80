Imports System.Text
Imports System.Security.Cryptography

Namespace Utils
''' <summary>
''' Builds random passwords one character at a time from a cryptographic random source.
''' </summary>
Public Class SrvPassword
    ''' <summary>
    ''' The result ranges from MinValue to MaxValue - 1; equal bounds return MinValue.
    ''' </summary>
    Private Shared Function NextRandom(ByVal Rng As RandomNumberGenerator, ByVal MinValue As Integer, ByVal MaxValue As Integer) As Integer
        If MaxValue <= MinValue Then Return MinValue
        Dim bytes(3) As Byte
        Rng.GetBytes(bytes)
        Return MinValue + CInt(BitConverter.ToUInt32(bytes, 0) Mod CUInt(MaxValue - MinValue))
    End Function
    Private Shared Function GetRandParam(ByVal Rand As RandomNumberGenerator) As Integer()
        Dim tbl(1) As Integer
        ' Draws a number from 1 to 99 and picks a code-point range from it. 1-5 and 96-99 give
        ' '!', 6-45 and 46-85 give the upper- and lower-case letter ranges, and 86-90 and 91-95
        ' give narrower letter ranges.
        Dim Intgen As Integer = NextRandom(Rand, 1, 100)

        If (Intgen >= 1 AndAlso Intgen <= 5) Then
            tbl(0) = 33
            tbl(1) = 33
        ElseIf (Intgen >= 6 AndAlso Intgen <= 45) Then
            tbl(0) = 65
            tbl(1) = 90
        ElseIf (Intgen >= 46 AndAlso Intgen <= 85) Then
            tbl(0) = 97
            tbl(1) = 122
        ElseIf (Intgen >= 86 AndAlso Intgen <= 90) Then
            tbl(0) = 65
            tbl(1) = 70
        ElseIf (Intgen >= 91 AndAlso Intgen <= 95) Then
            tbl(0) = 97
            tbl(1) = 105
        ElseIf (Intgen >= 96 AndAlso Intgen <= 100) Then
            tbl(0) = 33
            tbl(1) = 33
        End If
        Return tbl
    End Function
    Public Shared Function GenerateNewPassword(ByVal length As Integer) As String
        Dim Gen As RandomNumberGenerator = RandomNumberGenerator.Create()
        Dim password As String
        ' The array has length + 1 slots. The last slot stays Nothing, which adds nothing when
        ' concatenated, so a non-negative length yields exactly that many characters.
        Dim passwordTbl(length) As String
        Dim i As Integer

        For i = 0 To length - 1 Step 1
            ' A fresh range is chosen for every character, so character kinds mix freely.
            Dim CharTbl() = GetRandParam(Gen)
            passwordTbl(i) = ChrW(NextRandom(Gen, CharTbl(0), CharTbl(1)))
        Next
        password = String.Empty
        Dim unicode As String
        For Each unicode In passwordTbl
            password = password + unicode
        Next

        Return password
    End Function
End Class
End Namespace
