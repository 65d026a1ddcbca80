Option Strict Off
Option Explicit On 

Imports System.Runtime.InteropServices

''' <summary>
''' Raises MouseMoveAction for every mouse message that reaches a hook on the creating thread; the
''' constructor installs the hook at once.
''' </summary>
Public Class IdleDetector
    Private WH_MOUSE As Integer = 7

    ''' <summary>
    ''' Holding the delegate in a field keeps it from being garbage-collected while Windows still
    ''' calls it.
    ''' </summary>
    Private hookproc As CallBack
    Public Event MouseMoveAction()

    Public Delegate Function CallBack(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal HookProc As CallBack, ByVal hInstance As IntPtr, ByVal wParam As Integer) As Integer
    End Function

    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function CallNextHookEx(ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function UnhookWindowsHookEx(ByVal idHook As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Holds the handle returned by SetWindowsHookEx; zero means no hook was installed.
    ''' </summary>
    Private hHook As Integer = 0

    Public Sub New()
        StartHook()
    End Sub

    ' Uninstalls the mouse hook 
    Public Sub StopHook()
        Try
            If UnhookWindowsHookEx(hHook) Then Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    ' Installs the mouse hook for the current thread 
    Public Sub StartHook()
        Try
            ' Unhooks the previous handle first so that repeated calls don't stack hooks.
            If hHook <> 0 Then StopHook()
            hookproc = AddressOf MouseHookProc
            ' A zero module handle plus the current native thread id makes this a thread-local
            ' hook, so only mouse messages for this thread arrive.
            hHook = SetWindowsHookEx(WH_MOUSE, hookproc, IntPtr.Zero, AppDomain.GetCurrentThreadId())
        Catch ex As Exception
        End Try
    End Sub

    'the CallBack function. It'll be called extremely frequently 
    Public Function MouseHookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
        Try
            RaiseEvent MouseMoveAction()
            ' Passing the message on keeps later hooks in the chain working; an exception from a
            ' handler skips this step and returns 0.
            Return CallNextHookEx(hHook, nCode, wParam, lParam)
        Catch ex As Exception

        End Try
    End Function
End Class
