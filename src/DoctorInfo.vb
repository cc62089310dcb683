' Shows one Doctor element from the shared XML document, loads its attributes into labels and its
' Notes text into a text box, and writes each later edit straight back to the document and file.
' Display must be called after construction: it finds the element by Id, fills the fields while
' populatingForm blocks save-back, then builds the status bar, which sets the FrameTop offset that
' all later layout reads. Label TextChanged handlers save attributes at once, while notes are
' saved through m_Tmr and flushed on Closing. Layout is redone on Resize and on input panel
' changes, and a scroll bar slides Frame1 on the first tab.
Imports OpenNETCF.WinAPI.Core

Public Class DoctorInfo

    ''' <summary>
    ''' Shared clipboard and undo helper, taken from gClipBoard in Load and released on Closing; its
    ''' UndoStatusChanged event drives the enabled state of the undo button.
    ''' </summary>
    Private WithEvents oUndo As ClipBoard

    Private m_fntReg As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Private m_fntBld As Font = New Font("Tahoma", 8, FontStyle.Bold)

    Private hook As MessageHook

#Region " Line Controls "
    ''' <summary>
    ''' Underlines drawn beneath each data label; PositionLine sizes each one to its label, and each
    ''' is handed to the edit-control positioning helper with its label.
    ''' </summary>
    Friend lnName As Line
    Friend lnAddress As Line
    Friend lnOfficePhone As Line
    Friend lnMobilePhone As Line
    Friend lnPager As Line
    Friend lnFax As Line
    Friend StatBarLine As Line

    ''' <summary>
    ''' Called from the constructor before bInitialized is set. Field lines are parented to Frame1
    ''' so they move with it when it scrolls; the divider belongs to StatBarFrame and gets its real
    ''' coordinates in SetupStatusBar.
    ''' </summary>
    Private Sub InitializeLines()
        ' Instantiate & position
        lnName = New Line()
        lnName.Parent = Frame1
        lnAddress = New Line()
        lnAddress.Parent = Frame1
        lnOfficePhone = New Line()
        lnOfficePhone.Parent = Frame1
        lnMobilePhone = New Line()
        lnMobilePhone.Parent = Frame1
        lnPager = New Line()
        lnPager.Parent = Frame1
        lnFax = New Line()
        lnFax.Parent = Frame1

        ' Create status bar divider line
        StatBarLine = New Line(0, 0, 100, 0)
        StatBarLine.Parent = StatBarFrame
    End Sub
#End Region

#Region " Local variables "
    ''' <summary>
    ''' Offset below the status bar: StatBarFrame.Height (20 once SetupStatusBar has run) when the
    ''' bar is shown, otherwise 0. Frame placement, scroll bar geometry and scrolling all subtract
    ''' or add it.
    ''' </summary>
    Private FrameTop As Integer
    ' Pass control to DateTimePicker if user presses Enter.
    Private OtherControl As System.Windows.Forms.Control
    ' Just for select date time control
    Private oDatePicker As DateTimePickerControl.DateTimePicker
    Private oCmbInput As ComboBox
    ''' <summary>
    ''' Doctor element being shown, set by Display and the target of every attribute and notes save;
    ''' stays Nothing if no element matched.
    ''' </summary>
    Public oNode As Object
    ''' <summary>
    ''' Name captured when lblName gains focus; lblName_TextChanged uses it as the old value when
    ''' renaming Prescription references. It is also passed to HideControl.
    ''' </summary>
    Private oldValue As String
    ''' <summary>
    ''' Starts True so TextChanged events raised while text is being loaded are not saved back;
    ''' ProcessDoctorXMLNode turns it off when loading ends.
    ''' </summary>
    Private populatingForm As Boolean = True
    Private IsClosing As Boolean
    ''' <summary>
    ''' Resize can fire before the constructor finishes; the Resize handler checks this flag so it
    ''' never lays out frames and lines that do not exist yet.
    ''' </summary>
    Private bInitialized As Boolean = False
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        modDialog.DockTabsAndToolBar(TabControl1, ToolBar1)

        'Instantiate & position line controls
        InitializeLines()

        IsClosing = False
        ' Must be the last statement in the constructor..
        bInitialized = True
    End Sub

    ''' <summary>
    ''' PositionFrame1Fields must run before ResizeFrames, because Frame1's height is taken from
    ''' lblFax.Bottom, which the positioning sets.
    ''' </summary>
    Private Sub DoctorInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oUndo = gClipBoard
        PositionFrame1Fields()
        ResizeFrames()
        SetupToolbar()
    End Sub

    Private Sub DoctorInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        ' From here on the Resize and input-panel handlers return early, so disabling the input
        ' panel below does not relayout a closing form.
        IsClosing = True
        oUndo = Nothing

        'Save notes after timer... Need to make sure they are saved even if timer hasn't kicked in yet
        If m_Tmr.Enabled Then
            ' Timer stopped first so a pending Tick cannot save the notes a second time after this
            ' direct save.
            m_Tmr.Enabled = False

            'dont wait for timer - save it right after form closes
            XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)
        End If

        'Close the virtual inputpanel if it is visible
        InputPanel1.Enabled = False
    End Sub
    ''' <summary>
    ''' Returns the user to the main form with focus on its tree view.
    ''' </summary>
    Private Sub DoctorInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        MainForm.Show()
        MainForm.TreeViewCtl1.Focus()
    End Sub
    Private Sub DoctorInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If IsClosing Then
            Exit Sub
        End If
        If Not bInitialized Then
            Exit Sub
        End If
        ' RefreshStatusBar resets FrameTop, so it runs before ResizeFrames, which places the
        ' frames and scroll bar from that value.
        RefreshStatusBar()
        ResizeFrames()

        ' Manage VScroll1 bar.
        If TabControl1.SelectedIndex = 0 Then
            ' Scrolling is needed only when Frame1 reaches below the visible page area. Example:
            ' page height 250, FrameTop 20, Frame1.Bottom 260; since 260 > 230 the bar is shown.
            If Frame1.Bottom > TabControl1.TabPages(0).ClientSize.Height - FrameTop Then
                VScroll1.Visible = True
            Else
                VScroll1.Visible = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Any open in-place editor is hidden before switching. Tab 0 shows the fields and rewinds the
    ''' scroll bar; tab 1 shows the notes with the caret at the end so typing appends.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        Select Case TabControl1.SelectedIndex
            Case 0
                If Frame1.Bottom > TabControl1.TabPages(0).ClientSize.Height - FrameTop Then
                    VScroll1.Visible = True
                Else
                    VScroll1.Visible = False
                End If
                ShowFrame(Frame1, 0, FrameTop)
                ' If the value changes, ValueChanged puts Frame1.Top back at FrameTop.
                VScroll1.Value = 0
            Case 1
                OtherControl = Notes
                PositionSpecialControl(OtherControl)
                ShowFrame(Frame2, 0, FrameTop)
                Notes.Focus()
                Notes.SelectionStart = Len(Notes.Text)
                VScroll1.Visible = False
        End Select
    End Sub

    Private Sub oUndo_UndoStatusChanged() Handles oUndo.UndoStatusChanged
        ' Button 3 is the undo button, as set up in SetupToolbar.
        ToolBar1.Buttons(3).Enabled = oUndo.CanUndo
    End Sub

    ''' <summary>
    ''' Buttons are matched by reference. Each command is handed to the shared oUndo helper;
    ''' Notes_GotFocus makes Notes its Control.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        If e.Button Is btnCut Then
            oUndo.Cut()
        ElseIf e.Button Is btnCopy Then
            oUndo.Copy()
        ElseIf e.Button Is btnPaste Then
            oUndo.Paste()
        ElseIf e.Button Is btnUndo Then
            oUndo.Undo()
        End If
    End Sub

    ''' <summary>
    ''' Frame1 moves up by the scroll value. Example: FrameTop 20 and Value 48 give Frame1.Top =
    ''' -28, hiding its top 48 pixels under the status bar.
    ''' </summary>
    Private Sub VScroll1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        ' This code allows the user to see the data even if the form is
        ' to small to fit on screen.
        Frame1.Top = FrameTop - VScroll1.Value

    End Sub
    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged

        If Not IsClosing Then
            ' Reruns the Resize handler so the tab control shrinks or grows around the soft
            ' keyboard.
            Me.OnResize(e)
        End If
    End Sub

#Region " ********** Private Procedures **********"

    ''' <summary>
    ''' True only when the notes contain a non-blank character, so "   " counts as no notes.
    ''' RefreshStatusBar uses it to decide whether to draw the notes icon.
    ''' </summary>
    Private Function HasNotes() As Boolean
        '********************************************************************************
        ' Tasks:	This procedure determines whether the notes field holds any text
        '
        ' Parms:	none
        '
        ' Returns:	Boolean
        '********************************************************************************
        Dim bRet As Boolean
        If Len(Notes.Text) > 0 And Not Trim(Notes.Text) = "" Then
            bRet = True
        Else
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Icons come from the main form's image list. Undo starts disabled until oUndo reports that
    ''' something can be undone.
    ''' </summary>
    Private Sub SetupToolbar()
        '********************************************************************************
        ' Tasks:	Sets the imagelist and icons for the toolbar
        '			(cut, copy, paste and undo)
        ' Parms:	none
        '********************************************************************************
        ToolBar1.ImageList = MainForm.iconList
        ToolBar1.Buttons(0).ImageIndex = ICON_INDEX_CUT
        ToolBar1.Buttons(1).ImageIndex = ICON_INDEX_COPY
        ToolBar1.Buttons(2).ImageIndex = ICON_INDEX_PASTE
        ToolBar1.Buttons(3).ImageIndex = ICON_INDEX_UNDO
        ToolBar1.Buttons(3).Enabled = False
    End Sub
    ''' <summary>
    ''' Lays out a 20-pixel bar across the form: divider on its bottom pixel row (Y = 19), logo at
    ''' (2,2) and the name label to its right. Display calls it after the fields are loaded, since
    ''' the bar shows the doctor name. It ends by setting FrameTop and repainting the indicators.
    ''' </summary>
    Private Sub SetupStatusBar()
        StatBarFrame.Top = 0
        StatBarFrame.Left = 0
        StatBarFrame.Height = 20
        StatBarFrame.Width = Me.Width

        ' Position and size horizontal divider line
        StatBarLine.Visible = False
        StatBarLine.X1 = StatBarFrame.Left
        StatBarLine.X2 = StatBarFrame.Width
        StatBarLine.Y1 = StatBarFrame.Height - 1
        StatBarLine.Y2 = StatBarLine.Y1
        StatBarLine.Visible = True

        ' Paint bitmaps
        pbPocketRx.Image = MainForm.iconList.Images(ICON_INDEX_POCKETRX)

        ' Position and size Pocket Rx image
        pbPocketRx.Location = New Point(2, 2)
        pbPocketRx.Size = New Size(16, 16)

        ' Position and size statusbar name
        PositionField(lblStatBarName, "n", 1, 2, 1, 0, 100)
        ' Left is an Integer, so the sum is rounded: logo at left 2, width 16 gives 2 + 16 + 1.75
        ' = 19.75, stored as 20.
        lblStatBarName.Left = pbPocketRx.Left + pbPocketRx.Width + 1.75

        ' Position and size statusbar colon seperator
        lblColon.Top = lblStatBarName.Top
        lblColon.Location = New Point((lblStatBarName.Right), lblStatBarName.Top)
        lblColon.Height = 16
        If AppSupport.ShowStatusBar Then
            StatBarFrame.Visible = True

            FrameTop = StatBarFrame.Height
        Else
            StatBarFrame.Visible = False

            FrameTop = 0
        End If

        RefreshStatusBar()

    End Sub

    ''' <summary>
    ''' Hides the bar while rebuilding it. Truncates the doctor name to 136 pixels with an ellipsis,
    ''' redraws the indicator bitmap, then restores visibility and FrameTop from ShowStatusBar. Runs
    ''' on resize, on name change and when the notes go from empty to non-empty or back.
    ''' </summary>
    Private Sub RefreshStatusBar()

        Dim gr As Graphics
        Dim ix As Integer

        StatBarFrame.Visible = False

        ' Position and size statusbar name
        lblStatBarName.Visible = False
        lblStatBarName.Width = 136
        ' A Graphics object from the form is needed to measure the text for truncation; it is
        ' disposed at once.
        Dim grText As Graphics = CreateGraphics()
        lblStatBarName.Text = TruncateStringWithEllipsis(Me.lblName.Text, lblStatBarName, grText)
        grText.Dispose()
        lblStatBarName.Visible = True
        lblColon.Left = lblStatBarName.Left + lblStatBarName.Width + 1
        lblColon.Visible = False

        ' The indicator strip starts 1.75 pixels after the colon and fills the rest of the bar
        ' width; its height is 3 less than the bar, so 17 for a 20-pixel bar.
        pbStatusBar.Location = New Point(lblColon.Left + lblColon.Width + 1.75, StatBarFrame.Top + 2)
        pbStatusBar.Size = New Size(StatBarFrame.Width - (lblColon.Left + lblColon.Width + 1.75), StatBarFrame.Height - 3)

        ' Position and paint statusbar icons.
        ' For Doctor form we only need notes indicator.
        If pbStatusBar.Image Is Nothing Then
            pbStatusBar.Image = New System.Drawing.Bitmap(pbStatusBar.Width, pbStatusBar.Height)
        End If
        gr = System.Drawing.Graphics.FromImage(pbStatusBar.Image)
        ' Cleared on every refresh so the notes icon disappears once the notes become blank.
        gr.Clear(SystemColors.Window)
        gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_DOCTORS), 0, 0)

        ix = 1
        If HasNotes() Then
            ' Indicators are 20 pixels apart. Slot 0 always holds the doctor icon, and the notes icon
            ' goes in slot 1 at x = 20.
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_NOTES), ix * 20, 0)
            ix += 1
        End If
        gr.Dispose()

        If AppSupport.ShowStatusBar Then
            StatBarFrame.Visible = True

            FrameTop = StatBarFrame.Height
        Else
            StatBarFrame.Visible = False

            FrameTop = 0
        End If
    End Sub

    ''' <summary>
    ''' The tab control fills the form, minus the input panel's height when the panel is up. Frame1
    ''' is sized to end 3 pixels below the last field. Frame2 fills tab page 1 below FrameTop, and
    ''' Notes extends one pixel past Frame2 at the top and bottom.
    ''' </summary>
    Private Sub ResizeFrames()
        ' Position and size Tab Control
        If InputPanel1.Enabled Then
            TabControl1.Height = Me.Height - InputPanel1.Bounds.Height + 1
        Else
            TabControl1.Height = Me.Height + 1
        End If

        ' Position and size Frame1
        Frame1.Location = New Point(0, FrameTop)
        Frame1.Size = New Size(TabControl1.TabPages(0).ClientSize.Width, lblFax.Bottom + 3)

        ' Position and size Frame2
        Frame2.Location = New Point(0, FrameTop)
        Frame2.Size = New Size(TabControl1.TabPages(1).ClientSize.Width, TabControl1.TabPages(1).ClientSize.Height - FrameTop)

        Notes.Location = New Point(0, -1)
        Notes.Size = New Size(Frame2.Width, Frame2.Height + 2)

        ' if the app is resized, adjust VScroll bar accordingly.
        MoveScrollbar(Me)
    End Sub

    ''' <summary>
    ''' Pins the scroll bar to the form's right edge below the status bar, spanning the visible page
    ''' height. Maximum is Frame1's height less the input panel's height: 300 and 80 give a range of
    ''' 0 to 220, stepped 24 per arrow click and 48 per page.
    ''' </summary>
    Private Sub MoveScrollbar(ByVal aForm As Form)
        VScroll1.Left = aForm.Width - VScroll1.Width
        VScroll1.Top = FrameTop
        VScroll1.Height = TabControl1.TabPages(0).ClientSize.Height - FrameTop

        ' rescale the VScroll bar.
        VScroll1.Minimum = 0
        VScroll1.Maximum = Frame1.Size.Height - InputPanel1.Bounds.Height
        VScroll1.LargeChange = 48
        VScroll1.SmallChange = 24
        ' ResizeFrames has put Frame1 back at the top, so the scroll bar goes back there too.
        VScroll1.Value = 0
    End Sub

    ''' <summary>
    ''' Hides both panels, then shows and places the one requested, so only one of Frame1 and Frame2
    ''' is visible afterwards.
    ''' </summary>
    Private Sub ShowFrame(ByVal aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)
        Frame1.Visible = False
        Frame2.Visible = False

        aFrame.Visible = True
        aFrame.Location = New Point(X, Y)
    End Sub

    ''' <summary>
    ''' Looks among the form's direct controls for the focused one. If its Top is beyond the form
    ''' height, Frame1 is moved up so the control's bottom ends 20 pixels inside, and the scroll
    ''' value is synced, capped at Maximum. Example: Top 400, Height 20, Frame1.Top 20, form height
    ''' 300 give newY = 160, so Frame1.Top becomes -140 and Value 140.
    ''' </summary>
    Private Sub MakeControlVisible()
        Dim ctl As Control
        Dim ix As Integer
        Dim newY As Integer

        For ix = 0 To Me.Controls.Count - 1
            On Error Resume Next
            'Might have to do something better here to determine if the control has focus without an error.
            On Error GoTo 0
            If Me.Controls(ix).Focused Then
                ctl = Me.Controls(ix)
                If ctl.Top > Me.Height Then
                    newY = ctl.Top + Frame1.Top - Me.Height + ctl.Height + 20
                    Frame1.Top -= newY
                    If -Frame1.Top < VScroll1.Maximum Then
                        VScroll1.Value = -Frame1.Top
                    Else
                        VScroll1.Value = VScroll1.Maximum
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each row places a caption ("n") and a data label ("d") with PositionField, then fits the
    ''' underline to the data label. The address label is made 26 pixels taller, and from row 3 on
    ''' the fourth argument rises from 7 to 33, a difference that matches those 26 pixels.
    ''' </summary>
    Private Sub PositionFrame1Fields()
        '********************************************************************************
        ' Tasks:	Positions static and dynamic text fields.
        '
        ' Parms:	none
        '
        ' Mods:
        '********************************************************************************
        ' Static Text Fields:
        PositionField(Label1, "n", 1, 7, 1, 0, 100) '--> Physician
        PositionField(lblName, "d", 1, 7, 1, 0, 100)
        PositionLine(lnName, lblName)
        PositionField(Label2, "n", 2, 7, 1, 0, 100) '--> Address
        PositionField(lblAddress, "d", 2, 7, 1, 0, 100)
        With lblAddress
            .Height = .Height + 26
        End With
        PositionLine(lnAddress, lblAddress)
        PositionField(Label3, "n", 3, 33, 1, 0, 100) '--> Office Phone:
        PositionField(lblOfficePhone, "d", 3, 33, 1, 0, 100)
        PositionLine(lnOfficePhone, lblOfficePhone)
        PositionField(Label4, "n", 4, 33, 1, 0, 100) '--> Mobile Phone:
        PositionField(lblMobilePhone, "d", 4, 33, 1, 0, 100)
        PositionLine(lnMobilePhone, lblMobilePhone)
        PositionField(Label5, "n", 5, 33, 1, 0, 100) '--> Pager:
        PositionField(lblPager, "d", 5, 33, 1, 0, 100)
        PositionLine(lnPager, lblPager)
        PositionField(Label6, "n", 6, 33, 1, 0, 100) '--> Fax:
        PositionField(lblFax, "d", 6, 33, 1, 0, 100)
        PositionLine(lnFax, lblFax)

    End Sub
    ''' <summary>
    ''' Copies the label's bounds into the line through Bds, hiding the line while its geometry
    ''' changes.
    ''' </summary>
    Private Sub PositionLine(ByVal ln As Line, ByVal lbl As Label)
        ln.Visible = False
        ln.Bds = lbl.Bounds
        ln.Visible = True
    End Sub

