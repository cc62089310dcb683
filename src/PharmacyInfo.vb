''' <summary>
''' Shows one pharmacy record from the shared XML document as a two-tab form: a scrollable panel of
''' labelled fields and a notes page. Display finds the Pharmacy element by Id and fills the labels
''' and Notes from its attributes and its Notes text while populatingForm holds back saving. After
''' loading, each TextChanged handler writes its value back to that element through XMLSupport. A
''' timer delays saving Notes until typing pauses, and Closing flushes a pending save. FrameTop, set
''' by the status-bar routines, is the vertical offset that every layout routine reads, so the
''' status bar must be set up before frames and scrollbar are placed.
''' </summary>
Public Class PharmacyInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The lines must exist before Load calls PositionFrame1Fields, and bInitialized is set
        ' last so Resize events raised during construction return early.
        modDialog.DockTabsAndToolBar(TabControl1, ToolBar1)
        InitializeLines()
        IsClosing = False
        bInitialized = True
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' FrameTop is the top of the content frames: the status bar height (20) when it is shown, else
    ''' 0.
    ''' </summary>
    Private hook As MessageHook
    Private FrameTop As Integer
    Private OtherControl As Control
    Private oDatePicker As DateTimePickerControl.DateTimePicker
    Private oCmbInput As ComboBox
    ''' <summary>
    ''' The Pharmacy element set by Display; every save on this form targets it.
    ''' </summary>
    Private oNode As Object
    ''' <summary>
    ''' The name as it was when lblName got focus, used to rename the records that refer to it.
    ''' </summary>
    Private oldValue As String
    ''' <summary>
    ''' Starts True so TextChanged events raised while the designer sets up controls do not save
    ''' anything.
    ''' </summary>
    Private populatingForm As Boolean = True
    Private IsClosing As Boolean
    Private bInitialized As Boolean = False
    Private m_fntReg As New Font("Tahoma", 8, FontStyle.Regular)
    Private m_fntBld As New Font("Tahoma", 8, FontStyle.Bold)
    Friend lnName As Line
    Friend lnAddress As Line
    Friend lnPharmacyID As Line
    Friend lnPharmacist As Line
    Friend lnTelephone As Line
    Friend lnFax As Line
    Friend lnWebsite As Line
    Friend StatBarLine As Line

    Friend WithEvents m_Tmr As System.Windows.Forms.Timer
    Private WithEvents oUndo As ClipBoard

    Private Sub InitializeLines()
        lnName = New Line
        lnName.Parent = Me.Frame1
        lnAddress = New Line
        lnAddress.Parent = Me.Frame1
        lnPharmacyID = New Line
        lnPharmacyID.Parent = Me.Frame1
        lnPharmacist = New Line
        lnPharmacist.Parent = Me.Frame1
        lnTelephone = New Line
        lnTelephone.Parent = Me.Frame1
        ' PositionFrame1Fields later sets Bds on this line, like the others.
        lnFax = New Line(Me.lblFax.Left - 2, Me.lblFax.Bottom, Me.lblFax.Right, Me.lblFax.Bottom)
        lnFax.Parent = Me.Frame1
        lnWebsite = New Line
        lnWebsite.Parent = Me.Frame1
        StatBarLine = New Line
        StatBarLine.Parent = Me.StatBarFrame
    End Sub

    Private Sub PharmacyInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The shared clipboard helper, whose UndoStatusChanged event drives the Undo button.
        oUndo = gClipBoard
        PositionFrame1Fields()
        ResizeFrames()
        SetupToolbar()
        TabControl1.SelectedIndex = 0
        Me.Text = "PocketRx"

    End Sub

    Private Sub PharmacyInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The inline editors go through HideControl first, then IsClosing is set before the input
        ' panel is disabled, so its EnabledChanged handler does not trigger a resize.
        modDialog.HideControl(Me.editBox, Me.multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        IsClosing = True
        oUndo = Nothing
        ' A running timer means Notes changed since the last save, so the text is saved now
        ' instead of on the next Tick.
        If Me.m_Tmr.Enabled() Then
            m_Tmr.Enabled() = False
            XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)
        End If
        InputPanel1.Enabled = False
    End Sub

    Private Sub PharmacyInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Globals.MainForm.Show()
        Globals.MainForm.TreeViewCtl1.Focus()
    End Sub

    Private Sub PharmacyInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Resize can fire while closing or before construction ends, when controls and lines are
        ' not ready.
        If IsClosing Then
            Exit Sub
        End If
        If Not bInitialized Then
            Exit Sub
        End If

        RefreshStatusBar()
        ResizeFrames()
        If TabControl1.SelectedIndex = 0 Then
            ' The scrollbar is shown only when the last field reaches below the visible area. For
            ' example, lblWebsite.Bottom 250, page height 240 and FrameTop 20 give 250 > 220, so
            ' it is shown.
            If Me.lblWebsite.Bottom > Me.TabControl1.TabPages(0).ClientSize.Height - FrameTop Then
                Me.VScroll1.Visible() = True
            Else
                Me.VScroll1.Visible() = False
            End If
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        Select Case TabControl1.SelectedIndex
            Case 0
                If Me.lblWebsite.Bottom > Me.TabControl1.TabPages(0).ClientSize.Height - FrameTop Then
                    Me.VScroll1.Visible() = True
                Else
                    Me.VScroll1.Visible() = False
                End If
                ' Scrolling returns to the top whenever the fields tab is shown again.
                ShowFrame(Me.Frame1, 0, FrameTop)
                VScroll1.Value() = 0
            Case 1
                OtherControl = Notes
                modDialog.PositionSpecialControl(OtherControl)
                ShowFrame(Me.Frame2, 0, FrameTop)
                Me.Notes.Focus()
                ' Putting SelectionStart at the text length places the caret after the existing
                ' notes.
                Me.Notes.SelectionStart() = Len(Notes.Text)
                Me.VScroll1.Visible() = False
        End Select
    End Sub

    Private Sub VScroll1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        ' The frame moves up by the scroll value. FrameTop 20 and value 48 put its top at -28.
        Frame1.Top() = FrameTop - VScroll1.Value
    End Sub

    Private Sub oUndo_UndoStatusChanged() Handles oUndo.UndoStatusChanged
        ' Toolbar button 3 holds the Undo icon, as set in SetupToolbar.
        Me.ToolBar1.Buttons.Item(3).Enabled = oUndo.CanUndo
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        If e.Button Is Me.btnCut Then
            oUndo.Cut()
        ElseIf e.Button Is Me.btnCopy Then
            oUndo.Copy()
        ElseIf e.Button Is Me.btnPaste Then
            oUndo.Paste()
        ElseIf e.Button Is Me.btnUndo Then
            oUndo.Undo()
        End If

    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        If Not IsClosing Then
            ' Raising OnResize runs PharmacyInfo_Resize, so the tab control shrinks or grows
            ' around the input panel.
            Me.OnResize(e)
        End If
    End Sub

    Private Function HasNotes() As Boolean
        ' Whitespace-only notes count as no notes, so they add no notes icon to the status bar.
        Return (Len(Notes.Text) > 0) And Not Trim(Notes.Text) = ""
    End Function

    Private Sub SetupToolbar()
        Me.ToolBar1.ImageList = Globals.MainForm.iconList
        Me.ToolBar1.Buttons.Item(0).ImageIndex = ICON_INDEX_CUT
        Me.ToolBar1.Buttons.Item(1).ImageIndex = ICON_INDEX_COPY
        Me.ToolBar1.Buttons.Item(2).ImageIndex = ICON_INDEX_PASTE
        Me.ToolBar1.Buttons.Item(3).ImageIndex = ICON_INDEX_UNDO
    End Sub

    Private Sub SetupStatusBar()
        Me.StatBarFrame.Top = 0
        Me.StatBarFrame.Left = 0
        ' The bar is 20 pixels high, with its line drawn along the bottom row at y = 19.
        Me.StatBarFrame.Height = 20
        Me.StatBarFrame.Width = Me.Width
        Me.StatBarLine.X1 = Me.StatBarFrame.Left
        Me.StatBarLine.X2 = Me.StatBarFrame.Width
        Me.StatBarLine.Y1 = Me.StatBarFrame.Height - 1
        Me.StatBarLine.Y2 = Me.StatBarLine.Y1
        Me.pbPocketRx.Image = MainForm.iconList.Images(ICON_INDEX_POCKETRX)
        Me.pbPocketRx.Location = New Point(2, 2)
        Me.pbPocketRx.Size = New Size(16, 16)
        modDialog.PositionField(lblStatBarName, "n", 1, 2, 1, 0, 100)
        ' Icon left 2 plus width 16 plus 1.75 gives 19.75, which becomes 20 when stored in the
        ' integer Left.
        Me.lblStatBarName.Left = Me.pbPocketRx.Left + Me.pbPocketRx.Width + 1.75
        Me.lblColon.Top = Me.lblStatBarName.Top
        Me.lblColon.Location = New Point(Me.lblStatBarName.Right, Me.lblStatBarName.Top)
        Me.lblColon.Height = 16
        ' ShowStatusBar decides whether the content starts below the bar (FrameTop 20) or at the
        ' top (FrameTop 0).
        If ShowStatusBar() Then
            Me.StatBarFrame.Visible = True
            FrameTop = Me.StatBarFrame.Height
        Else
            Me.StatBarFrame.Visible = False
            FrameTop = 0
        End If
        RefreshStatusBar()
    End Sub

    Private Sub RefreshStatusBar()

        Dim g As Graphics
        Dim idx As Integer

        ' The bar stays hidden while it is rebuilt. The name is then cut with an ellipsis to fit a
        ' fixed 136-pixel label.
        Me.StatBarFrame.Visible = False
        Me.lblStatBarName.Visible = False
        Me.lblStatBarName.Width = 136

        g = Me.CreateGraphics
        Me.lblStatBarName.Text = modDialog.TruncateStringWithEllipsis(Me.lblName.Text, Me.lblStatBarName, g)
        g.Dispose()
        Me.lblStatBarName.Visible = True
        Me.lblColon.Left = lblStatBarName.Left + lblStatBarName.Width + 1
        ' The colon label stays hidden but still sets the spacing: the icon strip starts 1.75
        ' pixels after its right edge and fills the rest of the bar width.
        Me.lblColon.Visible = False
        Me.pbStatusBar.Location = New Point(Me.lblColon.Left + Me.lblColon.Width + 1.75, Me.StatBarFrame.Top + 1)
        Me.pbStatusBar.Size = New Size(Me.StatBarFrame.Width - (Me.lblColon.Left + Me.lblColon.Width + 1.75), Me.StatBarFrame.Height - 3)

        ' The bitmap is made only once, at the strip size of the first call, and is cleared and
        ' redrawn each time.
        If pbStatusBar.Image Is Nothing Then pbStatusBar.Image = New Bitmap(pbStatusBar.Width, pbStatusBar.Height)
        g = Graphics.FromImage(pbStatusBar.Image)
        g.Clear(SystemColors.Window)
        ' The pharmacy icon sits at x = 0. Each further icon goes 20 pixels to the right, so the
        ' notes icon lands at x = 20.
        g.DrawImage(MainForm.iconList.Images(ICON_INDEX_PHARMACY), 0, 0)
        idx = 1

        If HasNotes() Then
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_NOTES), idx * 20, 0)
            idx += 1
        End If
        g.Dispose()

        ' FrameTop is set again here because RefreshStatusBar also runs alone from Resize and the
        ' TextChanged handlers.
        If ShowStatusBar() Then
            Me.StatBarFrame.Visible = True
            FrameTop = Me.StatBarFrame.Height
        Else
            Me.StatBarFrame.Visible = False
            FrameTop = 0
        End If

    End Sub

    Private Sub ResizeFrames()

        ' While the input panel is up, the tab control shrinks by its height so the content stays
        ' above it.
        If InputPanel1.Enabled Then
            Me.TabControl1.Height = Me.Height - InputPanel1.Bounds.Height + 1
        Else
            Me.TabControl1.Height = Me.Height + 1
        End If
        Me.Frame1.Location = New Point(0, FrameTop)
        ' Frame1 is 6 pixels taller than the bottom of the last field, so every row fits inside
        ' it.
        Me.Frame1.Size = New Size(Me.TabControl1.TabPages(0).ClientSize.Width, Me.lblWebsite.Bottom + 6)
        Me.Frame2.Location = New Point(0, FrameTop)
        Me.Frame2.Size = New Size(Me.TabControl1.TabPages(1).ClientSize.Width, Me.TabControl1.TabPages(1).ClientSize.Height - FrameTop)
        ' Notes starts at -1 and is 2 pixels taller than Frame2, so it overlaps each frame edge by
        ' one pixel.
        Me.Notes.Location = New Point(0, -1)
        Me.Notes.Size = New Size(Me.Frame2.Width, Me.Frame2.Height + 2)
        MoveScrollbar(Me)
    End Sub

    Private Sub MoveScrollbar(ByRef aForm As Form)
        Me.VScroll1.Left = aForm.Width - Me.VScroll1.Width
        Me.VScroll1.Top = FrameTop
        Me.VScroll1.Height = Me.TabControl1.TabPages(0).ClientSize.Height - FrameTop
        Me.VScroll1.Minimum = 0
        ' The scroll range is the frame height less the input panel height, and the position goes
        ' back to the top on every layout.
        Me.VScroll1.Maximum = Me.Frame1.Size.Height - InputPanel1.Bounds.Height
        Me.VScroll1.LargeChange = 48
        Me.VScroll1.SmallChange = 24
        Me.VScroll1.Value = 0
    End Sub

    Private Sub ShowFrame(ByRef aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)
        ' Both frames are hidden first, so only the requested one is visible afterwards.
        Me.Frame1.Visible = False
        Me.Frame2.Visible = False
        aFrame.Visible = True
        aFrame.Location = New Point(X, Y)
    End Sub

    Private Sub MakeControlVisible()

        Dim intCounter As Integer
        Dim aControl As Control
        Dim intScroll As Integer

        ' Looks for the focused control among the form's controls. If its Top is below the form,
        ' Frame1 moves up so the control's bottom sits 20 pixels inside the form. Errors on each
        ' control are ignored.
        For intCounter = 0 To Me.Controls.Count - 1
            On Error Resume Next
            If Me.Controls(intCounter).Focused() Then
                aControl = Me.Controls(intCounter)
                With aControl
                    If .Top > Me.Height Then
                        ' For example, Top 300, Frame1.Top 20, form height 268 and control height
                        ' 20 give 300 + 20 - 268 + 20 + 20 = 92. Frame1.Top becomes -72 and the
                        ' scrollbar shows 72, capped at Maximum.
                        intScroll = .Top + Me.Frame1.Top - Me.Height + .Height + 20
                        Me.Frame1.Top = Me.Frame1.Top - intScroll
                        If -Me.Frame1.Top < Me.VScroll1.Maximum Then
                            Me.VScroll1.Value = -Me.Frame1.Top
                        Else
                            Me.VScroll1.Value = Me.VScroll1.Maximum
                        End If
                    End If
                End With
            End If
            On Error GoTo 0
        Next

    End Sub

    Private Sub PositionFrame1Fields()

        ' The Static flag keeps the field layout from being redone on later loads of this same
        ' instance.
        Static bDone As Object = False

        If Not bDone Then
            bDone = True
            ' Rows 1 to 7 each pair a caption ("n") with its value label ("d"), and each value
            ' gets an underline matched to its bounds.
            modDialog.PositionField(Label1, "n", 1, 7, 1, 0, 100)
            modDialog.PositionField(lblName, "d", 1, 7, 1, 0, 100)
            PositionLine(lnName, lblName)
            modDialog.PositionField(Label2, "n", 2, 7, 1, 0, 100)
            modDialog.PositionField(lblAddress, "d", 2, 7, 1, 0, 100)
            ' The address label gets 26 extra pixels so it has room for more than one line of
            ' text.
            lblAddress.Height = lblAddress.Height + 26
            PositionLine(lnAddress, lblAddress)
            modDialog.PositionField(Me.Label3, "n", 3, 33, 1, 0, 100)
            modDialog.PositionField(Me.lblPharmacyID, "d", 3, 33, 1, 0, 100)
            PositionLine(Me.lnPharmacyID, lblPharmacyID)
            modDialog.PositionField(Me.Label4, "n", 4, 33, 1, 0, 100)
            modDialog.PositionField(Me.lblPharmacist, "d", 4, 33, 1, 0, 100)
            PositionLine(Me.lnPharmacist, lblPharmacist)
            modDialog.PositionField(Me.Label5, "n", 5, 33, 1, 0, 100)
            modDialog.PositionField(Me.lblTelephone, "d", 5, 33, 1, 0, 100)
            PositionLine(Me.lnTelephone, lblTelephone)
            modDialog.PositionField(Me.Label6, "n", 6, 33, 1, 0, 100)
            modDialog.PositionField(Me.lblFax, "d", 6, 33, 1, 0, 100)
            PositionLine(Me.lnFax, lblFax)
            modDialog.PositionField(Me.Label7, "n", 7, 33, 1, 0, 100)
            modDialog.PositionField(Me.lblWebsite, "d", 7, 33, 1, 0, 100)
            PositionLine(Me.lnWebsite, lblWebsite)
            Me.Frame1.Location = New Point(0, FrameTop)
            ' Frame1 is sized the same way as in ResizeFrames, for use before the first resize.
            Me.Frame1.Size = New Size(Me.TabControl1.TabPages(0).ClientSize.Width, Me.lblWebsite.Bottom + 6)
        End If

    End Sub

    Private Sub PositionLine(ByRef ln As Line, ByRef lbl As Label)
        ' The line is hidden while its bounds move and shown again afterwards.
        ln.Visible = False
        ln.Bds = lbl.Bounds()
        ln.Visible = True
    End Sub

    Public Sub Display(ByRef oXML As System.Xml.XmlDocument, ByVal Id As String)
        ' Looks up the Pharmacy element whose Id attribute matches. If none is found, the user
        ' sees a message and the form keeps its current contents.
        oNode = XMLSupport.GetNodeByTagAttribValue(oXML, "Pharmacy", "Id", Id)
        If oNode Is Nothing Then
            MsgBox("Item not found.", MsgBoxStyle.ApplicationModal, "Error")
            Return
        End If
        ' Notes is cleared first because ProcessPharmacyXMLNode sets it only when a Notes text
        ' node exists.
        Notes.Text() = ""
        ProcessPharmacyXMLNode(oNode)
        ' The status bar is set up after the fields are filled, because it reads lblName and
        ' HasNotes.
        SetupStatusBar()
        RefreshStatusBar()
        Me.ShowFrame(Frame1, 0, FrameTop)
    End Sub

    Private Sub ProcessPharmacyXMLNode(ByVal oXMLNode As System.Xml.XmlNode)

        populatingForm = True

        If oXMLNode.NodeType = System.Xml.XmlNodeType.Element Then
            Dim intCounter As Integer
            Dim aNode As Xml.XmlAttribute
            ' Each known attribute fills its label. Any other attribute name is ignored.
            For intCounter = 0 To oXMLNode.Attributes.Count - 1
                aNode = oXMLNode.Attributes(intCounter)
                Select Case aNode.Name
                    Case "Name"
                        lblName.Text() = aNode.Value()
                    Case "Address"
                        lblAddress.Text() = aNode.Value()
                    Case "Pharmacy_ID"
                        lblPharmacyID.Text() = aNode.Value()
                    Case "Pharmacist"
                        lblPharmacist.Text() = aNode.Value()
                    Case "Telephone"
                        lblTelephone.Text() = aNode.Value()
                    Case "Fax"
                        lblFax.Text() = aNode.Value()
                    Case "Website"
                        lblWebsite.Text() = aNode.Value()
                End Select
            Next
        End If

        Dim oNewNode As Xml.XmlNode
        ' Recurses into child elements that have children. A text node is used only when its
        ' parent is Notes. For <Pharmacy><Notes>abc</Notes></Pharmacy>, the recursion into Notes
        ' finds the text "abc" and puts it in Notes.
        For Each oNewNode In oXMLNode.ChildNodes
            If oNewNode.ChildNodes.Count > 0 Then
                ProcessPharmacyXMLNode(oNewNode)
            End If
            If oNewNode.NodeType = Xml.XmlNodeType.Text Then
                Dim sParent As String
                sParent = oNewNode.ParentNode.Name
                Select Case sParent
                    Case "Notes"
                        Notes.Text() = oNewNode.Value()
                End Select
            End If
        Next

        populatingForm = False

    End Sub

    Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        ' Saves the new name, renames the selected tree item, redraws the truncated status-bar
        ' name, and changes Prescription records whose Pharmacy equals oldValue to the new name.
        XMLSupport.SaveAttribute(gXML, oNode, "Name", lblName.Text(), gFileName)
        Globals.MainForm.tvSelectedItemUpdate(lblName.Text)
        Me.RefreshStatusBar()
        XMLSupport.UpdateNameValue(gXML, gFileName, "Prescription", "Pharmacy", oldValue, lblName.Text)
    End Sub

    Private Sub lblName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.GotFocus
        ' lblName_TextChanged renames the records that still carry this name.
        oldValue = lblName.Text
        ' The shared single-line editor is placed over the label and its underline.
        modDialog.PositionEditControl(editBox, lblName, lnName)
    End Sub

    Private Sub lblAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Address", lblAddress.Text(), gFileName)
    End Sub

    Private Sub lblAddress_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.GotFocus
        ' The address uses the multi-line editor because its label is taller.
        modDialog.PositionMultiLineEditControl(multiLineEditBox, lblAddress, lnAddress)
    End Sub

    Private Sub lblPharmacyID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPharmacyID.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Pharmacy_ID", lblPharmacyID.Text(), gFileName)
    End Sub

    Private Sub lblPharmacyID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPharmacyID.GotFocus
        modDialog.PositionEditControl(editBox, lblPharmacyID, lnPharmacyID)
    End Sub

    Private Sub lblPharmacist_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPharmacist.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Pharmacist", lblPharmacist.Text(), gFileName)
    End Sub

    Private Sub lblPharmacist_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPharmacist.GotFocus
        modDialog.PositionEditControl(editBox, lblPharmacist, lnPharmacist)
    End Sub

    Private Sub lblTelephone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTelephone.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Telephone", lblTelephone.Text(), gFileName)
    End Sub

    Private Sub lblTelephone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTelephone.GotFocus
        modDialog.PositionEditControl(editBox, lblTelephone, lnTelephone)
    End Sub

    Private Sub lblFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFax.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Fax", lblFax.Text(), gFileName)
    End Sub

    Private Sub lblFax_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFax.GotFocus
        modDialog.PositionEditControl(editBox, lblFax, lnFax)
    End Sub

    Private Sub lblWebsite_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWebsite.TextChanged
        If populatingForm Then
            Exit Sub
        End If
        XMLSupport.SaveAttribute(gXML, oNode, "Website", lblWebsite.Text(), gFileName)

    End Sub

    Private Sub lblWebsite_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWebsite.GotFocus
        modDialog.PositionEditControl(editBox, lblWebsite, lnWebsite)
    End Sub

    Private Sub Notes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.TextChanged
        Static intLength As Integer
        Dim intNewLength As Integer
        intNewLength = Len(Notes.Text)
        If Not populatingForm Then
            ' Disabling and re-enabling the timer starts its interval over, so Notes is saved
            ' once, one interval after the last keystroke.
            m_Tmr.Enabled() = False
            m_Tmr.Enabled() = True
            ' The status bar is redrawn only when the text goes from empty to non-empty or back,
            ' since only then can the notes icon appear or go.
            If (intNewLength = 0) And (Not intLength = 0) Then
                Me.RefreshStatusBar()
            ElseIf (intNewLength > 0) And (intLength = 0) Then
                Me.RefreshStatusBar()
            End If
        End If
        ' The previous length is recorded even while populating, so the first edit after a load
        ' compares with the loaded text.
        intLength = intNewLength
    End Sub

    Private Sub Notes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.GotFocus
        ' Points the clipboard helper at Notes, so the toolbar Cut, Copy, Paste and Undo act on
        ' it.
        oUndo.Control = Notes
    End Sub

    Private Sub Frame1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseUp
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        Dim ctl As Control
        ' The click point is in Frame1's coordinates, the same space as its children's Bounds. The
        ' first child under it gets focus, and that child's GotFocus handler places the editor.
        For Each ctl In Frame1.Controls
            If ctl.Bounds.Contains(e.X, e.Y) Then
                ctl.Focus()
                Exit For
            End If
        Next
    End Sub

    Private Sub m_Tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Tmr.Tick
        ' Saves once and stops the timer, so each burst of typing causes one save.
        XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text(), gFileName)
        m_Tmr.Enabled() = False
    End Sub

    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' Marking the event handled and starting peghelp.exe opens the help page at this screen's
        ' anchor.
        e.bHandled = True
        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#pharmacyinfo")
    End Sub

End Class
