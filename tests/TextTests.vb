Imports ValbeRel
Imports ValbeRel.CustomException
Imports ValbeRel.Utils

Public Class TextTests
    <Fact>
    Public Sub SearchQueryJoinsCriteriaWithAnd()
        Dim query As New SearchQuery()
        query.addLike("Name", "O'Brien")
        query.addEqual("Id", 7)
        query.addEqual("Active", True)
        query.addEqual("Code", "A'B")
        ' Single quotes in text values are doubled, while numbers and booleans are written bare.
        ' Each criterion ends in a space, so the whole string does too.
        Assert.Equal("Name LIKE '%O''Brien%' AND Id = 7 AND Active = True AND Code = 'A''B' ", query.GetString)
    End Sub

    <Fact>
    Public Sub SearchQuerySkipsEmptyColumnsAndLikesButKeepsAnEmptyEqual()
        Dim query As New SearchQuery()
        query.addLike("Name", "")
        query.addEqual("", 7)
        query.addEqual("", True)
        query.addEqual("", "x")
        ' A criterion with an empty column, or a LIKE with an empty value, adds nothing, which
        ' leaves a lone space. An equal with an empty string value is still added.
        Assert.Equal(" ", query.GetString)
        query.addEqual("Code", "")
        Assert.Equal("Code = '' ", query.GetString)
    End Sub

    <Fact>
    Public Sub RecordNotFoundListsItsKeys()
        Dim ex As RecordNotFoundException = Nothing
        Try
            Throw New RecordNotFoundException("7", "A")
        Catch caught As RecordNotFoundException
            ex = caught
        End Try
        Assert.Equal("Record not found: KeyVal=7,A", ex.Message)
        ' ToString is the message, then a carriage return, then the stack trace.
        Assert.Equal(ex.Message & vbCr & ex.StackTrace, ex.ToString())
        Assert.Contains("RecordNotFoundListsItsKeys", ex.ToString())
        Assert.Equal("Record not found: KeyVal=", New RecordNotFoundException(Nothing).Message)
        Assert.Equal("Record not found: KeyVal=1,2,3,4,5", New RecordNotFoundException("1", "2", "3", "4", "5").Message)
    End Sub

    <Fact>
    Public Sub NewPasswordHasTheLengthAndCharactersOfItsRanges()
        Dim password As String = SrvPassword.GenerateNewPassword(200)
        Assert.Equal(200, password.Length)
        ' Each of the 200 characters must be a letter or "!".
        Assert.Matches("^[!A-Za-z]+$", password)
    End Sub

    <Fact>
    Public Sub TrimKeepsOnlyLettersAndDigits()
        Assert.Equal("Ab1", TextUtility.TrimToAlphaNumeric("Ab-1 é"))
        ' Spaces and dots survive the second trim, while the hyphen, é and the underscore are
        ' dropped. é counts as not alphanumeric in both trims.
        Assert.Equal("Ab1 xyz.abc", TextUtility.TrimToAlphaNumericWithSpace("Ab-1 é_xyz.abc"))
    End Sub
End Class