#End Region

#Region " ********** Public Procedures **********"
    ''' <summary>
    ''' If no Doctor element has this Id, a message box appears and the fields stay unfilled. Notes
    ''' is cleared first so a record without a Notes element shows empty notes. The status bar is
    ''' then set up, and Frame1 is shown at the FrameTop that setup has just set.
    ''' </summary>
    Public Sub Display(ByRef oXML As Xml.XmlDocument, ByVal Id As String)
        '********************************************************************************
        ' Tasks:	Display doctor info
        '
        ' Parms:	oXML = XmlDocument object
        '			Id = unique identifier
        '
        ' Mods:
        '********************************************************************************
        oNode = XMLSupport.GetNodeByTagAttribValue(oXML, "Doctor", "Id", Id)
        If oNode Is Nothing Then
            MsgBox("Item not found.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        ' Set initial state of Notes indicator
        Notes.Text = ""
        ProcessDoctorXMLNode(oNode)
        SetupStatusBar()

        ' Display doctor basics
        ShowFrame(Frame1, 0, FrameTop)
    End Sub

    ''' <summary>
    ''' Copies the known attributes (Name, Address, Office_Phone, Mobile_Phone, Pager, Fax) into
    ''' their labels; other attribute names are ignored. It recurses into each child that has
    ''' children, and a text node whose parent is named Notes becomes the notes text. Every
    ''' recursive call sets populatingForm back to False when it returns, so the attribute labels
    ''' are filled before the child loop begins.
    ''' </summary>
    Private Sub ProcessDoctorXMLNode(ByRef oXMLNode As Xml.XmlNode)
        '********************************************************************************
        ' Tasks:	Recursive procedure for parsing the doctor XML node. Its
        '			attributes and notes are loaded into the screen fields.
        '
        ' Parms:	oXMLNode
        '
        ' Mods:
        '********************************************************************************
        Dim ix As Integer
        Dim oXMLAttr As Xml.XmlAttribute
        Dim oXMLNd As Xml.XmlNode
        Dim str As String
        populatingForm = True
        If oXMLNode.NodeType = Xml.XmlNodeType.Element Then
            For ix = 0 To oXMLNode.Attributes.Count - 1
                oXMLAttr = oXMLNode.Attributes(ix)
                Select Case oXMLAttr.Name
                    Case "Name"
                        Me.lblName.Text = oXMLAttr.Value
                    Case "Address"
                        Me.lblAddress.Text = oXMLAttr.Value
                    Case "Office_Phone"
                        Me.lblOfficePhone.Text = oXMLAttr.Value
                    Case "Mobile_Phone"
                        Me.lblMobilePhone.Text = oXMLAttr.Value
                    Case "Pager"
                        Me.lblPager.Text = oXMLAttr.Value
                    Case "Fax"
                        Me.lblFax.Text = oXMLAttr.Value
                End Select
            Next
        End If

        For Each oXMLNd In oXMLNode.ChildNodes
            If oXMLNd.ChildNodes.Count > 0 Then
                ProcessDoctorXMLNode(oXMLNd)
            End If
            If oXMLNd.NodeType = Xml.XmlNodeType.Text Then
                str = oXMLNd.ParentNode.Name
                Select Case str
                    Case "Notes"
                        Me.Notes.Text = oXMLNd.Value
                End Select
            End If
        Next
        populatingForm = False
    End Sub
