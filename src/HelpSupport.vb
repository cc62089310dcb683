''' <summary>
''' Subclasses a control's native window so WM_HELP can be handled in managed code. The constructor
''' finds the window handle, binds a native callback to WndProc, saves the existing window procedure
''' and installs the callback in its place, so WndProc sees every message first. WM_HELP is copied
''' into a HelpInfo and raised as HelpEvent. Every other message, and any help message that no
''' handler marks handled, goes on to the saved procedure.
''' </summary>
Public Class MessageHook

    Private cbMyWndProc As OpenNETCF.Callbacks.Callback
    Private pfnWndProc As IntPtr
    Private hWndThis As IntPtr
    Private ctlThis As System.Windows.Forms.Control

    Public Event HelpEvent As HelpEventHandler

    Public Sub New(ByVal ctl As System.Windows.Forms.Control)
        ctlThis = ctl
        hWndThis = HwndFromCtl(ctl)
        If hWndThis.ToInt32 = 0 Then
            Throw New InvalidOperationException("The supplied control is not instantiated as a window yet")
        Else
            cbMyWndProc = OpenNETCF.Callbacks.CallbackFactory.AllocateCallback(Me, "WndProc")
            ' The old procedure must be read before SetWindowLong replaces it, because WndProc
            ' forwards to pfnWndProc. A zero result means it could not be read, and the window is
            ' left unhooked.
            pfnWndProc = New IntPtr(OpenNETCF.WinAPI.Win32Window.GetWindowLong(hWndThis, OpenNETCF.WinAPI.Win32Window.GetWindowLongParam.GWL_WNDPROC))

            If (pfnWndProc.ToInt32 = 0) Then
                Throw New InvalidOperationException("Failed to get Window procedure")
            Else
                OpenNETCF.WinAPI.Win32Window.SetWindowLong(hWndThis, OpenNETCF.WinAPI.Win32Window.GetWindowLongParam.GWL_WNDPROC, cbMyWndProc.CB.ToInt32)
            End If
        End If
    End Sub

    Public Shared Function HwndFromCtl(ByVal ctl As System.Windows.Forms.Control) As IntPtr

        ' Briefly giving the control mouse capture makes GetCapture return its native handle. The
        ' previous capture state is restored afterwards.
        Dim fPrevCapture As Boolean = ctl.Capture
        Dim hWnd As IntPtr

        ctl.Capture = True
        hWnd = OpenNETCF.WinAPI.Win32Window.GetCapture()
        ctl.Capture = fPrevCapture

        Return hWnd

    End Function

    Protected Overridable Function WndProc(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        If msg = 83 Then
            ' WM_HELP  
            Dim hi As HelpInfo = Nothing
            ' A zero lParam leaves helpInfo as Nothing in the event arguments.
            If lParam.ToInt32 Then
                hi = New HelpInfo()
                Runtime.InteropServices.Marshal.PtrToStructure(lParam, hi)
            End If
            Dim args As New HelpEventArgs
            With args
                .retVal = 0
                .bHandled = False
                .helpInfo = hi
            End With
            RaiseEvent HelpEvent(ctlThis, args)
            ' A handler claims the message by setting bHandled, and retVal then becomes the window
            ' procedure's result.
            If args.bHandled Then
                Return New IntPtr(args.retVal)
            End If
        End If

        Return OpenNETCF.WinAPI.Win32Window.CallWindowProc(pfnWndProc, hWnd, msg, wParam, lParam)
    End Function


End Class

Public Class HelpInfo

#Region " Def "

    Public cbSize As UInt32
    Public iContextType As Integer
    Public iCtrlId As Integer
    Public hItemHandle As IntPtr
    Public dwContextId As Integer
    Public MousePosX As Integer
    Public MousePosY As Integer

#End Region

End Class
