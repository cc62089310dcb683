' Stand-in for OpenNETCF, a device-only library over the Pocket PC's system calls: only the
' members the program calls. CreateProcess starts the named program (a relative name is taken
' from the program's folder); the window calls act on the program's own Windows Forms controls.
' There are no native window procedures here, so GetWindowLong gives 0.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace OpenNETCF.WinAPI

    Public Class Core
        Public Shared Function CreateProcess(ByVal pszImageName As String, ByVal pszCmdLine As String) As Boolean
            Dim program As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pszImageName)
            If Not System.IO.File.Exists(program) Then program = pszImageName
            Dim info As New System.Diagnostics.ProcessStartInfo(program, """" & pszCmdLine & """")
            info.UseShellExecute = False
            info.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            Return System.Diagnostics.Process.Start(info) IsNot Nothing
        End Function

        ''' <summary>A zero-filled block of unmanaged memory.</summary>
        Public Shared Function LocalAlloc(ByVal uFlags As UInt32, ByVal uBytes As UInt32) As IntPtr
            Dim block As IntPtr = Marshal.AllocHGlobal(CInt(uBytes))
            Marshal.Copy(New Byte(CInt(uBytes) - 1) {}, 0, block, CInt(uBytes))
            Return block
        End Function

        Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
            Marshal.FreeHGlobal(hMem)
            Return IntPtr.Zero
        End Function
    End Class

    Public Class Win32Window
        Public Enum GetWindowLongParam As Integer
            GWL_WNDPROC = -4
        End Enum

        Private Const TVM_SELECTITEM As Integer = &H110B
        Private Const TVM_HITTEST As Integer = &H1111
        Private Const TVHT_ONITEMLABEL As Short = 4
        Private Const TVHT_NOWHERE As Short = 1

        ''' <summary>Tree items handed out by TVM_HITTEST, so TVM_SELECTITEM can find them again.</summary>
        Private Shared items As New System.Collections.Generic.List(Of TreeNode)

        ''' <summary>The window holding mouse capture among the program's open forms.</summary>
        Public Shared Function GetCapture() As IntPtr
            For Each f As Form In Application.OpenForms
                Dim c As Control = FindCapture(f)
                If c IsNot Nothing Then Return c.Handle
            Next
            Return IntPtr.Zero
        End Function

        Private Shared Function FindCapture(ByVal c As Control) As Control
            If c.Capture Then Return c
            For Each child As Control In c.Controls
                Dim found As Control = FindCapture(child)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Serves the tree-view messages: TVM_HITTEST reads the point (X, Y) from the block at
        ''' lParam, writes the hit flags after it and returns the item; TVM_SELECTITEM
        ''' selects the item given in lParam.
        ''' </summary>
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
            Dim tree As TreeView = TryCast(Control.FromHandle(hWnd), TreeView)
            If tree Is Nothing Then Return IntPtr.Zero
            Select Case CInt(Msg)
                Case TVM_HITTEST
                    Dim node As TreeNode = tree.GetNodeAt(Marshal.ReadInt32(lParam, 0), Marshal.ReadInt32(lParam, 4))
                    If node Is Nothing Then
                        Marshal.WriteInt16(lParam, 8, TVHT_NOWHERE)
                        Return IntPtr.Zero
                    End If
                    If Not items.Contains(node) Then items.Add(node)
                    Dim hItem As New IntPtr(items.IndexOf(node) + 1)
                    Marshal.WriteInt16(lParam, 8, TVHT_ONITEMLABEL)
                    Return hItem
                Case TVM_SELECTITEM
                    Dim index As Integer = lParam.ToInt32() - 1
                    If index >= 0 And index < items.Count Then tree.SelectedNode = items(index)
                    Return New IntPtr(1)
            End Select
            Return IntPtr.Zero
        End Function

        Public Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As GetWindowLongParam) As Integer
            Return 0
        End Function

        Public Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As GetWindowLongParam, ByVal dwNewLong As Integer) As Integer
            Return 0
        End Function

        Public Shared Function CallWindowProc(ByVal lpPrevWndFunc As IntPtr, ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            Return IntPtr.Zero
        End Function
    End Class

End Namespace

Namespace OpenNETCF.Callbacks

    Public Delegate Function WndProcCallback(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Public Class Callback
        Private m_Target As WndProcCallback

        Friend Sub New(ByVal target As WndProcCallback)
            m_Target = target
        End Sub

        ''' <summary>A function pointer a native window could call.</summary>
        Public ReadOnly Property CB() As IntPtr
            Get
                Return Marshal.GetFunctionPointerForDelegate(m_Target)
            End Get
        End Property
    End Class

    Public Class CallbackFactory
        Public Shared Function AllocateCallback(ByVal target As Object, ByVal methodName As String) As Callback
            Return New Callback(CType([Delegate].CreateDelegate(GetType(WndProcCallback), target, methodName), WndProcCallback))
        End Function
    End Class

End Namespace
