' Shows and edits one prescription on four tab pages. Each of the first three pages holds a frame
' panel that the vertical scroll bar moves, and the fourth holds the Notes box. The fields
' editBox, oCmbInput and oDatePicker always point at the current page's input controls, and
' HideControl must commit any pending edit before a page change, a close or a calendar action. The
' flag bInitialized holds back resize work until Load has run. The flag bShouldReallyClose turns
' the first close into hiding the form and returning to MainForm. A status strip at the top is
' drawn from label contents and calendar state, and its height becomes FrameTop, the offset every
' frame is placed at.
Imports System.Xml
Partial Public Class PrescriptionInfo
    Inherits System.Windows.Forms.Form

    Private Sub PrescriptionInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The undo helper is the shared gClipBoard object, so its UndoStatusChanged event drives
        ' this form's Undo button.
        oUndo = gClipBoard
        ' Page 0 is selected first, so the active-editor fields start on the first page's
        ' controls.
        oDatePicker = oDatePicker1
        editBox = editBox1
        oCmbInput = oCmbInput1

        PositionFrame1Fields()
        SetupToolbar()

        'Set the first tab to active
        TabControl1.SelectedIndex = 0

        'Set to initialized to true, for resize to wait until
        'form has initially loaded
        bInitialized = True

        'Initialize the inputpanel enabled to true
        InputPanel1.Enabled = True

    End Sub
    Private Sub PrescriptionInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' If the pending edit cannot be committed the close is cancelled, so the user stays on the
        ' form with the edit still open.
        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = True Then
            ' This makes sure that notes are saved and exported one last time
            ' just prior to form close.
            If Me.m_Tmr.Enabled = True Then
                ' The timer is stopped before the final save so it cannot fire again once the form
                ' is going away.
                Me.m_Tmr.Enabled = False

                'Save the Notes to XML
                SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)

                ' Appointment notes are only updated when the prescription is in the calendar.
                If InCalendar(appPO, oidList) Then
                    UpdateAppointmentNotes(appPO, Notes.Text, oidList)
                End If
            End If
            ' This raises EnabledChanged while bShouldReallyClose is still False, so the form
            ' relayouts once more before it hides.
            InputPanel1.Enabled = False
            ' On the first close the close is cancelled and the form is only hidden. Setting the
            ' flag afterwards makes later Resize and EnabledChanged events do nothing.
            If Me.bShouldReallyClose = False Then
                e.Cancel = True
                MainForm.Show()
                MainForm.TreeViewCtl1.Focus()
                Me.Hide()
                Me.bShouldReallyClose = True
            End If
        Else
            e.Cancel = True
        End If

    End Sub

    Private Sub PrescriptionInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
    End Sub

    ''' <summary>
    ''' Skips layout before Load has finished and after the form has been hidden. While
    ''' bShowingMsgBox is set, exactly one resize is skipped and the flag is cleared.
    ''' </summary>
    Private Sub PrescriptionInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'If form is not initialized Or we should really close Then do nothing

        If Me.bInitialized = False Then
            Exit Sub
        End If
        If Me.bShouldReallyClose = True Then
            Exit Sub
        End If
        If Me.bShowingMsgBox Then
            Me.bShowingMsgBox = False
            Exit Sub
        End If

        ' RefreshStatusBar must run first because it sets FrameTop, which ResizeFrames and the
        ' scroll-bar check both read.
        RefreshStatusBar()
        ResizeFrames()
        HideOrShowScrollBarAsNeeded()
    End Sub

    Private Sub VScroll1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        If Me.bInitialized = False Then
            Exit Sub
        End If

        'Move the frames the amount the scroll bar has been moved
        Frame1.Top = FrameTop - VScroll1.Value
        ' Frames are shifted up by the scroll value. For example, FrameTop 20 and Value 48 give
        ' Top -28. Frame4 is not moved.
        Frame2.Top = FrameTop - VScroll1.Value
        Frame3.Top = FrameTop - VScroll1.Value
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If bDoNotChange Then
            bDoNotChange = False
            Exit Sub
        End If

        ' If the pending edit cannot be committed, the selection is forced back to the tab whose
        ' frame holds the edit box.
        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = False Then
            bDoNotChange = True
            ' This relies on the edit box sitting in a frame whose parent is a tab page.
            TabControl1.SelectedTab = editBox.Parent.Parent
            Exit Sub
        End If
        ' Resets to the first page's editors. The cases below override them per page, and page 2
        ' keeps oCmbInput1 because it sets no combo.
        editBox = editBox1
        oCmbInput = oCmbInput1
        oDatePicker = oDatePicker1

        Select Case TabControl1.SelectedIndex
            Case 0
                ShowFrame(Frame1, 0, FrameTop)
                HideOrShowScrollBarAsNeeded()
            Case 1
                Frame2.Visible = False
                PositionFrame2Fields()
                Frame2.Visible = True
                editBox = editBox2
                oCmbInput = oCmbInput2
                oDatePicker = oDatePicker2
                ShowFrame(Frame2, 0, FrameTop)
                HideOrShowScrollBarAsNeeded()
            Case 2
                Frame3.Visible = False
                PositionFrame3Fields()
                Frame3.Visible = True
                editBox = editBox3
                oDatePicker = oDatePicker3
                ShowFrame(Frame3, 0, FrameTop)
                HideOrShowScrollBarAsNeeded()
            Case 3
                ' The Notes page has no frame editors; OtherControl is pointed at the Notes box
                ' instead.
                OtherControl = Notes
                PositionSpecialControl(OtherControl)
                ShowFrame(Frame4, 0, FrameTop)

                ' Set the focus to the special control
                Notes.Focus()
                ' Puts the caret after the existing text so typing appends.
                Notes.SelectionStart = Len(Notes.Text)
                HideOrShowScrollBarAsNeeded()
        End Select
    End Sub

    Private Sub oUndo_UndoStatusChanged() Handles oUndo.UndoStatusChanged
        ' Button 3 is the Undo button, as set up in SetupToolbar.
        ToolBar1.Buttons(3).Enabled = oUndo.CanUndo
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
        ElseIf e.Button Is btnCalendarAdd Then

            ' The pending edit must commit and the status must be Active. Then
            ' ValidateScheduleFields and ScheduleWorksOutEven must both pass before a reminder is
            ' added. When either of those two fails, no message is shown from here.
            If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = True Then
                If lblStatus.Text = "Active" Then
                    If ValidateScheduleFields() = True Then
                        If ScheduleWorksOutEven() Then
                            If Not AddTakeReminder() Then
                                MyResizeAvoidingMsgBox("An error occurred while scheduling your prescription.  Please double check the information you have entered and try again.", MsgBoxStyle.OkOnly, "Error")
                            End If
                        End If
                    End If
                Else
                    MyResizeAvoidingMsgBox("To add this prescription to your calendar, the status of the prescription must first be set to 'Active'.", MsgBoxStyle.OkOnly, "Error")
                End If
            Else
                MyResizeAvoidingMsgBox("An error occurred while scheduling your prescription.  Please try again.", MsgBoxStyle.OkOnly, "Error")
            End If

            ' Refreshed on every path so the calendar icon reflects the result.
            RefreshStatusBar()
        ElseIf e.Button Is btnCalendarDel Then
            If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = True Then
                ' Runs only if the pending edit commits, and passes Nothing as the argument.
                DeleteTakeReminder(Nothing)
            End If
            RefreshStatusBar()
        End If
    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        'So this code is not exercised before the InitializeComponent code runs
        If Me.bInitialized = False Then
            Exit Sub
        End If
        If Me.bShouldReallyClose = False Then
            ' Relayouts the form when the input panel appears or disappears, since ResizeFrames
            ' subtracts the panel's height.
            Me.OnResize(e)
        End If

    End Sub

    Private Function HasNotes() As Boolean
        ' Whitespace-only text counts as no notes. For example, "   " trims to "" and gives False.
        HasNotes = (Len(Notes.Text) > 0) And (Trim(Notes.Text) <> "")
    End Function

    Private Function HasDirectionInfo()
        ' A start date of "None" or blank does not count. Every other label counts when non-empty,
        ' including lblEndDate holding "None".
        HasDirectionInfo = ((lblStartDate.Text <> "None") And (lblStartDate.Text <> "")) Or (lblStartTime.Text <> "") Or (lblTake.Text <> "") Or _
                        (lblTakeUnit.Text <> "") Or (lblTimesPerAmount.Text <> "") Or (lblEvery.Text <> "") Or _
                        (lblEveryUnit.Text <> "") Or (lblForAmount.Text <> "") Or (lblEndDate.Text <> "")
    End Function

    Private Function HasRefillInfo()
        ' Dates holding "None" or blank are ignored, while any non-empty refill count or
        ' prescription ID counts.
        HasRefillInfo = (lblRefills.Text <> "") Or _
                       ((lblRefillReminder.Text <> "None") And (lblRefillReminder.Text <> "")) Or _
                       ((lblRefillBy.Text <> "None") And (lblRefillBy.Text <> "")) Or _
                       ((lblOriginDate.Text <> "None") And (lblOriginDate.Text <> "")) Or _
                       ((lblDateFilled.Text <> "None") And (lblDateFilled.Text <> "")) Or _
                       (lblPrescriptionID.Text <> "")
    End Function

    ''' <summary>
    ''' Picks the tree icon from the status and the calendar and task state, saves it as the node's
    ''' Image attribute, and updates the selected tree item. Any status other than Active gives the
    ''' discarded icon. Checks run in order, so the first match wins. For example, Active, in the
    ''' calendar, with no task and a calendar reminder reaches
    ''' ICON_INDEX_PRESCRIPTION_CALENDAR_BELL.
    ''' </summary>
    Private Function UpdatePrescriptionImage() As Integer

        Dim sStatus As String = lblStatus.Text
        Dim bInCalendar As Boolean
        Dim bHasTask As Boolean
        Dim bHasCalendarReminder As Boolean
        Dim bHasTaskReminder As Boolean
        Dim iImage As Integer

        'Determine if app is in calendar, has a task and has reminders
        bInCalendar = InCalendar(appPO, Me.oidList)
        bHasTask = HasTask(appPO, Me.oidList)
        bHasCalendarReminder = HasCalendarReminder(appPO, Me.oidList)
        bHasTaskReminder = HasTaskReminder(appPO, Me.oidList)

        If sStatus = "Active" Then
            If (bInCalendar And bHasTask) And (bHasCalendarReminder Or bHasTaskReminder) Then
                iImage = ICON_INDEX_PRESCRIPTION_CALENDAR_TASK_BELL
            ElseIf bInCalendar And bHasTask Then
                iImage = ICON_INDEX_PRESCRIPTION_CALENDAR_TASK_BELL
            ElseIf bInCalendar And bHasCalendarReminder Then
                iImage = ICON_INDEX_PRESCRIPTION_CALENDAR_BELL
            ElseIf bHasTask And bHasTaskReminder Then
                iImage = ICON_INDEX_PRESCRIPTION_TASK_BELL
            ElseIf bInCalendar Then
                iImage = ICON_INDEX_PRESCRIPTION_CALENDAR
            ElseIf bHasTask Then
                iImage = ICON_INDEX_PRESCRIPTION_TASK
            Else
                iImage = ICON_INDEX_PRESCRIPTION
            End If
        Else
            iImage = ICON_INDEX_PRESCRIPTION_DISCARDED
        End If

        ' Persisted so the icon survives reloading the XML file.
        SaveAttribute(gXML, oNode, "Image", iImage, gFileName)

        MainForm.tvSelectedItemUpdateImage(iImage, iImage)

        Return iImage

    End Function

    Private Sub SetupToolbar()
        ' Setup the toolbar for image support
        ToolBar1.ImageList = MainForm.iconList
        ' Images come from MainForm's shared icon list. Button 4 gets no image.
        ToolBar1.Buttons(0).ImageIndex = ICON_INDEX_CUT
        ToolBar1.Buttons(1).ImageIndex = ICON_INDEX_COPY
        ToolBar1.Buttons(2).ImageIndex = ICON_INDEX_PASTE
        ToolBar1.Buttons(3).ImageIndex = ICON_INDEX_UNDO
        ToolBar1.Buttons(5).ImageIndex = ICON_INDEX_CALENDAR_ADD
        ToolBar1.Buttons(6).ImageIndex = ICON_INDEX_CALENDAR_DEL

    End Sub

    ''' <summary>
    ''' Builds a 20-pixel strip across the top of the form with a one-pixel line along its bottom
    ''' edge. The icon sits at 2,2 with the name label to its right. FrameTop becomes 20 when the
    ''' strip is shown and 0 when it is not.
    ''' </summary>
    Private Sub SetupStatusBar()
        StatBarFrame.BringToFront()
        StatBarFrame.Bounds = New Rectangle(0, 0, Me.Width, 20)
        StatBarLine.Visible = False
        StatBarLine.X1 = StatBarFrame.Left
        StatBarLine.X2 = StatBarFrame.Width
        StatBarLine.Y1 = StatBarFrame.Height - 1
        StatBarLine.Y2 = Me.StatBarLine.Y1
        StatBarLine.Visible = True

        pbPocketRx.Image = MainForm.iconList.Images(ICON_INDEX_POCKETRX)
        pbPocketRx.Bounds = New Rectangle(2, 2, 16, 16)

        modDialog.PositionField(lblStatBarName, "n", 1, 2, 1, 0, 100)
        lblStatBarName.Left = CInt(pbPocketRx.Left + pbPocketRx.Width + 1.75)

        lblColon.Top = lblStatBarName.Top
        lblColon.Location = New System.Drawing.Point(lblStatBarName.Right, lblStatBarName.Top)
        lblColon.Height = 16

        If ShowStatusBar() Then
            StatBarFrame.Visible = True
            FrameTop = StatBarFrame.Height
        Else
            StatBarFrame.Visible = False
            FrameTop = 0
        End If
    End Sub

    Private Sub RefreshStatusBar()
        Dim gr As Graphics
        'Reset Controls
        StatBarFrame.Visible = False
        lblStatBarName.Visible = False

        ' The width is fixed at 112 before truncation, so long names end with an ellipsis inside
        ' that width.
        lblStatBarName.Width = 112
        Dim nameGraphics As Graphics = Me.CreateGraphics
        lblStatBarName.Text = TruncateStringWithEllipsis(lblName.Text, lblStatBarName, nameGraphics)
        nameGraphics.Dispose()

        lblStatBarName.Visible = True

        lblColon.Left = lblStatBarName.Left + lblStatBarName.Width + 1
        lblColon.Visible = False

        pbStatusBar.Location = New System.Drawing.Point(CInt(lblColon.Left + lblColon.Width + 1.75), StatBarFrame.Top + 2)
        pbStatusBar.Size = New Size(CInt(StatBarFrame.Width - (lblColon.Left + lblColon.Width + 1.75)), StatBarFrame.Height - 3)

        ' The bitmap is created once, at the size it has at that moment. Later size changes reuse
        ' the same image.
        If pbStatusBar.Image Is Nothing Then
            pbStatusBar.Image = New Bitmap(pbStatusBar.Width, pbStatusBar.Height)
        End If

        ' Icons are drawn into 20-pixel slots. Slot 0 holds the status, then directions, calendar,
        ' refills and notes follow, and absent ones leave no gap. For example, Active with only
        ' refills and notes draws at x=0, 20 and 40.
        gr = Graphics.FromImage(pbStatusBar.Image)

        gr.Clear(SystemColors.Window)

        If lblStatus.Text = "Active" Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION), 0, 0)  'green
        Else
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION_DISCARDED), 0, 0) 'red X image
        End If

        Dim iCurrentLocation As Integer = 1
        If HasDirectionInfo() Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION_DIRECTIONS), iCurrentLocation * 20, 0)
            iCurrentLocation += 1
        End If

        ' A calendar reminder takes precedence, so at most one calendar icon is drawn.
        If HasCalendarReminder(appPO, oidList) Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION_CALENDAR_BELL), iCurrentLocation * 20, 0) ' alert and calendar
            iCurrentLocation += 1
        ElseIf InCalendar(appPO, oidList) Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION_CALENDAR), iCurrentLocation * 20, 0)  'Calendar Image
            iCurrentLocation += 1
        End If
        If HasRefillInfo() Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_PRESCRIPTION_REFILLS), iCurrentLocation * 20, 0)
            iCurrentLocation += 1
        End If

        If HasNotes() Then
            gr.DrawImage(MainForm.iconList.Images(ICON_INDEX_NOTES), iCurrentLocation * 20, 0)
            iCurrentLocation += 1
        End If
        gr.Dispose()

        ' FrameTop must track the strip's visibility because frames and the scroll bar are placed
        ' below it.
        If ShowStatusBar() Then
            StatBarFrame.Visible = True
            FrameTop = StatBarFrame.Height
        Else
            StatBarFrame.Visible = False
            FrameTop = 0
        End If
    End Sub

    Private Sub ResizeFrames()
        'This adjusts the tab control for when the inputpanel
        'is enabled or not
        If (InputPanel1.Enabled) Then
            ' When the input panel is up, the tab control shrinks by the panel's height.
            TabControl1.Height = Me.Height - InputPanel1.Bounds.Height + 1
        Else
            TabControl1.Height = Me.Height + 1
        End If
        'The following resizes the contents in the tabcontrol
        Frame1.Location = New System.Drawing.Point(0, FrameTop)
        ' Each frame ends 3 pixels below its last label, which is what HideOrShowScrollBarAsNeeded
        ' compares against.
        Frame1.Size = New System.Drawing.Size(TabControl1.TabPages(0).ClientSize.Width, lblManufacturer.Bottom + 3)
        Frame2.Location = Frame1.Location
        Frame2.Size = New System.Drawing.Size(TabControl1.TabPages(1).ClientSize.Width, lblBetweenEndTime.Bottom + 3)
        Frame3.Location = Frame2.Location
        Frame3.Size = New System.Drawing.Size(TabControl1.TabPages(2).ClientSize.Width, lblDateFilled.Bottom + 3)
        Frame4.Location = Frame3.Location
        Frame4.Size = New System.Drawing.Size(TabControl1.TabPages(3).ClientSize.Width, TabControl1.TabPages(3).ClientSize.Height - FrameTop)
        'This is a special control
        Notes.Location = New System.Drawing.Point(0, -1)
        ' Notes overlaps Frame4 by one pixel at the top and bottom.
        Notes.Size = New System.Drawing.Size(Frame4.Width, Frame4.Height + 2)
        MoveScrollbar(Me)
    End Sub


    Private Sub MoveScrollbar(ByVal aForm As Form)
        'b/c they are absolutely positioned, the scroll bar needs to be moved

        VScroll1.Left = aForm.Width - VScroll1.Width

        'the height of the scroll bar has to be adjusted

        Me.VScroll1.Top = FrameTop
        ' The scroll bar spans the first page below the status strip. The fixed range of 0 to 600
        ' is later replaced by HideOrShowScrollBarAsNeeded.
        Me.VScroll1.Height = Me.TabControl1.TabPages(0).ClientSize.Height - FrameTop

        Me.VScroll1.Minimum = 0
        Me.VScroll1.Maximum = 600
        Me.VScroll1.LargeChange = 48
        Me.VScroll1.SmallChange = 24
    End Sub

    Private Sub ShowFrame(ByVal aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)

        ' All four frames are hidden first so exactly one stays visible.
        Frame1.Visible = False
        Frame2.Visible = False
        Frame3.Visible = False
        Frame4.Visible = False

        aFrame.Visible = True
        aFrame.Location = New System.Drawing.Point(X, Y)
    End Sub


    ''' <summary>
    ''' Looks among the form's direct child controls for the focused one. When its Top lies below
    ''' the form's height, Frame1 is scrolled up and VScroll1 is synced, capped at Maximum. For
    ''' example, Top 400, Frame1.Top 0, Height 300 and a control height of 20 give dif 140, so
    ''' Frame1.Top becomes -140 and Value becomes 140.
    ''' </summary>
    Private Sub MakeControlVisible()

        Dim i As Integer
        Dim tmpControl As Control
        Dim dif As Integer

        For i = 0 To Me.Controls.Count - 1
            'Search to find what control has focus
            On Error Resume Next
            On Error GoTo 0
            If Me.Controls(i).Focused Then
                tmpControl = Me.Controls(i)
                If tmpControl.Top > Me.Height Then
                    dif = tmpControl.Top + Frame1.Top - Me.Height + tmpControl.Height + 20
                    Frame1.Top = Frame1.Top - dif
                    If -Frame1.Top < VScroll1.Maximum Then
                        VScroll1.Value = -Frame1.Top
                    Else
                        VScroll1.Value = VScroll1.Maximum
                    End If
                End If
            End If
        Next i

    End Sub

    Private Sub HideOrShowScrollBarAsNeeded()
        ' The scroll bar appears when the visible frame's last label reaches the page height below
        ' the strip. Its Maximum is the frame height minus the input panel height. Resetting Value
        ' to 0 raises ValueChanged, which puts the frames back at FrameTop. Frame4 never gets the
        ' scroll bar.
        If (Frame1.Visible) And (TabControl1.TabPages(0).ClientSize.Height - FrameTop <= lblManufacturer.Bottom + 0) Then
            VScroll1.Maximum = Frame1.Size.Height - InputPanel1.Bounds.Height
            VScroll1.Value = 0
            VScroll1.Enabled = True
            VScroll1.Visible = True
        ElseIf (Frame2.Visible) And (TabControl1.TabPages(1).ClientSize.Height - FrameTop <= lblBetweenEndTime.Bottom + 0) Then
            VScroll1.Maximum = Frame2.Size.Height - InputPanel1.Bounds.Height
            VScroll1.Value = 0
            VScroll1.Enabled = True
            VScroll1.Visible = True
        ElseIf (Frame3.Visible) And (TabControl1.TabPages(2).ClientSize.Height - FrameTop <= lblDateFilled.Bottom + 0) Then
            VScroll1.Maximum = Frame3.Size.Height - InputPanel1.Bounds.Height
            VScroll1.Value = 0
            VScroll1.Enabled = True
            VScroll1.Visible = True
        Else
            VScroll1.Enabled = False
            VScroll1.Visible = False
        End If
    End Sub

End Class
