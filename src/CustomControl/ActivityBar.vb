' Draws a busy indicator in which a block image slides back and forth inside a rounded border.
' Start runs Activate on a background thread. Each step there moves rect and asks the control's
' own thread to repaint. OnPaint then draws the current frame into rect and outlines the control.
' Both threads share rect, frameImage and the update flags, and StopActivity ends the worker.
Option Strict On
Option Explicit On 

Imports System.Drawing.Drawing2D
Imports System.Threading


Namespace CustomControl
Public Class ActivityBar

    Private t As Thread
    Private rect As Rectangle
    Private frameImage As Image

#Region " Properties "
    ''' <summary>
    ''' Width of the moving block in pixels. It also sets the right-hand stop, Width - BlockWidth -
    ''' 2.
    ''' </summary>
    Private _blockWidth As Integer = 40
    Private _update As Boolean
    Private _needsUpdate As Boolean
    Private _reverse As Boolean
    Private _reversing As Boolean
    ''' <summary>
    ''' Pause in milliseconds between steps. The setter ignores zero and negative values, so the
    ''' last positive value stays.
    ''' </summary>
    Private _Speed As Integer = 25
#End Region

#Region "Public Properties"
    Public Property NeedsUpdate() As Boolean
        Get
            Return _needsUpdate
        End Get
        Set(ByVal Value As Boolean)
            _needsUpdate = Value
        End Set
    End Property
    ''' <summary>
    ''' True while the block is moving left, back toward x = 2.
    ''' </summary>
    Public ReadOnly Property DoesReverse() As Boolean
        Get
            Return _reversing
        End Get
    End Property
    Public Property BlockWidth() As Integer
        Get
            Return _blockWidth
        End Get
        Set(ByVal Value As Integer)
            _blockWidth = Value
        End Set
    End Property
    Public Property Speed() As Integer
        Get
            Return _Speed
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                _Speed = Value
            End If
        End Set
    End Property
#End Region

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Nothing is drawn for the block until the worker's first step has taken the first image
        ' as frameImage.
        If Not frameImage Is Nothing Then
            ' The source area is one frame of the blockImage list.
            pe.Graphics.DrawImage(frameImage, rect, 0, 0, blockImage.ImageSize.Width, blockImage.ImageSize.Height, GraphicsUnit.Pixel)
        End If

        Dim p As New Pen(Color.Black, 1)
        Dim gp As New GraphicsPath

        ' The top edge and the four 4-pixel corner arcs form one figure, so GraphicsPath joins
        ' each arc to the next with a straight side. That gives a rounded outline that stays
        ' inside the control's width and height.
        gp.AddLine(3, 0, Width - 5, 0)

        gp.AddArc(Width - 5, 0, 4, 4, 270, 90)
        gp.AddArc(Width - 5, Height - 5, 4, 4, 0, 90)
        gp.AddArc(0, Height - 5, 4, 4, 90, 90)
        gp.AddArc(0, 0, 4, 4, 180, 90)

        pe.Graphics.DrawPath(p, gp)
        p.Dispose()
        gp.Dispose()
    End Sub

    ''' <summary>
    ''' Background loop run by Start until StopActivity aborts the thread. Each step moves the block
    ''' along the bar, turning back at either end, repaints it and waits Speed milliseconds. With
    ''' NeedsUpdate set, the block moves only after UpdateBar has been called.
    ''' </summary>
    Private Sub Activate()
        Do
            If Not _needsUpdate OrElse _update Then
                _update = False
                If frameImage Is Nothing Then frameImage = blockImage.Images(0)
                Dim x As Integer = rect.X
                ' The block moves 4 pixels per step. For example, with Width 200 and BlockWidth 40
                ' the right stop is 158: x goes 4, 8, … 156, then 160 is clamped to 158 and the
                ' direction turns. Going left it is clamped at 2.
                If _reversing Then x -= 4 Else x += 4
                If x >= Width - _blockWidth - 2 Then
                    x = Width - _blockWidth - 2
                    _reversing = True
                ElseIf x <= 2 Then
                    x = 2
                    _reversing = False
                End If
                ' The block keeps a 2-pixel margin at the top and bottom.
                rect = New Rectangle(x, 2, _blockWidth, Height - 4)
                ' The repaint is handed to the control's own thread.
                Try
                    If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
                Catch ex As InvalidOperationException
                End Try
            End If
            Thread.Sleep(_Speed)
        Loop
    End Sub

#Region "Public Methods"
    Public Sub Start()
        t = New Thread(New ThreadStart(AddressOf Activate))
        t.SetApartmentState(System.Threading.ApartmentState.MTA)
        ' A background thread does not keep the process running after the forms close.
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub StopActivity()
        ' With no thread this does nothing. Otherwise it aborts the thread once and clears t, so
        ' Start can run again.
        Do Until t Is Nothing
            t.Abort()
            t = Nothing
        Loop
    End Sub
    Public Sub UpdateBar()
        ' The worker's next step consumes and clears this flag, so several calls made between two
        ' steps move the block only once.
        _update = True
    End Sub
#End Region

End Class
End Namespace
