Imports System
Imports System.Windows.Forms
Imports System.Drawing


Namespace CustomControl.DataGridFormat
''' <summary>
''' Passed to SetCellFormat handlers: the cell's Row and Column, its font and brushes, which a
''' handler may replace, or UseBaseClassDrawing to keep the grid's own. These members come from
''' the image-cell arguments; ImageIndex is not used for a text cell.
''' </summary>
Public Class DataGridFormatCellEventArgs
    Inherits DataGridFormatImageCellEventArgs
    Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal font1 As Font, ByVal backBrush As Brush, ByVal foreBrush As Brush)
        MyBase.New(row, col, font1, backBrush, foreBrush, False)
    End Sub
End Class

''' <summary>
''' Passed to SetCellImageFormat handlers. A handler picks the bitmap by setting ImageIndex and may
''' replace the brushes.
''' </summary>
Public Class DataGridFormatImageCellEventArgs
    Inherits System.EventArgs
    Private _column As Integer
    Private _row As Integer
    Private _font As Font
    Private _backBrush As Brush
    Private _foreBrush As Brush
    Private _NeedImage As Boolean
    Private _ImageIndex As Integer
    Private _useBaseClassDrawing As Boolean
    ''' <summary>
    ''' Row comes before column here, unlike the order the properties are listed in.
    ''' </summary>
    Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal font1 As Font, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal NeedImage As Boolean)
        Me._row = row
        Me._column = col
        Me._font = font1
        Me._backBrush = backBrush
        Me._foreBrush = foreBrush
        ' By default the column paints with the brushes held here. Setting UseBaseClassDrawing to
        ' True makes it use the grid's original brushes.
        Me._useBaseClassDrawing = False
        Me._NeedImage = NeedImage
        ' -1 means no image was chosen. The image column indexes its ArrayList with this value,
        ' and -1 throws ArgumentOutOfRangeException.
        Me._ImageIndex = -1
    End Sub
    'Expose grid row and column
    ' so that an application class can modify
    ' rendering format based on current cell
    Public Property Column() As Integer
        Get
            Return Me._column
        End Get
        Set(ByVal Value As Integer)
            Me._column = Value
        End Set
    End Property
    Public Property ImageIndex() As Integer
        Get
            Return Me._ImageIndex
        End Get
        Set(ByVal Value As Integer)
            Me._ImageIndex = Value
        End Set
    End Property
    Public Property Row() As Integer
        Get
            Return Me._row
        End Get
        Set(ByVal Value As Integer)
            Me._row = Value
        End Set
    End Property
    ' Expose the default font, colors, and whether
    '   drawing will be done by the base class
    Public Property TextFont() As Font
        Get
            Return Me._font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property
    Public Property BackBrush() As Brush
        Get
            Return Me._backBrush
        End Get
        Set(ByVal Value As Brush)
            Me._backBrush = Value
        End Set
    End Property
    Public Property ForeBrush() As Brush
        Get
            Return Me._foreBrush
        End Get
        Set(ByVal Value As Brush)
            Me._foreBrush = Value
        End Set
    End Property
    Public Property UseBaseClassDrawing() As Boolean
        Get
            Return Me._useBaseClassDrawing
        End Get
        Set(ByVal Value As Boolean)
            Me._useBaseClassDrawing = Value
        End Set
    End Property
End Class
End Namespace
