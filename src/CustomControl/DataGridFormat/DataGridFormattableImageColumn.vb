Imports System
Imports System.Windows.Forms
Imports System.Drawing


Namespace CustomControl.DataGridFormat
''' <summary>
''' Column that paints the cell text, then scales a bitmap from ImageList over the whole cell. A
''' SetCellImageFormat handler chooses the bitmap per cell, and cells cannot be edited.
''' </summary>
Public Class DataGridFormattableImageColumn
    Inherits DataGridFormattableTextBoxColumn


#Region "Properties"
    Private _Col As Integer
    Public Event SetCellImageFormat As FormatCellImageEventHandler
    ''' <summary>
    ''' Items must be Bitmap objects, or the cast in Paint fails.
    ''' </summary>
    Private _ImageList As New ArrayList
    Public Property ImageList() As ArrayList
        Get
            Return _ImageList
        End Get
        Set(ByVal value As ArrayList)
            _ImageList = value
        End Set
    End Property
#End Region

    Public Sub New(ByVal Col As Integer)
        MyBase.New(Col)
        ' Col is passed to handlers as Column and is not checked against the column's real
        ' position.
        _Col = Col
    End Sub
    ' This overload is the critical member
    Protected Overrides Sub Paint(ByVal g As Graphics, _
       ByVal bounds As Rectangle, _
       ByVal source As CurrencyManager, _
       ByVal rowNum As Integer, _
       ByVal backBrush As Brush, _
       ByVal foreBrush As Brush, _
       ByVal alignToRight As Boolean)

        ' Next, create instance of EventArgs
        ' Pass row, column, default font, and brushes 
        Dim args As New DataGridFormatImageCellEventArgs(rowNum, _
                                                _Col, _
                                                Me.DataGridTableStyle.DataGrid.Font, _
                                                backBrush, _
                                                foreBrush, False)

        ' Raise the event, if an event is connected
        RaiseEvent SetCellImageFormat(Me, args)

        ' If connected event decides not to do any drawing
        '  it returns true for UseBaseClassDrawing
        If args.UseBaseClassDrawing Then
            ' MyBase.Paint is the formattable text column's Paint, so SetCellFormat handlers also
            ' run for this cell.
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        Else
            ' if the event has changed the fore or back colors
            '  paint with those instead
            MyBase.Paint(g, bounds, source, rowNum, args.BackBrush, args.ForeBrush, alignToRight)
        End If

        ' A SetCellImageFormat handler must set ImageIndex for every row. With no handler, the
        ' index stays -1 and this line fails.
        Dim cellImage As Bitmap = CType(_ImageList(args.ImageIndex), Bitmap)

        ' GetBounds sets pageUnit to the unit of the bounds it gives (pixels), and DrawImage is
        ' given that same unit so the two rectangles agree.
        Dim pageUnit As GraphicsUnit = GraphicsUnit.Point
        Dim srcRect As RectangleF = cellImage.GetBounds(pageUnit)

        Dim saveClip As Region = g.Clip

        ' Constrain drawing region
        ' to cell region
        If Not (bounds.IsEmpty) Then
            Dim destRect As New RectangleF(bounds.X, _
             bounds.Y, _
             bounds.Width, _
             bounds.Height)
            ' Draw image scaled
            g.DrawImage(cellImage, destRect, srcRect, pageUnit)
        End If
        ' Restore the Graphics clip region
        g.Clip = saveClip
        saveClip.Dispose()
    End Sub
    ''' <summary>
    ''' This is left empty so a cell never enters edit mode.
    ''' </summary>
    Protected Overrides Sub Edit(ByVal source As CurrencyManager, _
        ByVal rowNum As Integer, ByVal bounds As Rectangle, _
        ByVal [readOnly] As Boolean, ByVal instantText As String, _
        ByVal cellIsVisible As Boolean)
    End Sub

End Class
End Namespace
