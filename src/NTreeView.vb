' Makes a mouse press select the tree node under the pointer by querying the native control
' directly. OnMouseDown reads the last pointer position with GetMouseMovePoints and gets the
' control's window handle through a capture round trip. It rescales the point by screen
' pixel-per-millimeter ratios, converts it to client coordinates and sends a hit-test message,
' selecting the item when one is hit. ClickNode sends a synthetic right-button press down the same
' path.
Imports System.Runtime.InteropServices

Friend Class NTreeView
    Inherits System.Windows.Forms.TreeView
    Public Structure Point
        Public x As Integer
        Public y As Integer
    End Structure

    ''' <summary>
    ''' Index values for GetDeviceCaps: physical screen size in millimeters, and resolution in
    ''' pixels.
    ''' </summary>
    Private Const HORZSIZE As Integer = 4, VERTSIZE As Integer = 6
    Private Const HORZRES As Integer = 8, VERTRES As Integer = 10

    ''' <summary>
    ''' Sequential layout lets StructureToPtr and PtrToStructure copy the fields in declared order
    ''' to and from the unmanaged hit-test buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class HitTestInfo
        Public X As Integer
        Public Y As Integer
        Public flags As Short
        Public hItem As IntPtr
    End Class

    Public Sub ClickNode(ByVal X As Int32, ByVal Y As Int32)
        ' OnMouseDown takes its hit-test point from GetMouseMovePoints, so X and Y here do not
        ' choose the node.
        Dim mouseClick As New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Right, 1, X, Y, 0)
        Me.OnMouseDown(mouseClick)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        Const TVM_HITTEST As Integer = &H1111
        Const TVM_SELECTITEM As Integer = &H110B
        ' Combines the icon, label and state-icon hit bits, so a hit on any one of them counts as
        ' on the item.
        Const TVHT_ONITEM As Int32 = 64 + 4 + 2
        Const TVGN_CARET As Int32 = &H9
        Dim pointCount As Short
        Dim hitInfo As New HitTestInfo
        Dim pt As New Point
        Dim hitTestItem As IntPtr
        Dim hdc As IntPtr
        GetMouseMovePoints(pt, 1, pointCount)
        ' Setting Capture makes GetCapture return this control's handle; the earlier capture state
        ' is then put back.
        Dim wasCaptured As Boolean = Me.Capture
        Me.Capture = True
        Dim hwnd As IntPtr = OpenNETCF.WinAPI.Win32Window.GetCapture()
        Me.Capture = wasCaptured
        hdc = GetDC(0)
        Dim horzMillimeters As Integer = _
             GetDeviceCaps(hdc, HORZSIZE)
        Dim horzPixels As Integer = _
             GetDeviceCaps(hdc, HORZRES)
        Dim horzScale As Double = _
             horzPixels / (horzMillimeters * 145 / 10)
        Dim vertMillimeters As Integer = _
             GetDeviceCaps(hdc, VERTSIZE)
        Dim vertPixels As Integer = _
             GetDeviceCaps(hdc, VERTRES)
        Dim vertScale As Double = _
             vertPixels / (vertMillimeters * 2125 / 100)
        ReleaseDC(0, hdc)
        pt.x = CInt(pt.x * horzScale)
        pt.y = CInt(pt.y * vertScale)
        ScreenToClient(hwnd, pt)
        hitInfo.X = pt.x
        hitInfo.Y = pt.y
        hitInfo.flags = 0
        Dim hitInfoPtr As IntPtr = OpenNETCF.WinAPI.Core.LocalAlloc(Convert.ToUInt32(&H40), Convert.ToUInt32(Marshal.SizeOf(GetType(HitTestInfo))))
        Marshal.StructureToPtr(hitInfo, hitInfoPtr, False)
        ' Returns the handle of the item under the point, and the control writes the hit flags
        ' back into the buffer read below.
        hitTestItem = OpenNETCF.WinAPI.Win32Window.SendMessage(hwnd, TVM_HITTEST, 0, _
             hitInfoPtr)
        If hitInfoPtr.ToInt32 <> 0 Then
            Dim outStruct As New HitTestInfo
            Marshal.PtrToStructure(hitInfoPtr, outStruct)
            If (outStruct.flags And TVHT_ONITEM) > 0 Then
                OpenNETCF.WinAPI.Win32Window.SendMessage(hwnd, TVM_SELECTITEM, _
                   TVGN_CARET, hitTestItem)
            End If
        End If
        OpenNETCF.WinAPI.Core.LocalFree(hitInfoPtr)
    End Sub

End Class