#End Region

#Region " ********** Event Handlers **********"
    ''' <summary>
    ''' Saves the new name, updates the selected tree item and the status bar name, then rewrites
    ''' every Prescription's Doctor value from oldValue to the new name so references stay linked.
    ''' </summary>
    Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Name", lblName.Text, gFileName)
            MainForm.tvSelectedItemUpdate(lblName.Text)
            RefreshStatusBar()

            'Fix up rest of data file
            XMLSupport.UpdateNameValue(gXML, gFileName, "Prescription", "Doctor", oldValue, lblName.Text)
        End If
    End Sub
    Private Sub lblName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.GotFocus
        ' lblName_TextChanged renames the records that still carry this name.
        oldValue = lblName.Text
        PositionEditControl(editBox, lblName, lnName)
    End Sub
    ''' <summary>
    ''' Each field's TextChanged handler saves only its own attribute, under the name that
    ''' ProcessDoctorXMLNode reads it from.
    ''' </summary>
    Private Sub lblAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Address", lblAddress.Text, gFileName)
        End If
    End Sub
    Private Sub lblAddress_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.GotFocus
        ' Address gets the multi-line editor to match its taller label.
        PositionMultiLineEditControl(multiLineEditBox, lblAddress, lnAddress)
    End Sub
    Private Sub lblOfficePhone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfficePhone.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Office_Phone", lblOfficePhone.Text, gFileName)
        End If
    End Sub
    Private Sub lblOfficePhone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfficePhone.GotFocus
        PositionEditControl(editBox, lblOfficePhone, lnOfficePhone)
    End Sub
    Private Sub lblMobilePhone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMobilePhone.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Mobile_Phone", lblMobilePhone.Text, gFileName)
        End If
    End Sub
    Private Sub lblMobilePhone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMobilePhone.GotFocus
        PositionEditControl(editBox, lblMobilePhone, lnMobilePhone)
    End Sub
    Private Sub lblPager_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPager.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Pager", lblPager.Text, gFileName)
        End If
    End Sub
    Private Sub lblPager_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPager.GotFocus
        PositionEditControl(editBox, lblPager, lnPager)
    End Sub
    Private Sub lblFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFax.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Fax", lblFax.Text, gFileName)
        End If
    End Sub
    Private Sub lblFax_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFax.GotFocus
        PositionEditControl(editBox, lblFax, lnFax)
    End Sub

    ''' <summary>
    ''' Notes length after the previous change, including changes made while loading; used to spot
    ''' empty/non-empty transitions.
    ''' </summary>
    Dim ab As Integer
    Private Sub Notes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.TextChanged


        Dim int As Integer = Len(Notes.Text)
        If Not populatingForm Then
            'save notes after timer exhausts...
            m_Tmr.Enabled = False ' Reset timer so user won't interrupt save on fast typists

            m_Tmr.Enabled = True
            ' The status bar is redrawn only when the length crosses zero: 0 to 1 or 5 to 0
            ' redraws, 3 to 4 does not. Unlike HasNotes, this length test counts spaces.
            If int = 0 And Not (ab = 0) Then
                RefreshStatusBar()
            ElseIf int > 0 And ab = 0 Then
                RefreshStatusBar()
            End If
        End If
        ab = int
    End Sub
    Private Sub Notes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.GotFocus

        ' Makes Notes the control that the toolbar's clipboard and undo commands act on.
        oUndo.Control = Notes
    End Sub

    ''' <summary>
    ''' Hides any open editor, then focuses the first Frame1 child whose bounds contain the click
    ''' point (in Frame1 coordinates). For a data label, its GotFocus handler then opens the editor
    ''' over it.
    ''' </summary>
    Private Sub Frame1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseUp

        Dim item As Control
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        For Each item In Frame1.Controls
            If item.Bounds.Contains(e.X, e.Y) Then
                item.Focus()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves the notes once the typing pause has lasted a full interval, then stops the timer so it
    ''' fires once per burst of edits.
    ''' </summary>
    Private Sub m_Tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Tmr.Tick
        XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)
        m_Tmr.Enabled = False
    End Sub
#End Region

    ''' <summary>
    ''' Marks the help request as handled and opens the help file at the doctorinfo anchor.
    ''' </summary>
    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)

        e.bHandled = True

        CreateProcess("peghelp.exe", "file:pocketrx.htm#doctorinfo")
    End Sub

End Class
