' Shows one patient's record from an XML document and writes each edit back to it: attribute
' values appear in labels on the first tab, and the Allergies, Med_Condition and Notes text
' appears in text boxes on three other tabs. Display finds the Patient element by Id and fills the
' controls through ProcessPatientXMLNode with populatingForm raised, so the TextChanged handlers
' do not save while loading. After that, each label change saves its attribute at once, while text
' box edits restart m_Tmr, and the three elements are saved on its tick or when the form closes.
' FrameTop is the height of the optional status bar and offsets all four frames and the scroll
' bar. RefreshStatusBar redoes that layout and redraws the icon strip.
Option Explicit On 

Imports InTheHand.PocketOutlook
Imports System.Xml

Public Class PatientInfo

    Dim hook As MessageHook
    ''' <summary>
    ''' Vertical offset where the frames and scroll bar start: the status bar height (20) when
    ''' AppSupport.ShowStatusBar is on, otherwise 0, set by SetupStatusBar and RefreshStatusBar.
    ''' </summary>
    Private FrameTop As Integer
    ''' <summary>
    ''' The text box of the selected tab (1 to 3), handed to modDialog.PositionSpecialControl.
    ''' </summary>
    Private OtherControl As Control
    ''' <summary>
    ''' Combo used to edit lblSex; it is set to oCmbInput1 when tab 0 is selected.
    ''' </summary>
    Private oCmbInput As ComboBox
    ''' <summary>
    ''' The Patient element being shown; every SaveAttribute and SaveElement call writes under it,
    ''' so it must be set by Display before any edit.
    ''' </summary>
    Private oNode As XmlNode
    ''' <summary>
    ''' Holds the name as it was when lblName got focus, used as the old value when renaming linked
    ''' Prescription and Policy records.
    ''' </summary>
    Private oldValue As String
    ''' <summary>
    ''' While True, the TextChanged handlers skip all saving; it is True from construction until the
    ''' first ProcessPatientXMLNode finishes.
    ''' </summary>
    Private populatingForm As Boolean
    ''' <summary>
    ''' IsClosing and bInitialized make the Resize handler return early during construction and
    ''' after closing starts.
    ''' </summary>
    Dim IsClosing As Boolean
    Dim bInitialized As Boolean = False
    Dim m_fntReg As New Font("Tahoma", 8, FontStyle.Regular)
    Dim m_fntBld As New Font("Tahoma", 8, FontStyle.Bold)

    ''' <summary>
    ''' Debounce timer for the three text boxes: each edit turns it off and on again, and its tick
    ''' saves all three elements once.
    ''' </summary>
    Friend WithEvents m_Tmr As Timer
    ''' <summary>
    ''' Shared clipboard helper taken from gClipBoard in Load; its UndoStatusChanged event drives
    ''' the toolbar's undo button.
    ''' </summary>
    Private WithEvents oUndo As ClipBoard

    ''' <summary>
    ''' Lines drawn on Frame1 under each data label; PositionLine gives each the bounds of its
    ''' label.
    ''' </summary>
    Friend lnName As Line
    Friend lnSex As Line
    Friend lnAddress As Line
    Friend lnDateOfBirth As Line
    Friend lnTelephone As Line
    Friend lnSSN As Line
    Friend lnEmgContact As Line
    Friend lnEmgPhone As Line
    Friend StatBarLine As Line

    ''' <summary>
    ''' populatingForm is raised before InitializeComponent so that text assigned by the designer
    ''' does not trigger saves while oNode is still Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        populatingForm = True
        InitializeComponent()
        modDialog.DockTabsAndToolBar(TabControl1, ToolBar1)

        ' Add any initialization after the InitializeComponent() call
        InitializeLines()
        ' Both helpers run after InitializeComponent because they add controls to Frame1 and
        ' StatBarFrame, which it creates.
        InitializeDatePickers()
        IsClosing = False
        ' Set last, so Resize events raised while the form is being built do nothing.
        bInitialized = True
    End Sub

    Friend WithEvents oDatePicker As DateTimePickerControl.DateTimePicker

    ''' <summary>
    ''' The date picker starts hidden and off-screen at (-100, -100) inside Frame1; it is only
    ''' passed to modDialog.HideControl in this form.
    ''' </summary>
    Private Sub InitializeDatePickers()
        oDatePicker = New DateTimePickerControl.DateTimePicker
        oDatePicker.Visible = False
        oDatePicker.Location = New System.Drawing.Point(-100, -100)
        oDatePicker.Size = New System.Drawing.Size(128, 20)
        oDatePicker.Format = DateTimePickerControl.DateTimePickerFormat.Short
        oDatePicker.Font = m_fntReg
        Me.Frame1.Controls.Add(oDatePicker)
    End Sub

    ''' <summary>
    ''' Field lines are parented to Frame1, so they move with it when it scrolls; StatBarLine
    ''' belongs to the status bar frame instead.
    ''' </summary>
    Private Sub InitializeLines()
        lnName = New Line
        lnName.Parent = Frame1
        lnSex = New Line
        lnSex.Parent = Frame1
        lnAddress = New Line
        lnAddress.Parent = Frame1
        lnDateOfBirth = New Line
        lnDateOfBirth.Parent = Frame1
        lnTelephone = New Line
        lnTelephone.Parent = Frame1
        lnSSN = New Line
        lnSSN.Parent = Frame1
        lnEmgContact = New Line
        lnEmgContact.Parent = Frame1
        lnEmgPhone = New Line
        lnEmgPhone.Parent = Frame1
        StatBarLine = New Line
        StatBarLine.Parent = StatBarFrame
    End Sub

    ''' <summary>
    ''' PositionFrame1Fields must run before SetupStatusBar, because RefreshStatusBar sizes Frame1
    ''' from lblEmgPhone.Bottom and copies lblName into the status bar.
    ''' </summary>
    Private Sub PatientInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oUndo = gClipBoard
        TabControl1.Size = Me.ClientSize
        PositionFrame1Fields()
        SetupStatusBar()
        SetupToolbar()
        TabControl1.SelectedIndex = 0
        Me.Text = "PocketRx"

    End Sub

    ''' <summary>
    ''' Setting IsClosing before InputPanel1 is disabled matters: disabling raises EnabledChanged,
    ''' which calls OnResize, and the Resize handler returns at once when IsClosing is set.
    ''' </summary>
    Private Sub PatientInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        modDialog.HideControl(Me.editBox, Me.multiLineEditBox, Me.oCmbInput, Me.oDatePicker, Me.oldValue)
        IsClosing = True
        oUndo = Nothing

        ' An enabled timer means a text box edit has not been saved yet, so the three elements are
        ' written now instead of on the tick.
        If m_Tmr.Enabled Then
            m_Tmr.Enabled = False
            XMLSupport.SaveElement(gXML, oNode, "Notes", Me.Notes.Text, gFileName)
            XMLSupport.SaveElement(gXML, oNode, "Med_Condition", Me.MedCond.Text, gFileName)
            XMLSupport.SaveElement(gXML, oNode, "Allergies", Me.Allergies.Text, gFileName)
        End If
        Me.InputPanel1.Enabled = False
    End Sub


    Private Sub PatientInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        MainForm.Show()
        MainForm.TreeViewCtl1.Focus()
    End Sub

    ''' <summary>
    ''' On tab 0 the scroll bar shows only when the last field overflows the page; for example, with
    ''' a page height of 250 and FrameTop of 20 it appears once lblEmgPhone.Bottom passes 230.
    ''' </summary>
    Private Sub PatientInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If IsClosing Then Exit Sub
        If bInitialized = False Then
            Exit Sub
        End If
        MakeControlVisible()
        RefreshStatusBar()
        If TabControl1.SelectedIndex = 0 Then
            If lblEmgPhone.Bottom > TabControl1.TabPages.Item(0).ClientSize.Height - FrameTop Then
                Me.VScroll1.Visible = True
            Else
                Me.VScroll1.Visible = False
            End If
        End If

    End Sub

#Region " Menu clicks "


    ''' <summary>
    ''' Every tab switch first passes the edit controls and oldValue to modDialog.HideControl, then
    ''' shows only the frame for the new tab at FrameTop.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        modDialog.HideControl(Me.editBox, Me.multiLineEditBox, Me.oCmbInput, Me.oDatePicker, Me.oldValue)
        Select Case TabControl1.SelectedIndex
            Case 0
                If lblEmgPhone.Bottom > TabControl1.TabPages.Item(0).ClientSize.Height - FrameTop Then
                    Me.VScroll1.Visible = True
                Else
                    Me.VScroll1.Visible = False
                End If
                Me.oCmbInput = oCmbInput1
                ShowFrame(Frame1, 0, FrameTop)
                ' Resetting the value raises ValueChanged when it was not 0, which moves Frame1
                ' back to FrameTop.
                VScroll1.Value = 0
            Case 1
                Me.VScroll1.Visible = False
                OtherControl = Allergies
                modDialog.PositionSpecialControl(OtherControl)
                ShowFrame(Frame2, 0, FrameTop)
                Allergies.Focus()
                ' Focus goes to the tab's text box with the caret after its last character, so
                ' typing appends.
                Allergies.SelectionStart = Len(Allergies.Text)
            Case 2
                Me.VScroll1.Visible = False
                OtherControl = MedCond
                modDialog.PositionSpecialControl(OtherControl)
                ShowFrame(Frame3, 0, FrameTop)
                MedCond.Focus()
                MedCond.SelectionStart = Len(MedCond.Text)
            Case 3
                Me.VScroll1.Visible = False
                OtherControl = Notes
                modDialog.PositionSpecialControl(OtherControl)
                ShowFrame(Frame4, 0, FrameTop)
                Notes.Focus()
                Notes.SelectionStart = Len(Notes.Text)
        End Select
    End Sub

    Private Sub VScroll1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        modDialog.HideControl(Me.editBox, Me.multiLineEditBox, Me.oCmbInput, Me.oDatePicker, Me.oldValue)
        ' Frame1 moves up by the scroll value; with FrameTop 20 and a value of 48 its top becomes
        ' -28.
        Frame1.Top = FrameTop - VScroll1.Value
    End Sub

    Private Sub oUndo_UndoStatusChanged() Handles oUndo.UndoStatusChanged
        ' Button index 3 is the undo button set up in SetupToolbar.
        ToolBar1.Buttons.Item(3).Enabled = oUndo.CanUndo
    End Sub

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

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        ' Showing or hiding the soft input panel runs the Resize handler, whose RefreshStatusBar
        ' resizes TabControl1 to fit above the panel.
        OnResize(e)
    End Sub

