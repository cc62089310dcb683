REM File: InsuranceInfo.vb
REM Creates a display form for a Policy XML application instance
REM Created 1/12/05 from InfoServ.vb
REM Modified 4/25/05
REM Confirmed enum compatibility with .NET CP v1.0
REM Changed status bar properties to themed icons
Imports System.ComponentModel
Imports System.Xml
Imports Microsoft.WindowsCE
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.WinAPI

''' <summary>
''' This form shows and edits one Policy element of gXML. Each field change is saved to gFileName as
''' soon as it happens, and notes are saved one second after typing stops.
''' </summary>
Public Class InsuranceInfo
    Inherits System.Windows.Forms.Form

    Private WithEvents oUndo As ClipBoard
    Private hook As MessageHook

    Public Sub New()
        MyBase.New()

        REM This call is required by the Windows Form Designer.
        InitializeComponent()
        modDialog.DockTabsAndToolBar(TabControl1, ToolBar1)

        REM Add any initialization after the InitializeComponent() call

        InitializeLines()

        REM Added 11/30/03 for DateTimePickerControl
        InitializeDatePickers()

        ''Added to fix DateTimePickerControl bug
        IsClosing = False

        ' This is set last, so Resize and InputPanel events raised during InitializeComponent and
        ' setup are ignored until the form is fully built.
        bInitialized = True

    End Sub

#Region " Local variables "
    Private FrameTop As Integer
    Private OtherControl As Control
    Private oDatePicker As DateTimePickerControl.DateTimePicker
    Private oCmbInput As ComboBox
    Private oNode As Object
    Private oldValue As String
    ''' <summary>
    ''' Starts True so that text set on labels during InitializeComponent, such as lblStatus
    ''' "Expired", does not fire saves before oNode is loaded.
    ''' </summary>
    Private populatingForm As Boolean = True
    Private IsClosing As Boolean
    Private editBox As TextBox
    Private multiLineEditBox As TextBox
    Private bInitialized As Boolean = False
    ''' <summary>
    ''' Field initializers run before the body of New, so these fonts already exist when
    ''' InitializeComponent assigns them to the designer controls.
    ''' </summary>
    Private m_fntReg As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Private m_fntBld As Font = New Font("Tahoma", 8, FontStyle.Bold)
#End Region

#Region " Constants "
    Const DEFAULT_DATE_FORMAT As String = "MM'/'dd'/'yy'"
    Const DEFAULT_TIME_FORMAT As String = "'hh':'mm' 'tt"
#End Region ' Constants

#Region " Lines "
    Friend lnName, lnDescription, lnCompany, lnPolicyType, lnPatient, lnPolicyNo, lnGroupNo, lnEffectiveDate, _
    lnStatus, lnOfficeCoPay, lnEmgRoom, lnUrgentCare, lnMentalHealth, lnInpatient, lnOutpatient, lnPreventative, _
    lnGenericFormulary, lnGenericNonFormulary, lnBrandNameFormulary, lnBrandNameNonFormulary, lnOverTheCounter, _
    lnOther, StatBarLine As Line

    ''' <summary>
    ''' Each Line is created in code and added to the frame holding its label. The
    ''' PositionFrame*Fields routines place it later.
    ''' </summary>
    Private Sub InitializeLines()

        '## Tab 1 - Properties
        lnName = New Line
        Frame1.Controls.Add(lnName)

        lnDescription = New Line
        Frame1.Controls.Add(lnDescription)

        lnCompany = New Line
        Frame1.Controls.Add(lnCompany)

        lnPolicyType = New Line
        Frame1.Controls.Add(lnPolicyType)

        lnPatient = New Line
        Frame1.Controls.Add(lnPatient)

        lnPolicyNo = New Line
        Frame1.Controls.Add(lnPolicyNo)

        lnGroupNo = New Line
        Frame1.Controls.Add(lnGroupNo)

        lnEffectiveDate = New Line
        Frame1.Controls.Add(lnEffectiveDate)

        lnStatus = New Line
        Frame1.Controls.Add(lnStatus)


        '##Tab 2 - Serv CoPay
        lnOfficeCoPay = New Line
        Frame2.Controls.Add(lnOfficeCoPay)

        lnEmgRoom = New Line
        Frame2.Controls.Add(lnEmgRoom)

        lnUrgentCare = New Line
        Frame2.Controls.Add(lnUrgentCare)

        lnMentalHealth = New Line
        Frame2.Controls.Add(lnMentalHealth)

        lnInpatient = New Line
        Frame2.Controls.Add(lnInpatient)

        lnOutpatient = New Line
        Frame2.Controls.Add(lnOutpatient)

        lnPreventative = New Line
        Frame2.Controls.Add(lnPreventative)


        '##Tab 3 - Rx CoPay
        lnGenericFormulary = New Line
        Frame3.Controls.Add(lnGenericFormulary)

        lnGenericNonFormulary = New Line
        Frame3.Controls.Add(lnGenericNonFormulary)

        lnBrandNameFormulary = New Line
        Frame3.Controls.Add(lnBrandNameFormulary)

        lnBrandNameNonFormulary = New Line
        Frame3.Controls.Add(lnBrandNameNonFormulary)

        lnOverTheCounter = New Line
        Frame3.Controls.Add(lnOverTheCounter)

        lnOther = New Line
        Frame3.Controls.Add(lnOther)


        '##Status Bar Frame
        StatBarLine = New Line
        Me.StatBarFrame.Controls.Add(StatBarLine)


    End Sub

#End Region ' Lines

#Region " DatePickers "

    Friend WithEvents oDatePicker1 As DateTimePickerControl.DateTimePicker

    Private Sub InitializeDatePickers()
        ' Kept hidden off-screen at -100,-100, like the designer edit boxes, until a date field
        ' gets focus.
        oDatePicker1 = New DateTimePickerControl.DateTimePicker
        oDatePicker1.Visible = False
        oDatePicker1.Location = New Point(-100, -100)
        oDatePicker1.Size = New Size(128, 20)
        oDatePicker1.Format = DateTimePickerControl.DateTimePickerFormat.[Short]
        oDatePicker1.Font = m_fntReg
        Frame1.Controls.Add(oDatePicker1)

    End Sub

