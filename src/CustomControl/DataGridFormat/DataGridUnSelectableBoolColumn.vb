' A check-box column whose cells are shown but cannot be changed. Paint passes drawing straight to
' DataGridBoolColumn. Edit is overridden with an empty body, so when the grid asks to edit a cell
' nothing happens and the value stays as it is.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Namespace CustomControl.DataGridFormat
Public Class DataGridUnSelectableBoolColumn
    Inherits DataGridBoolColumn

    Public Sub New()
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, _
            ByVal bounds As Rectangle, _
            ByVal source As CurrencyManager, _
            ByVal rowNum As Integer, _
            ByVal backBrush As Brush, _
            ByVal foreBrush As Brush, _
            ByVal alignToRight As Boolean)

        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)

    End Sub

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, _
            ByVal rowNum As Integer, _
            ByVal bounds As Rectangle, _
            ByVal [readOnly] As Boolean, _
            ByVal instantText As String, _
            ByVal cellIsVisible As Boolean)

    End Sub
End Class
End Namespace