#End Region

#Region " Support "
    Private Function HasNotes() As Boolean
        ' True only when the text has a non-space character; both operands of And are always
        ' evaluated.
        Return Len(Me.Notes.Text) > 0 And Not (Trim(Me.Notes.Text) = "")
    End Function

    Private Function HasAllergyInfo()
        Return Len(Me.Allergies.Text) > 0 And Not (Trim(Me.Allergies.Text) = "")
    End Function

    Private Function HasMedHistInfo()
        Return Len(Me.MedCond.Text) > 0 And Not (Trim(Me.MedCond.Text) = "")
    End Function

    ''' <summary>
    ''' Buttons 0 to 3 get the cut, copy, paste and undo icons; ToolBar1_ButtonClick matches buttons
    ''' by reference, not by index.
    ''' </summary>
    Private Sub SetupToolbar()

        ToolBar1.ImageList = MainForm.iconList
        ToolBar1.Buttons(0).ImageIndex = ICON_INDEX_CUT
        ToolBar1.Buttons(1).ImageIndex = ICON_INDEX_COPY
        ToolBar1.Buttons(2).ImageIndex = ICON_INDEX_PASTE
        ToolBar1.Buttons(3).ImageIndex = ICON_INDEX_UNDO

    End Sub

    ''' <summary>
    ''' Builds a 20-pixel bar across the form with a line on its bottom row (y = 19) and the app
    ''' icon at (2, 2).
    ''' </summary>
    Private Sub SetupStatusBar()

        StatBarFrame.Top = 0
        StatBarFrame.Left = 0
        StatBarFrame.Height = 20
        StatBarFrame.Width = Me.Width

        StatBarLine.Visible = False
        StatBarLine.X1 = StatBarFrame.Left
        StatBarLine.X2 = StatBarFrame.Width
        StatBarLine.Y1 = StatBarFrame.Height - 1
        StatBarLine.Y2 = StatBarLine.Y1
        StatBarLine.Visible = True

        pbPocketRx.Image = MainForm.iconList.Images(ICON_INDEX_POCKETRX)
        pbPocketRx.Location = New Point(2, 2)
        pbPocketRx.Size = New Size(16, 16)

        modDialog.PositionField(lblStatBarName, "n", 1, 2, 1, 0, 100)
        ' Places the name label just after the icon: CInt(2 + 16 + 1.75) = 20.
        lblStatBarName.Left = CInt(pbPocketRx.Left + pbPocketRx.Width + 1.75)
        lblColon.Top = lblStatBarName.Top
        lblColon.Location = New Point(lblStatBarName.Right, lblStatBarName.Top)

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
    ''' Redoes the status bar and the layout of every frame; it is called after any change to the
    ''' name, sex, text box contents, form size or input panel.
    ''' </summary>
    Private Sub RefreshStatusBar()
        Dim g As Graphics
        Dim cnt As Integer

        StatBarFrame.Visible = False
        lblStatBarName.Visible = False
        ' The name is cut to fit 132 pixels, with an ellipsis added by
        ' modDialog.TruncateStringWithEllipsis.
        lblStatBarName.Width = 132

        g = Me.CreateGraphics()
        lblStatBarName.Text = modDialog.TruncateStringWithEllipsis(lblName.Text, lblStatBarName, g)
        g.Dispose()

        lblStatBarName.Visible = True
        lblColon.Left = lblStatBarName.Left + lblStatBarName.Width + 1
        lblColon.Visible = False

        pbStatusBar.Location = New Point(CInt(lblColon.Left + lblColon.Width + 1.75), StatBarFrame.Top + 2)
        pbStatusBar.Size = New Size(CInt(StatBarFrame.Width - (lblColon.Left + lblColon.Width + 1.75)), StatBarFrame.Height - 3)
        ' The bitmap is created only on the first call; later calls clear and redraw the same
        ' bitmap at its first size.
        If pbStatusBar.Image Is Nothing Then
            pbStatusBar.Image = New Bitmap(pbStatusBar.Width, pbStatusBar.Height)
        End If
        g = Graphics.FromImage(pbStatusBar.Image)
        g.Clear(System.Drawing.SystemColors.Window)

        ' Any value other than exactly "Female", including an empty one, draws the boy icon in
        ' slot 0.
        If lblSex.Text = "Female" Then
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_PATIENT_GIRL), 0, 0)
        Else
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_PATIENT_BOY), 0, 0)
        End If

        ' Icons sit in 20-pixel slots after the sex icon in the fixed order allergies, medical
        ' history, notes, skipping empty ones; with only notes filled, the notes icon lands at x =
        ' 20.
        cnt = 1
        If HasAllergyInfo() Then
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_PATIENT_ALLERGIES), cnt * 20, 0)
            cnt = cnt + 1
        End If
        If HasMedHistInfo() Then
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_PATIENT_MEDICAL_HISTORY), cnt * 20, 0)
            cnt = cnt + 1
        End If
        If HasNotes() Then
            g.DrawImage(MainForm.iconList.Images(ICON_INDEX_NOTES), cnt * 20, 0)
            cnt = cnt + 1
        End If
        g.Dispose()

        If AppSupport.ShowStatusBar Then
            StatBarFrame.Visible = True
            FrameTop = StatBarFrame.Height
        Else
            StatBarFrame.Visible = False
            FrameTop = 0
        End If

        If InputPanel1.Enabled Then
            ' The tab control loses the input panel's height while the panel is shown, so the
            ' fields stay above it.
            Me.TabControl1.Height = Me.Height - InputPanel1.Bounds.Height + 1
        Else
            Me.TabControl1.Height = Me.Height + 1
        End If

        Frame1.Location = New Point(0, FrameTop)
        ' Frame1 is as tall as its last field plus 3, so it can be taller than the page and is
        ' scrolled; Frames 2 to 4 just fill the page below FrameTop.
        Frame1.Size = New Size(Me.TabControl1.TabPages.Item(0).ClientSize.Width, lblEmgPhone.Bottom + 3)

        Frame2.Location = New Point(0, FrameTop)
        Frame2.Size = New Size(Me.TabControl1.TabPages.Item(1).ClientSize.Width, Me.TabControl1.TabPages.Item(1).ClientSize.Height - FrameTop)

        Frame3.Location = New Point(0, FrameTop)
        Frame3.Size = New Size(Me.TabControl1.TabPages.Item(2).ClientSize.Width, Me.TabControl1.TabPages.Item(2).ClientSize.Height - FrameTop)

        Frame4.Location = New Point(0, FrameTop)
        Frame4.Size = New Size(Me.TabControl1.TabPages.Item(3).ClientSize.Width, Me.TabControl1.TabPages.Item(3).ClientSize.Height - FrameTop)

        ' Each text box starts at y = -1 and is 2 pixels taller than its frame, so it overlaps the
        ' frame's top and bottom edges by one pixel.
        Allergies.Location = New Point(0, -1)
        Allergies.Size = New Size(Frame2.Width, Frame2.Height + 2)

        MedCond.Location = New Point(0, -1)
        MedCond.Size = New Size(Frame3.Width, Frame3.Height + 2)

        Notes.Location = New Point(0, -1)
        Notes.Size = New Size(Frame4.Width, Frame4.Height + 2)

        ' MoveScrollbar also resets the scroll value to 0, so each refresh returns Frame1 to the
        ' top.
        MoveScrollbar(Me)
    End Sub

    Private Sub MoveScrollbar(ByVal aForm As Form)
        VScroll1.Left = aForm.Width - VScroll1.Width
        VScroll1.Top = FrameTop
        VScroll1.Height = TabControl1.TabPages.Item(0).ClientSize.Height - FrameTop
        VScroll1.Minimum = 0
        ' The scroll range is Frame1's height less the input panel's height; for example, with a
        ' 300-pixel frame and an 80-pixel panel the maximum is 220.
        VScroll1.Maximum = Frame1.Size.Height - InputPanel1.Bounds.Height
        VScroll1.LargeChange = 48
        VScroll1.SmallChange = 24
        VScroll1.Value = 0
    End Sub

    ''' <summary>
    ''' Hides all four frames, then shows the one asked for at (X, Y), so exactly one frame is
    ''' visible afterwards.
    ''' </summary>
    Private Sub ShowFrame(ByVal aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)
        Frame1.Visible = False
        Frame2.Visible = False
        Frame3.Visible = False
        Frame4.Visible = False
        aFrame.Visible = True
        aFrame.Location = New Point(X, Y)
    End Sub

    ''' <summary>
    ''' Looks only at the form's direct child controls and stops at the first focused one.
    ''' </summary>
    Private Sub MakeControlVisible()
        Dim cnt As Integer
        Dim aCtl As Control
        Dim adj As Integer
        For cnt = 0 To Me.Controls.Count - 1
            'if we can't get it then it's a goner:
            On Error Resume Next : On Error GoTo 0
            If Me.Controls.Item(cnt).Focused Then
                aCtl = Me.Controls.Item(cnt)
                'see if we need to reposition:
                If aCtl.Top > Me.Height Then
                    adj = aCtl.Top + Frame1.Top - (Me.Height) + aCtl.Height + 20
                    Frame1.Top = Frame1.Top - adj
                    ' Setting the scroll value raises ValueChanged, which sets Frame1.Top to
                    ' FrameTop minus the new value, capped at VScroll1.Maximum.
                    If -Frame1.Top < VScroll1.Maximum Then
                        VScroll1.Value = -Frame1.Top
                    Else
                        VScroll1.Value = VScroll1.Maximum
                    End If
                End If
                Exit For
            End If
        Next cnt
    End Sub

    ''' <summary>
    ''' Each caption ("n") and data label ("d") pair shares a row number from 1 to 8; rows after the
    ''' address pass 33 instead of 7, which is 26 more, matching the 26 pixels added to lblAddress.
    ''' </summary>
    Private Sub PositionFrame1Fields()

        modDialog.PositionField(Label1, "n", 1, 7, 1, 0, 100)
        modDialog.PositionField(lblName, "d", 1, 7, 1, 0, 100)
        PositionLine(lnName, lblName)

        modDialog.PositionField(Label2, "n", 2, 7, 1, 0, 100)
        modDialog.PositionField(lblSex, "d", 2, 7, 1, 0, 100)
        PositionLine(lnSex, lblSex)

        modDialog.PositionField(Label3, "n", 3, 7, 1, 0, 100)
        modDialog.PositionField(lblAddress, "d", 3, 7, 1, 0, 100)
        lblAddress.Height = lblAddress.Height + 26
        PositionLine(lnAddress, lblAddress)

        modDialog.PositionField(Label6, "n", 4, 33, 1, 0, 100)
        modDialog.PositionField(lblDateOfBirth, "d", 4, 33, 1, 0, 100)
        PositionLine(lnDateOfBirth, lblDateOfBirth)

        modDialog.PositionField(Label4, "n", 5, 33, 1, 0, 100)
        modDialog.PositionField(lblTelephone, "d", 5, 33, 1, 0, 100)
        PositionLine(lnTelephone, lblTelephone)

        modDialog.PositionField(Label5, "n", 6, 33, 1, 0, 100)
        modDialog.PositionField(lblSSN, "d", 6, 33, 1, 0, 100)
        PositionLine(lnSSN, lblSSN)

        modDialog.PositionField(Label7, "n", 7, 33, 1, 0, 100)
        modDialog.PositionField(lblEmgContact, "d", 7, 33, 1, 0, 100)
        PositionLine(lnEmgContact, lblEmgContact)

        modDialog.PositionField(Label8, "n", 8, 33, 1, 0, 100)
        modDialog.PositionField(lblEmgPhone, "d", 8, 33, 1, 0, 100)
        PositionLine(lnEmgPhone, lblEmgPhone)

    End Sub

    ''' <summary>
    ''' The line is hidden while its bounds are set to the label's bounds, then shown again.
    ''' </summary>
    Private Sub PositionLine(ByVal ln As Line, ByVal lbl As Label)
        ln.Visible = False
        ln.Bds = lbl.Bounds
        ln.Visible = True
    End Sub

    ''' <summary>
    ''' The Id is matched against the Id attribute of Patient elements; when none matches, a message
    ''' box is shown and the form keeps whatever it showed before.
    ''' </summary>
    Public Sub Display(ByRef oXML As System.Xml.XmlDocument, ByVal Id As String)
        oNode = XMLSupport.GetNodeByTagAttribValue(oXML, "Patient", "Id", Id)
        If oNode Is Nothing Then
            MsgBox("Item not found.", MsgBoxStyle.OkOnly, "Error")
        Else
            ' The text boxes are emptied before loading so that a record without their text nodes
            ' does not show the previous patient's notes, allergies or conditions.
            Me.Notes.Text = ""
            Me.Allergies.Text = ""
            Me.MedCond.Text = ""
            ProcessPatientXMLNode(oNode)
            ' SetupStatusBar runs after the data is loaded, so the status bar shows the new name,
            ' sex icon and content icons.
            SetupStatusBar()
            ShowFrame(Me.Frame1, 0, FrameTop)
        End If
    End Sub

    ''' <summary>
    ''' Recursive walk: attributes with known names fill the labels and unknown ones are ignored;
    ''' child nodes that have children are walked too, and a text node fills a text box chosen by
    ''' its parent element's name.
    ''' </summary>
    Private Sub ProcessPatientXMLNode(ByRef oXMLNode As XmlNode)
        Dim cnt As Integer
        Dim oAttrib As XmlAttribute
        Dim xNode As XmlNode
        Dim aStr As String
        Dim aName As String

        populatingForm = True
        If oXMLNode.NodeType = XmlNodeType.Element Then
            'work thru attributes:
            For cnt = 0 To oXMLNode.Attributes.Count - 1
                oAttrib = oXMLNode.Attributes(cnt)
                aName = oAttrib.Name
                Select Case aName
                    Case "Name"
                        lblName.Text = oAttrib.Value
                    Case "SSN"
                        lblSSN.Text = oAttrib.Value
                    Case "Sex"
                        lblSex.Text = oAttrib.Value
                    Case "Address"
                        lblAddress.Text = oAttrib.Value
                    Case "Telephone"
                        lblTelephone.Text = oAttrib.Value
                    Case "Date_of_Birth"
                        lblDateOfBirth.Text = oAttrib.Value
                    Case "Emg_Contact"
                        lblEmgContact.Text = oAttrib.Value
                    Case "Emg_Phone"
                        lblEmgPhone.Text = oAttrib.Value
                End Select
            Next
        End If
        'process NON-attribute information:
        For Each xNode In oXMLNode.ChildNodes
            If xNode.ChildNodes.Count > 0 Then
                ' Each nested call raises populatingForm again before any text box is filled and
                ' lowers it when it returns, so every assignment during loading happens with the
                ' flag raised.
                ProcessPatientXMLNode(xNode)
            End If
            If xNode.NodeType = XmlNodeType.Text Then
                aStr = xNode.ParentNode.Name
                Select Case aStr
                    Case "Allergies"
                        Me.Allergies.Text = xNode.Value
                    Case "Med_Condition"
                        Me.MedCond.Text = xNode.Value
                    Case "Notes"
                        Me.Notes.Text = xNode.Value
                End Select
            End If
        Next
        populatingForm = False
    End Sub