#End Region ' DatePickers

    Private Sub InsuranceInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' gClipBoard is shared with other forms. It is held WithEvents so its undo state can drive
        ' the Undo button.
        oUndo = gClipBoard

        REM Set local object references to controls reqd by modDialog functions
        oDatePicker = oDatePicker1
        editBox = editBox1
        oCmbInput = oCmbInput1

        REM Position fields in the first frame encountered on each Tab
        REM Position fields in Frame2 and Frame3 as the relevant tab receives focus
        PositionFrame1Fields()
        SetupToolbar()
        TabControl1.SelectedIndex = 0

        REM Update the form caption
        Me.Text = "PocketRx"

    End Sub

    Private Sub InsuranceInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        REM Hide the active edit control before closing the form
        REM Note: This sub fixes the bug where the DateTimePickerControl
        REM       is left dangling if the user closes the Form with the
        REM       calendar displayed
        REM       1/15/04
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        REM The following flag is used to bypass the InputPanel1_EnabledChanged sub
        REM which raises a resize error during Form close events.
        REM This fixes a known but for versions of WinXPFixes < v.010505
        REM 1/15/04
        IsClosing = True

        ' Releasing the WithEvents reference detaches this closing form from the shared
        ' clipboard's UndoStatusChanged event.
        oUndo = Nothing

        REM If the timer is enabled, the we've got to save any pending note changes
        REM before closing the form.
        If m_Tmr.Enabled Then
            m_Tmr.Enabled = False
            XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)
        End If

        REM Hide the SIP so it doesn't show on the Contacts form
        InputPanel1.Enabled = False

    End Sub

    Private Sub InsuranceInfo_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        ' The main form is shown again once this form has closed, and its tree view regains focus.
        MainForm.Show()
        'Force a focus event on the treeview control
        MainForm.TreeViewCtl1.Focus()
    End Sub

    Private Sub InsuranceInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Resize is ignored during close and before construction finishes, because the frames,
        ' lines and status bar may not be set up yet.
        If IsClosing Then Exit Sub
        If Not bInitialized Then Exit Sub
        RefreshStatusBar()
        ResizeFrames()
        HideOrShowScrollBarAsNeeded()

    End Sub

    Private Sub VScroll1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        REM Reduce flicker
        REM Get the comment fields to hide before scrolling the frame
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)

        REM Apply the scroll value to each frame
        Frame1.Top = FrameTop - VScroll1.Value
        Frame2.Top = FrameTop - VScroll1.Value
        Frame3.Top = FrameTop - VScroll1.Value


    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        REM Hide the active field: if any
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        ' Each tab change resets the shared references to Frame1's controls. Tabs 2 and 3 then
        ' swap in their own edit box. The combo box and date picker only exist on Frame1.
        editBox = editBox1 'note: can be overridden later
        oCmbInput = oCmbInput1
        oDatePicker = oDatePicker1

        Select Case TabControl1.SelectedIndex

            Case 0
                REM Properties
                VScroll1.Maximum = Frame1.Size.Height - InputPanel1.Bounds.Height
                VScroll1.Value = 0

                REM Show all lines that are part of Frame1
                ShowFrame(Frame1, 0, FrameTop)
                HideOrShowScrollBarAsNeeded()

            Case 1
                REM Serv CoPay
                REM Show all lines that are part of Frame2
                REM Position frame fields if not alread done
                Frame2.Visible = False
                PositionFrame2Fields()
                Frame2.Visible = True
                editBox = editBox2
                VScroll1.Maximum = Frame2.Size.Height - InputPanel1.Bounds.Height
                VScroll1.Value = 0
                ShowFrame(Frame2, 0, FrameTop)
                HideOrShowScrollBarAsNeeded()

            Case 2
                REM Rx CoPay
                REM Show all lines that are part of Frame3
                REM Position frame fields if not alread done
                Frame3.Visible = False
                PositionFrame3Fields()
                Frame3.Visible = True
                editBox = editBox3
                VScroll1.Maximum = Frame3.Size.Height - InputPanel1.Bounds.Height
                VScroll1.Value = 0
                ShowFrame(Frame3, 0, FrameTop)

                HideOrShowScrollBarAsNeeded()

            Case 3
                REM Notes

                REM Set Active Object here so the listbox will position properly in its lost focus sub
                OtherControl = Notes

                REM We do not use the lost focus events of the controls when moving
                REM between tab control indexes as the position/size of the controls
                REM changes when the SIP is hidden, which throws an error.
                REM Hard code repositioning the listbox to PositionSpecialControl
                modDialog.PositionSpecialControl(OtherControl)

                ShowFrame(Frame4, 0, FrameTop)
                Notes.Focus()
                ' Puts the caret at the end of the existing notes so typing appends to them.
                Notes.SelectionStart = Len(Notes.Text)
                HideOrShowScrollBarAsNeeded()

        End Select

    End Sub

    Private Sub oUndo_UndoStatusChanged() Handles oUndo.UndoStatusChanged
        ' Index 3 is btnUndo because of the order the buttons are added in InitializeComponent.
        ' SetupToolbar relies on the same order.
        ToolBar1.Buttons(3).Enabled = oUndo.CanUndo
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Buttons are identified by reference, not by index, so this does not depend on toolbar
        ' order.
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
        If Not bInitialized Then Exit Sub
        If IsClosing Then
            REM Raises an unhandled exception when called from
            REM InsuranceInfo_Closing
        Else
            ' Showing or hiding the SIP changes the usable height, so a full relayout is forced
            ' through the Resize handler.
            Me.OnResize(e)
        End If
    End Sub

    Private Function HasNotes() As Boolean
        ' This is True only when the notes contain at least one non-whitespace character.
        HasNotes = (Len(Notes.Text) > 0) And Not (Trim(Notes.Text) = "")
    End Function

    Private Function HasServiceCoPayInfo()
        ' This is True if any service co-pay label is non-empty; whitespace counts as content.
        HasServiceCoPayInfo = (Len(lblOfficeCoPay.Text) > 0) Or _
        (Len(lblEmgRoom.Text) > 0) Or _
        (Len(lblUrgentCare.Text) > 0) Or _
        (Len(lblMentalHealth.Text) > 0) Or _
        (Len(lblInpatient.Text) > 0) Or _
        (Len(lblOutpatient.Text) > 0) Or _
        (Len(lblPreventative.Text) > 0)

    End Function

    Private Function HasRxCoPayInfo()
        HasRxCoPayInfo = (Len(lblGenericFormulary.Text) > 0) Or _
        (Len(lblGenericNonFormulary.Text) > 0) Or _
        (Len(lblBrandNameFormulary.Text) > 0) Or _
        (Len(lblBrandNameNonFormulary.Text) > 0) Or _
        (Len(lblOverTheCounter.Text) > 0) Or _
        (Len(lblOther.Text) > 0)

    End Function

    Private Function UpdateInsuranceImage() As Integer
        Dim x As Integer
        ' The comparison is exact and case-sensitive. Only "Effective" selects the Interfaces
        ' image; "Expired", an empty value or any other text selects Tools.
        Select Case lblStatus.Text
            Case "Effective"
                x = ImageHelper.ePKF_Interfaces
            Case Else
                x = ImageHelper.ePKF_Tools
        End Select
        XMLSupport.SaveAttribute(gXML, oNode, "Image", CStr(x), gFileName)
        MainForm.tvSelectedItemUpdateImage(x, x)
        UpdateInsuranceImage = x
    End Function

