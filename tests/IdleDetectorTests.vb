Imports System.Runtime.InteropServices
Imports ValbeRel

Public Class IdleDetectorTests
    ' The mouse of the User32 stand-in (stubs/User32): a mouse-move message to the hooked thread.
    <DllImport("User32.dll")>
    Private Shared Sub DeliverMouseMove()
    End Sub

    <Fact>
    Public Sub MouseMessagesRaiseTheEventOnlyWhileHooked()
        Dim moves As Integer = 0
        Dim detector As New IdleDetector()
        AddHandler detector.MouseMoveAction, Sub() moves += 1
        DeliverMouseMove()
        DeliverMouseMove()
        Assert.Equal(2, moves)
        detector.StopHook()
        DeliverMouseMove()
        Assert.Equal(2, moves)
        detector.StartHook()
        DeliverMouseMove()
        Assert.Equal(3, moves)
    End Sub
End Class
