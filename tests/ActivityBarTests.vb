Imports System.Threading
Imports ValbeRel.CustomControl

Public Class ActivityBarTests
    Implements IDisposable

    Private ReadOnly Bar As New ActivityBar()
    ''' <summary>
    ''' Owner is built from Bar when the test object is created, so each test starts with the bar
    ''' already on a shown form. Dispose stops the bar and closes that form.
    ''' </summary>
    Private ReadOnly Owner As Form = Shown(Bar)

    Public Sub Dispose() Implements IDisposable.Dispose
        Bar.StopActivity()
        Owner.Close()
    End Sub

    <Fact>
    Public Sub BlockMovesInsideTheBarUntilStopped()
        Bar.Speed = 1
        Bar.Start()
        ' The bar counts as moving once the block's left edge has passed column 2.
        Dim first As Integer = Pumped(Function() BlockLeft() > 2)
        Pumped(Function() Bar.DoesReverse)
        Dim turned As Integer = BlockLeft()
        ' When DoesReverse first turns True, the block has moved right of first and still fits
        ' inside the border, so its left edge lies between first + 1 and Width - BlockWidth - 2.
        Assert.InRange(turned, first + 1, Bar.Width - Bar.BlockWidth - 2)
        Bar.StopActivity()
        Thread.Sleep(50)
        Dim stopped As Integer = BlockLeft()
        Thread.Sleep(100)
        Assert.Equal(stopped, BlockLeft())
    End Sub

    <Fact>
    Public Sub BlockWaitsForUpdateBarWhenItNeedsUpdates()
        Bar.NeedsUpdate = True
        Bar.Start()
        Thread.Sleep(200)
        Application.DoEvents()
        ' -1 means BlockLeft found only background colour. With NeedsUpdate set, waiting and
        ' pumping messages draw no block until UpdateBar is called.
        Assert.Equal(-1, BlockLeft())
        Bar.UpdateBar()
        Dim first As Integer = Pumped(Function() BlockLeft() >= 0)
        Thread.Sleep(200)
        Application.DoEvents()
        Assert.Equal(first, BlockLeft())
        Bar.UpdateBar()
        ' The second UpdateBar must move the block right of where the first call left it.
        Assert.True(Pumped(Function() BlockLeft() <> first) > first)
    End Sub

    ''' <summary>The leftmost column inside the border that the block covers, or -1.</summary>
    Private Function BlockLeft() As Integer
        Dim image As Bitmap = Snapshot(Bar)
        For x As Integer = 1 To image.Width - 2
            If image.GetPixel(x, Bar.Height \ 2).ToArgb() <> Bar.BackColor.ToArgb() Then Return x
        Next
        Return -1
    End Function

    ''' <summary>Pumps the form's messages until the condition holds, then gives the block's place.</summary>
    Private Function Pumped(ByVal condition As Func(Of Boolean)) As Integer
        Dim deadline As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > deadline
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return BlockLeft()
    End Function
End Class