#Region " Scrolling Set-up "
    Private Sub SetupToolbar()
        ToolBar1.ImageList = MainForm.iconList
        ToolBar1.Buttons(0).ImageIndex = ImageHelper.ePKF_LightGray_Scissors
        ToolBar1.Buttons(1).ImageIndex = ImageHelper.ePKF_LightGray_Copy
        ToolBar1.Buttons(2).ImageIndex = ImageHelper.ePKF_LightGray_Paste
        ToolBar1.Buttons(3).ImageIndex = ImageHelper.ePKF_LightGray_Undo
    End Sub

    Private Sub SetupStatusBar()
        ''##Make status bar appear at top of form
        REM Added to adjust frame size depending on visibility of status
        REM bar.
        Me.StatBarFrame.Top = 0
        Me.StatBarFrame.Left = 0
        Me.StatBarFrame.Height = 20
        Me.StatBarFrame.Width = Me.Width
        ''##Creates a line on the Statusbar based on the properties of the rectangle of the frame
        Me.StatBarLine.Visible = False
        Me.StatBarLine.X1 = Me.StatBarFrame.Left
        Me.StatBarLine.X2 = Me.StatBarFrame.Width
        Me.StatBarLine.Y1 = Me.StatBarFrame.Height - 1
        Me.StatBarLine.Y2 = Me.StatBarLine.Y1
        Me.StatBarLine.Visible = True

        pbPocketRx.Image = MainForm.iconList.Images(ImageHelper.ePKF_IntakeCase16x16)
        pbPocketRx.Location = New Point(2, 2)
        pbPocketRx.Size = New Size(16, 16)

        PositionField(lblStatBarName, "n", 1, 2, 1, 0, 100)

        lblStatBarName.Left = pbPocketRx.Left + pbPocketRx.Width + 1.75

        lblColon.Top = lblStatBarName.Top
        lblColon.Location = New Point(lblStatBarName.Right, lblStatBarName.Top)
        lblColon.Height = 16
        If AppSupport.ShowStatusBar() Then
            ''## Show the status bar
            Me.StatBarFrame.Visible = True
            ' FrameTop is 20 when the status bar is shown and 0 otherwise. Every frame and the
            ' scroll bar are offset by it.
            FrameTop = Me.StatBarFrame.Height
        Else
            Me.StatBarFrame.Visible = False
            FrameTop = 0
        End If
        RefreshStatusBar()

    End Sub

    Private Sub RefreshStatusBar()

        Dim oGraphics As System.Drawing.Graphics
        Dim inx As Integer

        REM Set to prevent value out-of-range exception
        Me.StatBarFrame.Visible = False
        Me.lblStatBarName.Visible = False
        ' A fixed width gives TruncateStringWithEllipsis a known width to fit the name into, and
        ' it places the colon at a predictable Left.
        Me.lblStatBarName.Width = 132

        REM Show the truncated version of the Insurer Name
        oGraphics = Me.CreateGraphics
        lblStatBarName.Text = modDialog.TruncateStringWithEllipsis(lblName.Text, lblStatBarName, oGraphics)
        oGraphics.Dispose()

        Me.lblStatBarName.Visible = True

        ''## Adjust positioning of control
        Me.lblColon.Left = Me.lblStatBarName.Left + Me.lblStatBarName.Width + 1
        Me.lblColon.Visible = False

        REM Position and size the PictureBox control
        pbStatusBar.Location = New Point(lblColon.Left + lblColon.Width + 1.75, Me.StatBarFrame.Top + 2)
        ' The picture fills the frame to the right of the colon. With the name at Left 20, the
        ' name width 132 and the colon width 8, the picture starts at 20+132+1+8+1.75 = 162.75,
        ' stored as 163. On a 240 px frame it is 77 x 17, which is enough for four 16 px icons at
        ' 0, 20, 40 and 60.
        pbStatusBar.Size = New Size(StatBarFrame.Width - (lblColon.Left + lblColon.Width + 1.75), StatBarFrame.Height - 3)

        REM Ensure an image is in the picturebox, or error will appear on repaint
        If pbStatusBar.Image Is Nothing Then
            pbStatusBar.Image = New Bitmap(pbStatusBar.Width, pbStatusBar.Height)
        End If

        REM Draw into the bitmap
        oGraphics = Graphics.FromImage(pbStatusBar.Image)
        oGraphics.Clear(SystemColors.Window)
        ' This must make the same choice as UpdateInsuranceImage, so the status bar and the tree
        ' icon agree.
        If lblStatus.Text = "Effective" Then
            oGraphics.DrawImage(MainForm.iconList.Images.Item(ImageHelper.ePKF_Interfaces), 0, 0)
        Else
            oGraphics.DrawImage(MainForm.iconList.Images.Item(ImageHelper.ePKF_Tools), 0, 0)
        End If
        ' Slot 0 always holds the status icon. Further icons go in order Rx, service, notes, each
        ' 20 px to the right. With Rx and notes present, they are drawn at x = 20 and x = 40.
        inx = 1
        If HasRxCoPayInfo() Then
            oGraphics.DrawImage(MainForm.iconList.Images.Item(ImageHelper.ePKF_Stethoscope16x16), inx * 20, 0)
            inx = inx + 1
        End If

        If HasServiceCoPayInfo() Then
            oGraphics.DrawImage(MainForm.iconList.Images.Item(ImageHelper.ePKF_Injection16x16), inx * 20, 0)
            inx = inx + 1
        End If

        If HasNotes() Then
            ''## Note icon
            oGraphics.DrawImage(MainForm.iconList.Images.Item(ImageHelper.ePKF_NoteBook16x16), inx * 20, 0)
            inx = inx + 1
        End If
        oGraphics.Dispose()

        If AppSupport.ShowStatusBar() Then
            ''## Show the status bar
            Me.StatBarFrame.Visible = True
            FrameTop = Me.StatBarFrame.Height
        Else
            Me.StatBarFrame.Visible = False
            FrameTop = 0
        End If


    End Sub

    Private Sub ResizeFrames()

        If InputPanel1.Enabled Then
            ''## If InputPanel handles are shown then reduce size
            TabControl1.Height = Me.Height - InputPanel1.Bounds.Height + 1
        Else
            TabControl1.Height = Me.Height + 1 ''Works on msn but not on high res. Adding 1 fixes the problem of a blank region on the inputpanel1 that appears with windows XP fixes and IE.
        End If

        ''## Tabcontrol1_SelectedIndexChanged does alot of the work here
        Frame1.Location = New Point(0, FrameTop)
        ' The frame height is the last field's bottom plus a 6 px margin. It has to follow
        ' lblStatus if fields are added or reordered.
        Frame1.Size = New Size(TabControl1.TabPages(0).ClientSize.Width, lblStatus.Bottom + 6)

        Frame2.Location = New Point(0, FrameTop)
        Frame2.Size = New Size(TabControl1.TabPages(1).ClientSize.Width, lblPreventative.Bottom + 6)

        Frame3.Location = New Point(0, FrameTop)
        Frame3.Size = New Size(TabControl1.TabPages(2).ClientSize.Width, lblOther.Bottom + 6)

        Frame4.Location = New Point(0, FrameTop)
        ' The notes frame fills the page below FrameTop. The Notes box provides its own scrolling.
        Frame4.Size = New Size(TabControl1.TabPages(3).ClientSize.Width, TabControl1.TabPages(3).ClientSize.Height - FrameTop)
        Notes.Location = New Point(0, -1)
        Notes.Size = New Size(Frame4.Width, Frame4.Height + 2)

        MoveScrollbar(Me)

    End Sub

    Private Sub MoveScrollbar(ByVal aForm As Form)

        ''## Moving the VScroll bar to the right side with the new width
        VScroll1.Left = aForm.Width - VScroll1.Width
        VScroll1.Top = FrameTop
        VScroll1.Height = TabControl1.TabPages(0).ClientSize.Height - FrameTop
        VScroll1.Minimum = 0
        VScroll1.Maximum = 600
        VScroll1.LargeChange = 48
        VScroll1.SmallChange = 24

    End Sub

    ''' <summary>
    ''' Only one frame is visible at a time. HideOrShowScrollBarAsNeeded relies on this to tell
    ''' which tab is active.
    ''' </summary>
    Private Sub ShowFrame(ByVal aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)
        Frame1.Visible = False
        Frame2.Visible = False
        Frame3.Visible = False
        Frame4.Visible = False

        aFrame.Visible = True
        aFrame.Location = New Point(X, Y)
    End Sub

    Private Sub MakeControlVisible()
        REM Routine to bring focused control on screen
        REM if not already visible

        Dim i As Integer
        Dim cntrl As Control
        Dim y As Integer

        REM Stop error control routine
        On Error Resume Next
        For i = 0 To Me.Controls.Count - 1
            On Error GoTo 0
            If Me.Controls(i).Focused Then
                REM Focus is on this control
                REM Make visible if not on the screen
                cntrl = Me.Controls(i)
                If cntrl.Top > Me.Height Then
                    REM Bring into focus
                    y = (cntrl.Top + Frame1.Top) - (Me.Height - cntrl.Height) + 20
                    Frame1.Top = Frame1.Top - y

                    REM Don't allow scrollbar value to move scrollbar
                    REM off control as screen moves
                    If -Frame1.Top < VScroll1.Maximum Then
                        VScroll1.Value = -Frame1.Top
                    Else
                        VScroll1.Value = VScroll1.Maximum
                    End If
                End If
                Exit Sub
            End If
        Next

    End Sub

    Private Sub HideOrShowScrollBarAsNeeded()

        ' The shared scroll bar is shown only when the visible page area below FrameTop is no
        ' taller than the last field's bottom. For example, a 200 px page with FrameTop 20 leaves
        ' 180, so a lblStatus.Bottom of 190 shows the bar. The Notes tab always falls to the Else
        ' branch.
        If (Frame1.Visible) And ((TabControl1.TabPages(0).ClientSize.Height - FrameTop) <= (lblStatus.Bottom + 0)) Then
            VScroll1.Enabled = True
            VScroll1.Visible = True

        ElseIf (Frame2.Visible) And ((TabControl1.TabPages(1).ClientSize.Height - FrameTop) <= (lblPreventative.Bottom + 0)) Then
            VScroll1.Enabled = True
            VScroll1.Visible = True

        ElseIf (Frame3.Visible) And ((TabControl1.TabPages(2).ClientSize.Height - FrameTop) <= (lblOther.Bottom + 0)) Then
            VScroll1.Enabled = True
            VScroll1.Visible = True

        Else
            VScroll1.Enabled = False
            VScroll1.Visible = False
        End If

    End Sub

