' Stand-in for Coredll, the Pocket PC's system library, compiled with the program: only the
' functions the program calls, under the same names. The registry is a key and value store kept
' in registry.xml in the program's folder; clipboard blocks are handles into a table of this
' module and their text goes to the desktop clipboard; the stylus and screen calls answer from
' the desktop pointer and screen.
Imports System.Xml

Module Coredll

    Private Const ERROR_SUCCESS As Integer = 0
    Private Const ERROR_FILE_NOT_FOUND As Integer = 2
    Private Const ERROR_INVALID_HANDLE As Integer = 6
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const REG_SZ As Integer = 1
    Private Const REG_CREATED_NEW_KEY As Integer = 1
    Private Const REG_OPENED_EXISTING_KEY As Integer = 2

#Region " Registry "

    ''' <summary>The file the registry is kept in.</summary>
    Public RegistryFileName As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry.xml")

    Private openKeys As New System.Collections.Generic.Dictionary(Of Integer, String)
    Private nextKey As Integer = 1

    Private Function LoadRegistry() As XmlDocument
        Dim doc As New XmlDocument
        If System.IO.File.Exists(RegistryFileName) Then
            doc.Load(RegistryFileName)
        Else
            doc.LoadXml("<Registry/>")
        End If
        Return doc
    End Function

    ''' <summary>The path of an open key or of a root key (HKEY_CLASSES_ROOT and its siblings).</summary>
    Private Function KeyPath(ByVal hKey As Integer) As String
        If hKey < 0 And hKey >= &H80000000 And hKey <= &H80000003 Then Return "HKEY" & Hex(hKey)
        If openKeys.ContainsKey(hKey) Then Return openKeys(hKey)
        Return Nothing
    End Function

    Private Function FindKey(ByVal doc As XmlDocument, ByVal path As String) As XmlElement
        For Each key As XmlElement In doc.DocumentElement.ChildNodes
            If String.Compare(key.GetAttribute("Path"), path, True) = 0 Then Return key
        Next
        Return Nothing
    End Function

    Private Function OpenHandle(ByVal path As String) As Integer
        Dim handle As Integer = nextKey
        nextKey += 1
        openKeys(handle) = path
        Return handle
    End Function

    Public Function RegCreateKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
        Dim parent As String = KeyPath(hKey)
        If parent Is Nothing Then Return ERROR_INVALID_HANDLE
        Dim path As String = parent & "\" & lpSubKey
        Dim doc As XmlDocument = LoadRegistry()
        ' Only the full path is stored as a key, so opening one of its parent keys later gives
        ' ERROR_FILE_NOT_FOUND unless that key was created itself. Windows creates every missing
        ' key along the path.
        If FindKey(doc, path) Is Nothing Then
            Dim key As XmlElement = doc.CreateElement("Key")
            key.SetAttribute("Path", path)
            doc.DocumentElement.AppendChild(key)
            doc.Save(RegistryFileName)
            lpdwDisposition = REG_CREATED_NEW_KEY
        Else
            lpdwDisposition = REG_OPENED_EXISTING_KEY
        End If
        phkResult = OpenHandle(path)
        Return ERROR_SUCCESS
    End Function

    Public Function RegOpenKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
        Dim parent As String = KeyPath(hKey)
        If parent Is Nothing Then Return ERROR_INVALID_HANDLE
        If FindKey(LoadRegistry(), parent & "\" & lpSubKey) Is Nothing Then Return ERROR_FILE_NOT_FOUND
        phkResult = OpenHandle(parent & "\" & lpSubKey)
        Return ERROR_SUCCESS
    End Function

    Public Function RegQueryValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer
        If Not openKeys.ContainsKey(hKey) Then Return ERROR_INVALID_HANDLE
        Dim key As XmlElement = FindKey(LoadRegistry(), openKeys(hKey))
        If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
        Dim value As XmlElement = CType(key.SelectSingleNode("Value[@Name='" & lpValueName & "']"), XmlElement)
        If value Is Nothing Then Return ERROR_FILE_NOT_FOUND
        Dim data As String = value.GetAttribute("Data")
        Dim size As Integer = data.Length * 2 + 2
        ' The type is always REG_SZ because RegSetValueEx ignores dwType and stores text. Windows
        ' returns the type the value was stored with.
        lpType = REG_SZ
        If lpcbData < size Then
            lpcbData = size
            Return ERROR_MORE_DATA
        End If
        lpData = data
        lpcbData = size
        Return ERROR_SUCCESS
    End Function

    Public Function RegSetValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
        If Not openKeys.ContainsKey(hKey) Then Return ERROR_INVALID_HANDLE
        Dim doc As XmlDocument = LoadRegistry()
        Dim key As XmlElement = FindKey(doc, openKeys(hKey))
        If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
        Dim value As XmlElement = CType(key.SelectSingleNode("Value[@Name='" & lpValueName & "']"), XmlElement)
        If value Is Nothing Then
            value = doc.CreateElement("Value")
            value.SetAttribute("Name", lpValueName)
            key.AppendChild(value)
        End If
        ' cbData counts bytes of UTF-16 text with its terminator.
        value.SetAttribute("Data", Left(lpData, Math.Max(0, cbData \ 2 - 1)))
        doc.Save(RegistryFileName)
        Return ERROR_SUCCESS
    End Function

    Public Function RegCloseKey(ByVal hKey As Integer) As Integer
        If Not openKeys.Remove(hKey) Then Return ERROR_INVALID_HANDLE
        Return ERROR_SUCCESS
    End Function

#End Region

#Region " Clipboard "

    Private blocks As New System.Collections.Generic.Dictionary(Of Integer, String)
    Private nextBlock As Integer = 1

    ''' <summary>
    ''' wFlags and bytes are ignored, and the handle indexes this module's table. Windows allocates
    ''' memory from the local heap.
    ''' </summary>
    Public Function LocalAlloc(ByVal wFlags As Short, ByVal bytes As Integer) As Integer
        Dim handle As Integer = nextBlock
        nextBlock += 1
        blocks(handle) = ""
        Return handle
    End Function

    Public Function wcscpy(ByVal lpString1 As Integer, ByVal lpString2 As String) As Integer
        blocks(lpString1) = lpString2
        Return lpString1
    End Function

    Public Function wcsncpy(ByRef lpString2 As String, ByVal p1 As Integer, ByVal length As Short) As Integer
        ' Like the C call, a shorter text is padded with nulls up to length.
        lpString2 = Left(blocks(p1), length).PadRight(length, ChrW(0))
        Return p1
    End Function

    ''' <summary>
    ''' This always succeeds. Windows returns zero when another window has the clipboard open.
    ''' </summary>
    Public Function OpenClipboard(ByVal hWnd As Integer) As Integer
        Return 1
    End Function

    Public Function EmptyClipboard() As Integer
        System.Windows.Forms.Clipboard.Clear()
        Return 1
    End Function

    Public Function CloseClipboard() As Integer
        Return 1
    End Function

    Public Function SetClipboardData(ByVal uFmt As Short, ByVal hMem As Integer) As Integer
        ' An empty block leaves the desktop clipboard as it was, and uFmt is ignored. Windows
        ' stores the data in the format given.
        If blocks(hMem) = "" Then Return hMem
        System.Windows.Forms.Clipboard.SetText(blocks(hMem))
        Return hMem
    End Function

    Public Function GetClipboardData(ByVal uFmt As Short) As Integer
        If Not System.Windows.Forms.Clipboard.ContainsText() Then Return 0
        Dim handle As Integer = LocalAlloc(0, 0)
        blocks(handle) = System.Windows.Forms.Clipboard.GetText()
        Return handle
    End Function

#End Region

#Region " Stylus and screen "

    Private Const HORZSIZE As Integer = 4, VERTSIZE As Integer = 6
    Private Const HORZRES As Integer = 8, VERTRES As Integer = 10

    ''' <summary>
    ''' The screen in pixels and in millimetres, at 0.25 pixel per stylus unit: the scale that
    ''' NTreeView works out from these, pixels / (millimetres * 14.5) across and
    ''' pixels / (millimetres * 21.25) down.
    ''' </summary>
    Public Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Short) As Short
        Dim screen As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        Select Case nIndex
            Case HORZRES
                Return CShort(screen.Width)
            Case VERTRES
                Return CShort(screen.Height)
            Case HORZSIZE
                Return CShort(screen.Width / (0.25 * 14.5))
            Case VERTSIZE
                Return CShort(screen.Height / (0.25 * 21.25))
        End Select
        Return 0
    End Function

    ''' <summary>The last pointer position, in stylus units of the scale GetDeviceCaps gives.</summary>
    Public Function GetMouseMovePoints(ByRef pt As NTreeView.Point, ByVal ct As Short, ByRef ct2 As Short) As Boolean
        Dim horzScale As Double = GetDeviceCaps(IntPtr.Zero, HORZRES) / (GetDeviceCaps(IntPtr.Zero, HORZSIZE) * 145 / 10)
        Dim vertScale As Double = GetDeviceCaps(IntPtr.Zero, VERTRES) / (GetDeviceCaps(IntPtr.Zero, VERTSIZE) * 2125 / 100)
        pt.x = CInt(Control.MousePosition.X / horzScale)
        pt.y = CInt(Control.MousePosition.Y / vertScale)
        ct2 = 1
        Return True
    End Function

    Public Function GetDC(ByVal hWnd As Integer) As IntPtr
        ' Every window gets the same fixed handle. Windows returns a device context for the given
        ' window.
        Return New IntPtr(1)
    End Function

    Public Function ReleaseDC(ByVal hWnd As Integer, ByVal hDC As IntPtr) As Short
        Return 1
    End Function

    Public Function ScreenToClient(ByVal hWnd As IntPtr, ByRef pt As NTreeView.Point) As Integer
        Dim window As Control = Control.FromHandle(hWnd)
        If window Is Nothing Then Return 0
        Dim client As Point = window.PointToClient(New Point(pt.x, pt.y))
        pt.x = client.X
        pt.y = client.Y
        Return 1
    End Function

#End Region

End Module
