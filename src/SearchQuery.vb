''' <summary>
''' Accumulates SQL conditions joined by AND, with each add method checking the column and
''' formatting the value as a literal. GetString returns the text with a trailing space. Single
''' quotes in string values are doubled.
''' </summary>
Public Class SearchQuery
    Public ReadOnly Property GetString() As String
        Get
            Return _SearchQueryString + " "
        End Get
    End Property
    Private _SearchQueryString As String
    Public Sub New()
        _SearchQueryString = String.Empty
    End Sub
    Public Sub addLike(ByVal column As String, ByVal Criteria As String)
        If column <> String.Empty And Criteria <> String.Empty Then
            ' For example, O'Neil becomes name LIKE '%O''Neil%'; an empty criterion adds nothing.
            addAND(column + " LIKE '%" + Criteria.Replace("'", "''") + "%'")
        End If
    End Sub
    Public Sub addEqual(ByVal column As String, ByVal Criteria As Integer)
        If column <> String.Empty Then
            addAND(column + " = " + Criteria.ToString)
        End If
    End Sub
    Public Sub addEqual(ByVal column As String, ByVal Criteria As Boolean)
        If column <> String.Empty Then
            addAND(column + " = " + Criteria.ToString)
        End If
    End Sub
    Public Sub addEqual(ByVal column As String, ByVal Criteria As String)
        If column <> String.Empty And Criteria <> String.Empty Then
            addAND(column + " = '" + Criteria.Replace("'", "''") + "'")
        ElseIf column <> String.Empty And Criteria = "" Then
            addAND(column + " = ''")

        End If
    End Sub
    Private Sub addAND(ByVal strTok As String)
        If String.IsNullOrEmpty(_SearchQueryString) Then
            _SearchQueryString = strTok
        Else
            _SearchQueryString = _SearchQueryString + " AND " + strTok
        End If
    End Sub
End Class