#End Region

#Region " Positioning Code "
    Private Sub PositionFrame1Fields() 'Properties Tab
        ' A Static flag makes the field layout run once per form instance. Later resizes only
        ' change frame sizes in ResizeFrames.
        Static bInitialized_Frame1 As Boolean = False
        If Not bInitialized_Frame1 Then
            bInitialized_Frame1 = True

            PositionField(Label1, "n", 1, 7, 1, 0, 100)
            PositionField(lblName, "d", 1, 7, 1, 0, 100)
            PositionLine(lnName, lblName)

            PositionField(Label2, "n", 2, 7, 1, 0, 100)
            PositionField(lblDescription, "d", 2, 7, 1, 0, 100)
            PositionLine(lnDescription, lblDescription)

            PositionField(Label3, "n", 3, 7, 1, 0, 100)
            PositionField(lblCompany, "d", 3, 7, 1, 0, 100)
            PositionLine(lnCompany, lblCompany)

            PositionField(Label4, "n", 4, 7, 1, 0, 100)
            PositionField(lblPolicyType, "d", 4, 7, 1, 0, 100)
            PositionLine(lnPolicyType, lblPolicyType)

            PositionField(Label5, "n", 5, 7, 1, 0, 100)
            PositionField(lblPatient, "d", 5, 7, 1, 0, 100)
            PositionLine(lnPatient, lblPatient)

            PositionField(Label6, "n", 6, 7, 1, 0, 100)
            PositionField(lblPolicyNo, "d", 6, 7, 1, 0, 100)
            PositionLine(lnPolicyNo, lblPolicyNo)

            PositionField(Label7, "n", 7, 7, 1, 0, 100)
            PositionField(lblGroupNo, "d", 7, 7, 1, 0, 100)
            PositionLine(lnGroupNo, lblGroupNo)

            PositionField(Label8, "n", 8, 7, 1, 0, 100)
            PositionField(lblEffectiveDate, "d", 8, 7, 1, 0, 100)
            PositionLine(lnEffectiveDate, lblEffectiveDate)

            PositionField(Label9, "n", 9, 7, 1, 0, 100)
            PositionField(lblStatus, "d", 9, 7, 1, 0, 100)
            PositionLine(lnStatus, lblStatus)

            Frame1.Location = New Point(0, FrameTop)
            Frame1.Size = New Size(TabControl1.TabPages(0).ClientSize.Width, lblStatus.Bottom + 6)
        End If
    End Sub

    Private Sub PositionFrame2Fields() 'Serv CoPay Tab
        Static bInitialized_Frame2 As Boolean = False
        If Not bInitialized_Frame2 Then
            bInitialized_Frame2 = True

            PositionField(Label10, "n", 1, 7, 1, 0, 100)
            PositionField(lblOfficeCoPay, "d", 1, 7, 1, 0, 100)
            PositionLine(lnOfficeCoPay, lblOfficeCoPay)

            PositionField(Label11, "n", 2, 7, 1, 0, 100)
            PositionField(lblEmgRoom, "d", 2, 7, 1, 0, 100)
            PositionLine(lnEmgRoom, lblEmgRoom)

            PositionField(Label12, "n", 3, 7, 1, 0, 100)
            PositionField(lblUrgentCare, "d", 3, 7, 1, 0, 100)
            PositionLine(lnUrgentCare, lblUrgentCare)

            PositionField(Label13, "n", 4, 7, 1, 0, 100)
            PositionField(lblMentalHealth, "d", 4, 7, 1, 0, 100)
            PositionLine(lnMentalHealth, lblMentalHealth)

            PositionField(Label14, "n", 5, 7, 1, 0, 100)
            PositionField(lblInpatient, "d", 5, 7, 1, 0, 100)
            PositionLine(lnInpatient, lblInpatient)

            PositionField(Label15, "n", 6, 7, 1, 0, 100)
            PositionField(lblOutpatient, "d", 6, 7, 1, 0, 100)
            PositionLine(lnOutpatient, lblOutpatient)

            PositionField(Label16, "n", 7, 7, 1, 0, 100)
            PositionField(lblPreventative, "d", 7, 7, 1, 0, 100)
            PositionLine(lnPreventative, lblPreventative)

            Frame2.Location = New Point(0, FrameTop)
            Frame2.Size = New Size(TabControl1.TabPages(1).ClientSize.Width, lblPreventative.Bottom + 6)

        End If
    End Sub

    Private Sub PositionFrame3Fields() 'Rx CoPay Tab
        Static bInitialized_Frame3 As Boolean = False
        If Not bInitialized_Frame3 Then
            bInitialized_Frame3 = True

            PositionField(Label17, "n", 1, 7, 1, 3, 100)

            PositionField(Label18, "n", 2, 7, 1, 0, 100)
            PositionField(lblGenericFormulary, "d", 2, 7, 1, 0, 100)
            PositionLine(lnGenericFormulary, lblGenericFormulary)

            PositionField(Label19, "n", 3, 7, 1, 0, 100)
            PositionField(lblGenericNonFormulary, "d", 3, 7, 1, 0, 100)
            PositionLine(lnGenericNonFormulary, lblGenericNonFormulary)

            PositionField(Label20, "n", 4, 7, 1, 3, 100)

            PositionField(Label21, "n", 5, 7, 1, 0, 100)
            PositionField(lblBrandNameFormulary, "d", 5, 7, 1, 0, 100)
            PositionLine(lnBrandNameFormulary, lblBrandNameFormulary)

            PositionField(Label22, "n", 6, 7, 1, 0, 100)
            PositionField(lblBrandNameNonFormulary, "d", 6, 7, 1, 0, 100)
            PositionLine(lnBrandNameNonFormulary, lblBrandNameNonFormulary)

            PositionField(Label23, "n", 7, 7, 1, 3, 100)

            PositionField(Label24, "n", 8, 7, 1, 0, 100)
            PositionField(lblOverTheCounter, "d", 8, 7, 1, 0, 100)
            PositionLine(lnOverTheCounter, lblOverTheCounter)

            PositionField(Label25, "n", 9, 7, 1, 0, 100)
            PositionField(lblOther, "d", 9, 7, 1, 0, 100)
            PositionLine(lnOther, lblOther)

            Frame3.Location = New Point(0, FrameTop)
            Frame3.Size = New Size(TabControl1.TabPages(2).ClientSize.Width, lblOther.Bottom + 6)

        End If
    End Sub

    ''' <summary>
    ''' The line is hidden while its bounds are copied from the label, then shown again.
    ''' </summary>
    Private Sub PositionLine(ByVal ln As Line, ByVal lbl As Label)
        ''## Adds the positioning of the label to the positioning of the line rectangle
        ln.Visible = False
        ln.Bds = lbl.Bounds
        ln.Visible = True
    End Sub
#End Region

#Region "Display and Save"
    Public Sub Display(ByRef oXML As System.Xml.XmlDocument, _
                        ByVal Id As String)

        REM obtains the policy id from the properties property'
        oNode = XMLSupport.GetNodeByTagAttribValue(oXML, "Policy", "Id", Id)
        If oNode Is Nothing Then
            MsgBox("Item not found.", , "Error")
        Else
            ' Cleared first because the loader only sets Notes when a Notes text node exists. A
            ' policy without notes would otherwise show text left over from before.
            Notes.Text = ""
            ' Fields are loaded before SetupStatusBar and UpdateInsuranceImage because both read
            ' lblName and lblStatus.
            ProcessInsuranceXMLNode(oNode)
            SetupStatusBar()
            ' This writes the Image attribute to the file on every display, derived from the
            ' loaded status.
            UpdateInsuranceImage()
            ' SetupStatusBar has set FrameTop by this point, so the frame is placed below the
            ' status bar when it is shown.
            ShowFrame(Frame1, 0, FrameTop)
        End If

    End Sub

    Private Sub ProcessInsuranceXMLNode(ByVal oXMLNode As XmlNode)

        Dim inx As Integer
        Dim oAttrib As XmlAttribute
        ' While True, every lbl*_TextChanged and Notes_TextChanged handler skips writing back to
        ' the XML file, so loading values does not save them again.
        populatingForm = True
        If oXMLNode.NodeType = XmlNodeType.Element Then
            REM Load the attribute values into the form
            For inx = 0 To oXMLNode.Attributes.Count - 1
                oAttrib = oXMLNode.Attributes(inx)
                ' Attribute names are matched exactly, including case. Any other attribute is
                ' ignored.
                Select Case oAttrib.Name
                    Case "Name" '"Name" Property
                        lblName.Text = oAttrib.Value
                    Case "Description"
                        lblDescription.Text = oAttrib.Value
                    Case "Company"
                        lblCompany.Text = oAttrib.Value
                    Case "Policy_Type"
                        lblPolicyType.Text = oAttrib.Value
                    Case "Patient"
                        lblPatient.Text = oAttrib.Value
                    Case "Policy_No"
                        lblPolicyNo.Text = oAttrib.Value
                    Case "Group_No"
                        lblGroupNo.Text = oAttrib.Value
                    Case "Status"
                        lblStatus.Text = oAttrib.Value
                    Case "Effective_Date"
                        lblEffectiveDate.Text = oAttrib.Value
                    Case "Office_Copay"
                        lblOfficeCoPay.Text = oAttrib.Value
                    Case "Emg_Room"
                        lblEmgRoom.Text = oAttrib.Value
                    Case "Urgent_Care"
                        lblUrgentCare.Text = oAttrib.Value
                    Case "Mental_Health"
                        lblMentalHealth.Text = oAttrib.Value
                    Case "Inpatient"
                        lblInpatient.Text = oAttrib.Value
                    Case "Outpatient"
                        lblOutpatient.Text = oAttrib.Value
                    ' The XML attribute is spelled "Preventive" while the control is
                    ' lblPreventative. lblPreventative_TextChanged saves under the same
                    ' "Preventive" key, and both must stay in step.
                    Case "Preventive"
                        lblPreventative.Text = oAttrib.Value
                    Case "Generic_Formulary"
                        lblGenericFormulary.Text = oAttrib.Value
                    Case "Generic_Non_Formulary"
                        lblGenericNonFormulary.Text = oAttrib.Value
                    Case "Brand_Name_Formulary"
                        lblBrandNameFormulary.Text = oAttrib.Value
                    Case "Brand_Name_Non_Formulary"
                        lblBrandNameNonFormulary.Text = oAttrib.Value
                    Case "Over_the_Counter"
                        lblOverTheCounter.Text = oAttrib.Value
                    Case "Other"
                        lblOther.Text = oAttrib.Value
                End Select
            Next inx

        End If

        REM Check for child nodes
        Dim oChildNode As XmlNode
        Dim oParentName As String

        ' A child with its own children is handled recursively. Attributes with the names listed
        ' above on any descendant element are loaded too, and later ones overwrite earlier ones.
        For Each oChildNode In oXMLNode.ChildNodes
            REM Recurse routine with child node
            If oChildNode.ChildNodes.Count > 0 Then
                ProcessInsuranceXMLNode(oChildNode)
            End If
            REM Obtain data from this node
            If oChildNode.NodeType = XmlNodeType.Text Then
                oParentName = oChildNode.ParentNode.Name
                Select Case oParentName

                    Case "Notes"
                        Notes.Text = oChildNode.Value
                End Select
            End If
        Next
        populatingForm = False
    End Sub

    ''' <summary>
    ''' A name change also renames the selected tree node and the truncated name shown in the status
    ''' bar.
    ''' </summary>
    Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Name", lblName.Text, gFileName)
            'Update the taskdetails and the status bar
            MainForm.tvSelectedItemUpdate(lblName.Text)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.GotFocus
        PositionEditControl(editBox, lblName, lnName)
    End Sub

    Private Sub lblDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDescription.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Description", lblDescription.Text, gFileName)
        End If
    End Sub

    Private Sub lblDescription_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDescription.GotFocus
        PositionEditControl(editBox, lblDescription, lnDescription)
    End Sub

    Private Sub lblCompany_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCompany.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Company", lblCompany.Text, gFileName)
        End If
    End Sub


    Private Sub lblCompany_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCompany.GotFocus
        PositionEditControl(editBox, lblCompany, lnCompany)
    End Sub

    Private Sub lblPolicyType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolicyType.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Policy_Type", lblPolicyType.Text, gFileName)
        End If
    End Sub

    Private Sub lblPolicyType_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolicyType.GotFocus
        REM Populate combobox with policy types
        oCmbInput.Items.Clear()
        Dim x, y As Integer
        Dim names() As String
        x = XMLSupport.getListOfNames(gAppSettingsXML, "Policy_Type", "Name", names)

        ''#sort the list of names
        Array.Sort(names)
        ' Only the first x names, the count returned by getListOfNames, are added.
        For y = 0 To x - 1
            oCmbInput.Items.Add(names(y))
        Next

        REM Positions the control as an overlay on a text field
        PositionCboControl(oCmbInput, lblPolicyType, lnPolicyType)

    End Sub

    Private Sub lblPatient_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Patient", lblPatient.Text, gFileName)
        End If
    End Sub

    Private Sub lblPatient_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.GotFocus
        REM Populate combobox with patients
        oCmbInput.Items.Clear()
        Dim x, y As Integer
        Dim names() As String
        x = XMLSupport.getListOfNames(gXML, "Patient", "Name", names)

        ''#sort the list of names
        Array.Sort(names)
        For y = 0 To x - 1
            oCmbInput.Items.Add(names(y))
        Next

        REM Positions the control as an overlay on a text field
        PositionCboControl(oCmbInput, lblPatient, lnPatient)

    End Sub

    Private Sub lblPolicyNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolicyNo.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Policy_No", lblPolicyNo.Text, gFileName)
        End If
    End Sub


    Private Sub lblPolicyNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolicyNo.GotFocus
        PositionEditControl(editBox, lblPolicyNo, lnPolicyNo)
    End Sub

    Private Sub lblGroupNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGroupNo.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Group_No", lblGroupNo.Text, gFileName)
        End If
    End Sub


    Private Sub lblGroupNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGroupNo.GotFocus
        PositionEditControl(editBox, lblGroupNo, lnGroupNo)
    End Sub

    Private Sub lblEffectiveDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEffectiveDate.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Effective_Date", lblEffectiveDate.Text, gFileName)
        End If
    End Sub

    Private Sub lblEffectiveDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEffectiveDate.GotFocus
        PositionDatePickerControl(oDatePicker, lblEffectiveDate, lnEffectiveDate)
    End Sub

    Private Sub lblStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.TextChanged
        If Not populatingForm Then
            ' UpdateInsuranceImage reads lblStatus.Text, so it has to run after the text has
            ' changed. It saves the Image attribute and updates the tree icon.
            UpdateInsuranceImage()
            XMLSupport.SaveAttribute(gXML, oNode, "Status", lblStatus.Text, gFileName)
            RefreshStatusBar()
        End If

    End Sub

    Private Sub lblStatus_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.GotFocus
        REM Populate cbo box with Effective or Expired
        oCmbInput.Items.Clear()
        ' Only these two values can be chosen. Elsewhere, anything other than "Effective" is
        ' treated as not effective.
        oCmbInput.Items.Add("Effective")
        oCmbInput.Items.Add("Expired")

        REM Positions the control as an overlay on a text field
        PositionCboControl(oCmbInput, lblStatus, lnStatus)
    End Sub

    Private Sub lblOfficeCoPay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfficeCoPay.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Office_Copay", lblOfficeCoPay.Text, gFileName)
            RefreshStatusBar()

        End If
    End Sub

    Private Sub lblOfficeCoPay_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfficeCoPay.GotFocus
        PositionEditControl(editBox, lblOfficeCoPay, lnOfficeCoPay)
    End Sub

    Private Sub lblEmgRoom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgRoom.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Emg_Room", lblEmgRoom.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblEmgRoom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmgRoom.GotFocus
        PositionEditControl(editBox, lblEmgRoom, lnEmgRoom)
    End Sub

    Private Sub lblUrgentCare_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUrgentCare.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Urgent_Care", lblUrgentCare.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblUrgentCare_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUrgentCare.GotFocus
        PositionEditControl(editBox, lblUrgentCare, lnUrgentCare)
    End Sub

    Private Sub lblMentalHealth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMentalHealth.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Mental_Health", lblMentalHealth.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblMentalHealth_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMentalHealth.GotFocus
        PositionEditControl(editBox, lblMentalHealth, lnMentalHealth)
    End Sub

    Private Sub lblInpatient_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInpatient.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Inpatient", lblInpatient.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblInpatient_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInpatient.GotFocus
        PositionEditControl(editBox, lblInpatient, lnInpatient)
    End Sub

    Private Sub lblOutpatient_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOutpatient.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Outpatient", lblOutpatient.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblOutpatient_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOutpatient.GotFocus
        PositionEditControl(editBox, lblOutpatient, lnOutpatient)
    End Sub

    Private Sub lblPreventative_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPreventative.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Preventive", lblPreventative.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblPreventative_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPreventative.GotFocus
        PositionEditControl(editBox, lblPreventative, lnPreventative)
    End Sub

    Private Sub lblGenericFormulary_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGenericFormulary.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Generic_Formulary", lblGenericFormulary.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblGenericFormulary_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGenericFormulary.GotFocus
        PositionEditControl(editBox, lblGenericFormulary, lnGenericFormulary)
    End Sub

    Private Sub lblGenericNonFormulary_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGenericNonFormulary.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Generic_Non_Formulary", lblGenericNonFormulary.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub


    Private Sub lblGenericNonFormulary_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGenericNonFormulary.GotFocus
        PositionEditControl(editBox, lblGenericNonFormulary, lnGenericNonFormulary)
    End Sub

    Private Sub lblBrandNameFormulary_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBrandNameFormulary.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Brand_Name_Formulary", lblBrandNameFormulary.Text, gFileName)
            RefreshStatusBar()

        End If
    End Sub


    Private Sub lblBrandNameFormulary_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBrandNameFormulary.GotFocus
        PositionEditControl(editBox, lblBrandNameFormulary, lnBrandNameFormulary)
    End Sub

    Private Sub lblBrandNameNonFormulary_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBrandNameNonFormulary.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Brand_Name_Non_Formulary", lblBrandNameNonFormulary.Text, gFileName)
            RefreshStatusBar()

        End If
    End Sub


    Private Sub lblBrandNameNonFormulary_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBrandNameNonFormulary.GotFocus
        PositionEditControl(editBox, lblBrandNameNonFormulary, lnBrandNameNonFormulary)
    End Sub

    Private Sub lblOverTheCounter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOverTheCounter.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Over_the_Counter", lblOverTheCounter.Text, gFileName)
            RefreshStatusBar()

        End If
    End Sub


    Private Sub lblOverTheCounter_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOverTheCounter.GotFocus
        PositionEditControl(editBox, lblOverTheCounter, lnOverTheCounter)
    End Sub

    Private Sub lblOther_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOther.TextChanged
        If Not populatingForm Then
            XMLSupport.SaveAttribute(gXML, oNode, "Other", lblOther.Text, gFileName)
            RefreshStatusBar()
        End If
    End Sub

    Private Sub lblOther_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOther.GotFocus
        PositionEditControl(editBox, lblOther, lnOther)
    End Sub

    Private Sub Notes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.TextChanged

        ' A Static local keeps the previous length between calls for this form instance.
        Static sLenPrev As Integer = 0
        Dim sLenCurr As Integer

        sLenCurr = Len(Notes.Text)
        If Not populatingForm Then
            REM Save the notes info after a second is lifted
            REM to keep the screen from flickering
            m_Tmr.Enabled = False
            m_Tmr.Enabled = True

            ' The status bar is redrawn only when the text length goes from zero to non-zero or
            ' back, not on every keystroke. The notes icon itself depends on HasNotes, which
            ' ignores whitespace.
            If sLenCurr = 0 And Not sLenPrev = 0 Then
                RefreshStatusBar()
            ElseIf sLenCurr > 0 And sLenPrev = 0 Then
                RefreshStatusBar()
            End If
        End If

        ' This runs even while the form is being populated, so the first user edit is compared
        ' against the loaded text.
        sLenPrev = sLenCurr

    End Sub

    Private Sub Notes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notes.GotFocus
        ' Cut, copy, paste and undo act on whichever control is assigned here, so Notes becomes
        ' the target when it gets focus.
        oUndo.Control = Notes
    End Sub

#End Region

    Private Sub Frame1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseUp
        Dim ctrl As Control
        Dim bounds As Rectangle

        REM Hide active control if it's visible
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)

        REM Loop through the user controls of frame1 to see
        REM if one contains these coords; if so, set it to be the active
        REM control.
        REM Also, set focus to the control for Select All and
        REM other keybd interaction
        For Each ctrl In Frame1.Controls
            bounds = ctrl.Bounds
            ' The mouse coordinates are relative to the frame, like the children's Bounds. The
            ' first control in Controls order that contains the point gets focus, and its GotFocus
            ' handler opens the matching editor.
            If bounds.Contains(e.X, e.Y) Then
                ctrl.Focus()
                Exit Sub
            End If
        Next ctrl
    End Sub

    Private Sub Frame2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame2.MouseUp
        Dim ctrl As Control
        Dim bounds As Rectangle

        REM Hide active control if it's visible
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)

        REM Loop through the user controls of frame2 to see
        REM if one contains these coords; if so, set it to be the active
        REM control.
        REM Also, set focus to the control for Select All and
        REM other keybd interaction
        For Each ctrl In Frame2.Controls
            bounds = ctrl.Bounds
            If bounds.Contains(e.X, e.Y) Then
                ctrl.Focus()
                Exit Sub
            End If
        Next ctrl
    End Sub

    Private Sub Frame3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame3.MouseUp
        Dim ctrl As Control
        Dim bounds As Rectangle

        REM Hide active control if it's visible
        modDialog.HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)

        REM Loop through the user controls of frame3 to see
        REM if one contains these coords; if so, set it to be the active
        REM control.
        REM Also, set focus to the control for Select All and
        REM other keybd interaction
        For Each ctrl In Frame3.Controls
            bounds = ctrl.Bounds
            If bounds.Contains(e.X, e.Y) Then
                ctrl.Focus()
                Exit Sub
            End If
        Next ctrl
    End Sub

    ''' <summary>
    ''' The whole Notes text is written as the Notes element each time.
    ''' </summary>
    Private Sub m_Tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Tmr.Tick
        REM Save the note info
        XMLSupport.SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)

        ' Disabling after the save makes each burst of typing produce one save, and keeps Enabled
        ' meaning "unsaved notes" for the Closing handler.
        m_Tmr.Enabled = False
    End Sub


#Region "Message Hook Help Support"

    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' Setting bHandled stops the default help handling. This form's page of the help file is
        ' opened instead.
        e.bHandled = True 'cancel default handling
        Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#insuranceinfo")
    End Sub
#End Region

End Class