#End Region

#Region " Events "

    ''' <summary>
    ''' Besides saving the Name attribute, a rename updates the selected tree item and status bar,
    ''' then changes the Patient value from oldValue to the new name in Prescription and Policy
    ''' records.
    ''' </summary>
    Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Name", Me.lblName.Text, gFileName)
            MainForm.tvSelectedItemUpdate(Me.lblName.Text)
            RefreshStatusBar()
            XMLSupport.UpdateNameValue(gXML, gFileName, "Prescription", "Patient", Me.oldValue, Me.lblName.Text)
            XMLSupport.UpdateNameValue(gXML, gFileName, "Policy", "Patient", Me.oldValue, Me.lblName.Text)
        End If
    End Sub

    Private Sub lblName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.GotFocus
        ' lblName_TextChanged renames the records that still carry this name.
        oldValue = lblName.Text
        modDialog.PositionEditControl(Me.editBox, Me.lblName, Me.lnName)
    End Sub

    Private Sub lblSex_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSex.TextChanged
        If populatingForm = False Then
            Dim aInt As Integer
            ' "Female" maps to 2 and anything else to 1; the same number is saved as the Image
            ' attribute and used for the tree item's icons.
            If Me.lblSex.Text = "Female" Then
                aInt = 2
            Else
                aInt = 1
            End If
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Sex", Me.lblSex.Text, gFileName)
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Image", aInt, gFileName)
            MainForm.tvSelectedItemUpdateImage(aInt, aInt)
            RefreshStatusBar()
        End If
    End Sub

    Private Sub lblSex_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSex.GotFocus
        ' The list is cleared before refilling, so repeated focus never duplicates the two
        ' choices.
        oCmbInput.Items.Clear()
        oCmbInput.Items.Add("Female")
        oCmbInput.Items.Add("Male")
        modDialog.PositionCboControl(oCmbInput, Me.lblSex, lnSex)
    End Sub

    Private Sub lblAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Address", Me.lblAddress.Text, gFileName)
        End If
    End Sub

    Private Sub lblAddress_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAddress.GotFocus
        ' The address is the only field edited with the multi-line box, matching its taller label.
        modDialog.PositionMultiLineEditControl(Me.multiLineEditBox, Me.lblAddress, Me.lnAddress)
    End Sub

    Private Sub lblTelephone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTelephone.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Telephone", Me.lblTelephone.Text, gFileName)
        End If
    End Sub

    Private Sub lblTelephone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTelephone.GotFocus
        modDialog.PositionEditControl(Me.editBox, Me.lblTelephone, lnTelephone)
    End Sub

    Private Sub lblSSN_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSSN.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "SSN", Me.lblSSN.Text, gFileName)
        End If
    End Sub

    Private Sub lblSSN_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSSN.GotFocus
        modDialog.PositionEditControl(Me.editBox, Me.lblSSN, lnSSN)
    End Sub

    Private Sub lblDateOfBirth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateOfBirth.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Date_of_Birth", Me.lblDateOfBirth.Text, gFileName)
        End If
    End Sub

    Private Sub lblDateOfBirth_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateOfBirth.GotFocus
        modDialog.PositionEditControl(Me.editBox, Me.lblDateOfBirth, lnDateOfBirth)
    End Sub

    Private Sub lblEmgContact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgContact.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Emg_Contact", Me.lblEmgContact.Text, gFileName)
        End If
    End Sub

    Private Sub lblEmgContact_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgContact.GotFocus
        modDialog.PositionEditControl(Me.editBox, Me.lblEmgContact, lnEmgContact)
    End Sub

    Private Sub lblEmgPhone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgPhone.TextChanged
        If populatingForm = False Then
            XMLSupport.SaveAttribute(gXML, Me.oNode, "Emg_Phone", Me.lblEmgPhone.Text, gFileName)
        End If
    End Sub

    Private Sub lblEmgPhone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgPhone.GotFocus
        modDialog.PositionEditControl(Me.editBox, Me.lblEmgPhone, lnEmgPhone)
    End Sub

    Dim previousAllergiesLength As Integer
    Private Sub Allergies_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Allergies.TextChanged
        Dim lngth As Integer = Len(Allergies.Text)
        If populatingForm = False Then
            ' Turning the timer off and on restarts its countdown, so saving waits until typing
            ' pauses.
            m_Tmr.Enabled = False
            m_Tmr.Enabled = True
            ' The status bar is redrawn only when the text goes from empty to non-empty or back,
            ' because only that changes which icons are drawn. previousAllergiesLength is updated
            ' even while populating, so after loading it matches the stored text.
            If lngth = 0 And previousAllergiesLength <> 0 Then
                RefreshStatusBar()
            ElseIf lngth > 0 And previousAllergiesLength = 0 Then
                RefreshStatusBar()
            End If
        End If
        previousAllergiesLength = lngth
    End Sub

    Private Sub Allergies_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Allergies.GotFocus
        ' Points the shared cut, copy, paste and undo commands at the text box that has focus.
        oUndo.Control = Allergies
    End Sub
    Dim previousMedCondLength As Integer

    Private Sub MedCond_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MedCond.TextChanged
        Dim lngth As Integer = Len(MedCond.Text)
        If populatingForm = False Then
            m_Tmr.Enabled = False
            m_Tmr.Enabled = True
            If lngth = 0 And previousMedCondLength <> 0 Then
                RefreshStatusBar()
            ElseIf lngth > 0 And previousMedCondLength = 0 Then
                RefreshStatusBar()
            End If
        End If
        previousMedCondLength = lngth
    End Sub

    Private Sub MedCond_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MedCond.GotFocus
        oUndo.Control = MedCond
    End Sub
    Dim previousNotesLength As Integer

    Private Sub Notes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.TextChanged
        Dim lngth As Integer = Len(Notes.Text)
        If populatingForm = False Then
            m_Tmr.Enabled = False
            m_Tmr.Enabled = True
            If lngth = 0 And previousNotesLength <> 0 Then
                RefreshStatusBar()
            ElseIf lngth > 0 And previousNotesLength = 0 Then
                RefreshStatusBar()
            End If
        End If
        previousNotesLength = lngth
    End Sub

    Private Sub Notes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.GotFocus
        oUndo.Control = Notes
    End Sub

    ''' <summary>
    ''' The click point is in Frame1 coordinates and must lie strictly inside a child's bounds, so a
    ''' click on an edge misses; the first matching child in Controls order gets focus, and its
    ''' GotFocus handler opens the editor.
    ''' </summary>
    Private Sub Frame1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseUp
        Dim Control As Control

        modDialog.HideControl(Me.editBox, Me.multiLineEditBox, Me.oCmbInput, Me.oDatePicker, Me.oldValue)
        For Each Control In Me.Frame1.Controls
            If e.Y < Control.Bottom And e.Y > Control.Top And e.X < Control.Right And e.X > Control.Left Then
                Control.Focus()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' One-shot save: all three elements are written, then the timer turns itself off until the
    ''' next edit.
    ''' </summary>
    Private Sub m_Tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Tmr.Tick
        XMLSupport.SaveElement(gXML, oNode, "Notes", Me.Notes.Text, gFileName)
        XMLSupport.SaveElement(gXML, oNode, "Med_Condition", Me.MedCond.Text, gFileName)
        XMLSupport.SaveElement(gXML, oNode, "Allergies", Me.Allergies.Text, gFileName)
        m_Tmr.Enabled = False
    End Sub

#End Region

#Region " Help Support "
    ''' <summary>
    ''' Marks the help request handled and opens the help viewer at this form's topic in
    ''' pocketrx.htm.
    ''' </summary>
    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        e.bHandled = True

        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#patientinfo")

    End Sub
#End Region

End Class
