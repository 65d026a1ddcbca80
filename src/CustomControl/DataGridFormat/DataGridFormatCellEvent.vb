' Declares two delegate signatures for cell-formatting events, each taking the sender and its own
' event-argument type.
Namespace CustomControl.DataGridFormat

    Public Delegate Sub FormatCellEventHandler _
        (ByVal sender As Object, _
         ByVal e As DataGridFormatCellEventArgs)

    Public Delegate Sub FormatCellImageEventHandler _
        (ByVal sender As Object, _
         ByVal e As DataGridFormatImageCellEventArgs)

End Namespace
