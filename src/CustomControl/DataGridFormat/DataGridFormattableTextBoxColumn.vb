Imports System
Imports System.Windows.Forms
Imports System.Drawing


Namespace CustomControl.DataGridFormat
''' <summary>
''' Text column that raises SetCellFormat before each cell is painted so the application can change
''' its brushes. Cells cannot be edited.
''' </summary>
Public Class DataGridFormattableTextBoxColumn
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' This value is handed to handlers as the column number and is never checked.
    ''' </summary>
    Private _col As Integer
    ' Declare an event so rendering format can be
    '  controlled by the application
    Public Event SetCellFormat As FormatCellEventHandler
    Public Sub New(ByVal col As Integer)
        MyBase.New()
        Me._col = col
    End Sub
    ' This overload is the critical member
    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, _
       ByVal bounds As Rectangle, _
       ByVal source As CurrencyManager, _
       ByVal rowNum As Integer, _
       ByVal backBrush As Brush, _
       ByVal foreBrush As Brush, _
       ByVal alignToRight As Boolean)

        ' Always create a DataGridFormatCellEventArgs object
        ' Pass row, column, default font, and brushes 
        Dim args As New DataGridFormatCellEventArgs(rowNum, Me._col, _
                                          Me.DataGridTableStyle.DataGrid.Font, _
                                                  backBrush, foreBrush)

        ' Raise the event, if an event is connected
        RaiseEvent SetCellFormat(Me, args)

        ' If connected event decides not to do any drawing
        '  it returns true for UseBaseClassDrawing
        If args.UseBaseClassDrawing Then
            ' The base class will draw the cell
            '   with standard foreColor, backColor, and Font
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        Else
            ' if the event has changed the fore or back colors
            '  paint with those instead
            MyBase.Paint(g, bounds, source, rowNum, args.BackBrush, args.ForeBrush, alignToRight)
        End If
    End Sub
    ''' <summary>
    ''' This is left empty, so no edit box is shown and users cannot change cell text.
    ''' </summary>
    Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, _
        ByVal rowNum As Integer, _
        ByVal bounds As Rectangle, _
        ByVal [readOnly] As Boolean, _
        ByVal instantText As String, _
        ByVal cellIsVisible As Boolean)
    End Sub
End Class
End Namespace
