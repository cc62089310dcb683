''' <summary>
''' Gives one attached TextBox its own cut, copy, paste and one-step undo, moving text through the
''' Windows clipboard as Unicode with native calls. Cut and Paste save the current text in
''' undostring before editing, and Undo puts it back. bInternalChange wraps each Text assignment
''' made in Cut, Paste and Undo, so the TextChanged handler counts only other edits as undoable.
''' UndoStatusChanged fires whenever CanUndo may have changed.
''' </summary>
Public Class ClipBoard

    Public Event UndoStatusChanged()

    ' API Declarations


    Private Const CF_TEXT As Integer = 1
    Private Const CF_UNICODETEXT As Integer = 13

    ''' <summary>
    ''' LocalAlloc flag for fixed, zero-filled memory, so the byte after the copied text is already
    ''' a null terminator.
    ''' </summary>
    Private Const LPTR As Integer = &H40
    Private Const MAXSIZE As Integer = 2048



    Private WithEvents ctrl As TextBox
    Private copystring As String
    Private undostring As String
    Private bUndo As Boolean = False
    Private bInternalChange As Boolean = False


    Public WriteOnly Property Control() As TextBox
        Set(ByVal NewCtrl As TextBox)

            ctrl = NewCtrl
            If Not ctrl Is Nothing Then
                undostring = ctrl.Text
                bUndo = False
                RaiseEvent UndoStatusChanged()
            End If

        End Set
    End Property

    Public ReadOnly Property CanUndo() As Boolean
        Get
            Return bUndo
        End Get
    End Property

    Public Sub Cut()

        Dim CopyPtr As Integer
        Dim copysize As Integer
        Dim remaining As String
        Dim frombeginning As Integer

        If ctrl Is Nothing Then Return

        undostring = ctrl.Text
        bUndo = True
        If OpenClipboard(0) Then
            frombeginning = ctrl.SelectionStart
            ' Text with the selection removed; for "abcdef" with SelectionStart 1 and
            ' SelectionLength 3 this is "aef", and the caret goes back to 1.
            remaining = ctrl.Text.Substring(0, ctrl.SelectionStart) & ctrl.Text.Substring(ctrl.SelectionStart + ctrl.SelectionLength)
            EmptyClipboard()
            copysize = Len(ctrl.SelectedText)
            ' Two bytes for each UTF-16 character plus the terminating null; a 5-character
            ' selection takes 12 bytes.
            CopyPtr = LocalAlloc(LPTR, (copysize + 1) * 2)
            CopyPtr = wcscpy(CopyPtr, ctrl.SelectedText)
            SetClipboardData(CF_UNICODETEXT, CopyPtr)
            bInternalChange = True
            ctrl.Text = remaining
            ctrl.SelectionStart = frombeginning
            bInternalChange = False
            CloseClipboard()

        End If

        RaiseEvent UndoStatusChanged()

    End Sub
    Public Sub Copy()

        Dim CopyPtr As Integer
        Dim copysize As Integer

        If ctrl Is Nothing Then Return
        If OpenClipboard(0) Then
            Dim endpos As Integer = ctrl.SelectionStart + ctrl.SelectionLength
            EmptyClipboard()
            copysize = Len(ctrl.SelectedText)
            CopyPtr = LocalAlloc(LPTR, (copysize + 1) * 2)
            CopyPtr = wcscpy(CopyPtr, ctrl.SelectedText)
            SetClipboardData(CF_UNICODETEXT, CopyPtr)
            CloseClipboard()
            ' Moving the caret to the end of the copied range collapses the selection.
            ctrl.SelectionStart = endpos
        End If

    End Sub

    Public Sub Paste()

        Dim pasteptr As Integer
        Dim frombeginning As Integer

        If ctrl Is Nothing Then Return

        undostring = ctrl.Text

        bUndo = True
        bInternalChange = True
        If OpenClipboard(0) Then
            frombeginning = ctrl.SelectionStart
            ' Preallocated buffer that wcsncpy writes into, taking at most MAXSIZE characters and
            ' filling the rest with nulls, so the text ends at the first null.
            copystring = Space(MAXSIZE)
            pasteptr = GetClipboardData(CF_UNICODETEXT)
            If pasteptr Then
                wcsncpy(copystring, pasteptr, MAXSIZE)
                copystring = Split(copystring, vbNullChar)(0)
            Else
                copystring = ""
            End If
            frombeginning += Len(copystring)
            ' For "abcdef" with SelectionStart 2, SelectionLength 2 and "XY" on the clipboard,
            ' this gives "abXYef" with the caret at 4.
            ctrl.Text = ctrl.Text.Substring(0, ctrl.SelectionStart) & copystring & ctrl.Text.Substring(ctrl.SelectionStart + ctrl.SelectionLength)
            CloseClipboard()
            ctrl.SelectionStart = frombeginning
        End If
        bInternalChange = False
        RaiseEvent UndoStatusChanged()

    End Sub
    Public Sub Undo()

        If ctrl Is Nothing Then Return

        bUndo = False
        bInternalChange = True
        ' Only one level is kept, so CanUndo stays False until the next Cut, Paste or outside
        ' edit.
        ctrl.Text = undostring
        bInternalChange = False

        RaiseEvent UndoStatusChanged()

    End Sub

    Private Sub ctrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrl.TextChanged
        If Not bInternalChange Then
            ' Typed edits turn undo on without refreshing undostring, so Undo returns to the text
            ' saved at the last Cut, Paste or Control assignment.
            bUndo = True
            RaiseEvent UndoStatusChanged()
        End If
    End Sub
End Class
