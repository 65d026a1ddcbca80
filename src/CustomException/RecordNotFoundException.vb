' An exception whose message lists the key values of a record that was not found, for one to five
' keys. Each constructor builds the text once into _message, and Message returns it in place of
' the base class text.
Namespace CustomException
Public Class RecordNotFoundException
    Inherits System.Exception
    Private _message As String
    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public Sub New(ByVal KeyValue1 As String)
        ' For example, New("A12") gives "Record not found: KeyVal=A12", and New("A12", "3") gives
        ' "…KeyVal=A12,3".
        _message = String.Format("Record not found: KeyVal={0}", KeyValue1)
    End Sub

    Public Sub New(ByVal KeyValue1 As String, ByVal KeyValue2 As String)
        _message = String.Format("Record not found: KeyVal={0},{1}", KeyValue1, KeyValue2)
    End Sub

    Public Sub New(ByVal KeyValue1 As String, ByVal KeyValue2 As String, ByVal KeyValue3 As String)
        _message = String.Format("Record not found: KeyVal={0},{1},{2}", KeyValue1, KeyValue2, KeyValue3)
    End Sub

    Public Sub New(ByVal KeyValue1 As String, ByVal KeyValue2 As String, ByVal KeyValue3 As String, ByVal KeyValue4 As String)
        _message = String.Format("Record not found: KeyVal={0},{1},{2},{3}", KeyValue1, KeyValue2, KeyValue3, KeyValue4)
    End Sub

    Public Sub New(ByVal KeyValue1 As String, ByVal KeyValue2 As String, ByVal KeyValue3 As String, ByVal KeyValue4 As String, ByVal KeyValue5 As String)
        _message = String.Format("Record not found: KeyVal={0},{1},{2},{3},{4}", KeyValue1, KeyValue2, KeyValue3, KeyValue4, KeyValue5)
    End Sub


    Public Overrides Function ToString() As String
        ' Gives the message, a carriage return and then the stack trace, which is empty until the
        ' exception has been thrown.
        Return Me._message & vbCr & Me.StackTrace
    End Function

End Class
End Namespace
