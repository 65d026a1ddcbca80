' A status-bar panel drawn by its own handler so it can carry its own font and colors. The
' constructor makes the panel owner-drawn and subscribes to the given StatusBar's DrawItem. The
' handler paints only when the event is for this panel, and uses the event's font and colors for
' any that are unset. Each property setter refreshes the parent so the change shows at once.
Imports System.Drawing.Drawing2D

Namespace CustomControl
Public Class ColorPanel
    Inherits StatusBarPanel

    ''' <summary>
    ''' Nothing and Color.Empty stand for "use the status bar's value" when the panel is drawn.
    ''' </summary>
    Private _font As Font = Nothing
    Private _foreColor As Color = Color.Empty
    Private _backColor As Color = Color.Empty

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
            ' A panel not yet added to a status bar has no parent, so only the value is stored.
            If Me.Parent IsNot Nothing Then
                Me.Parent.Refresh()
            End If
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal Value As Color)
            _foreColor = Value
            If Me.Parent IsNot Nothing Then
                Me.Parent.Refresh()
            End If
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
            If Me.Parent IsNot Nothing Then
                Me.Parent.Refresh()
            End If
        End Set
    End Property

    Public Sub New(ByVal sb As StatusBar)
        MyBase.New()
        Me.Style = StatusBarPanelStyle.OwnerDraw
        ' The handler is attached to sb. It paints only when sb raises DrawItem for this very
        ' panel.
        AddHandler sb.DrawItem, AddressOf sb_DrawItem
    End Sub

    Private Sub sb_DrawItem(ByVal sender As Object, ByVal sbdevent As StatusBarDrawItemEventArgs)

        ' Every owner-drawn panel on the bar raises the same event, so calls for other panels are
        ' skipped.
        If (sbdevent.Panel.Equals(Me)) Then
            Dim textFormat As StringFormat = New StringFormat()
            If Me.Alignment = HorizontalAlignment.Left Then
                textFormat.Alignment = StringAlignment.Near
            ElseIf Me.Alignment = HorizontalAlignment.Center Then
                textFormat.Alignment = StringAlignment.Center
            ElseIf Me.Alignment = HorizontalAlignment.Right Then
                textFormat.Alignment = StringAlignment.Far
            End If
            textFormat.LineAlignment = StringAlignment.Center

            Dim fb As Brush
            If Not (_foreColor.IsEmpty) Then
                fb = New SolidBrush(_foreColor)
            Else
                fb = New SolidBrush(sbdevent.ForeColor)
            End If

            Dim bb As Brush
            If Not (_backColor.IsEmpty) Then
                bb = New SolidBrush(_backColor)
            Else
                bb = New SolidBrush(sbdevent.BackColor)
            End If

            Dim _f As Font
            If Not (_font Is Nothing) Then
                _f = _font
            Else
                _f = sbdevent.Font
            End If

            ' The whole panel area is filled first so earlier text is covered before the new text
            ' is drawn.
            sbdevent.Graphics.FillRectangle(bb, sbdevent.Bounds)

            ' DrawString with a layout rectangle and the format centres the text vertically and
            ' places it left, centre or right within the panel.
            Dim newRect As New RectangleF(sbdevent.Bounds.X, sbdevent.Bounds.Y, sbdevent.Bounds.Width, sbdevent.Bounds.Height)

            sbdevent.Graphics.DrawString(Me.Text, _f, fb, newRect, textFormat)

            ' The brushes and the string format are created on every paint and released here. The
            ' font is not disposed because it belongs to the panel or the event.
            fb.Dispose()
            bb.Dispose()
            textFormat.Dispose()

        End If
    End Sub

End Class
End Namespace
