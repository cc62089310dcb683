Partial Public Class PrescriptionInfo
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.StatBarFrame = New System.Windows.Forms.Panel
        Me.lblColon = New System.Windows.Forms.Label
        Me.pbStatusBar = New System.Windows.Forms.PictureBox
        Me.pbPocketRx = New System.Windows.Forms.PictureBox
        Me.lblStatBarName = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpProperties = New System.Windows.Forms.TabPage
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.nmPatient = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.nmManufacturer = New System.Windows.Forms.Label
        Me.lblManufacturer = New System.Windows.Forms.Label
        Me.nmStatus = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.nmDiscardAfter = New System.Windows.Forms.Label
        Me.lblDiscardAfter = New System.Windows.Forms.Label
        Me.nmDoctor = New System.Windows.Forms.Label
        Me.lblDoctor = New System.Windows.Forms.Label
        Me.nmPharmacy = New System.Windows.Forms.Label
        Me.lblPharmacy = New System.Windows.Forms.Label
        Me.nmDescription = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.oCmbInput1 = New System.Windows.Forms.ComboBox
        Me.editBox1 = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.nmName = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.tpDirections = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.lblEvery = New System.Windows.Forms.Label
        Me.lblTimesPerAmount = New System.Windows.Forms.Label
        Me.lblTake = New System.Windows.Forms.Label
        Me.oCmbInput2 = New System.Windows.Forms.ComboBox
        Me.ckScheduleAwake = New System.Windows.Forms.CheckBox
        Me.ckRemindMe = New System.Windows.Forms.CheckBox
        Me.lblEveryUnit = New System.Windows.Forms.Label
        Me.lblTakeUnit = New System.Windows.Forms.Label
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.lblBetweenEndTime = New System.Windows.Forms.Label
        Me.lblBetweenStartTime = New System.Windows.Forms.Label
        Me.lblForAmount = New System.Windows.Forms.Label
        Me.lblForUnit = New System.Windows.Forms.Label
        Me.nmTo = New System.Windows.Forms.Label
        Me.nmEvery = New System.Windows.Forms.Label
        Me.nmTake = New System.Windows.Forms.Label
        Me.nmStart = New System.Windows.Forms.Label
        Me.nmOptions = New System.Windows.Forms.Label
        Me.nmTimesPer = New System.Windows.Forms.Label
        Me.nmHowOften = New System.Windows.Forms.Label
        Me.nmForHowLong = New System.Windows.Forms.Label
        Me.obTimesPer = New System.Windows.Forms.PictureBox
        Me.obEvery = New System.Windows.Forms.PictureBox
        Me.obAlways = New System.Windows.Forms.PictureBox
        Me.obUntil = New System.Windows.Forms.PictureBox
        Me.obFor = New System.Windows.Forms.PictureBox
        Me.nmUntil = New System.Windows.Forms.Label
        Me.nmAlways = New System.Windows.Forms.Label
        Me.nmFor = New System.Windows.Forms.Label
        Me.editBox2 = New System.Windows.Forms.TextBox
        Me.tpRefills = New System.Windows.Forms.TabPage
        Me.Frame3 = New System.Windows.Forms.Panel
        Me.nmDateFilled = New System.Windows.Forms.Label
        Me.lblDateFilled = New System.Windows.Forms.Label
        Me.nmOriginDate = New System.Windows.Forms.Label
        Me.lblOriginDate = New System.Windows.Forms.Label
        Me.nmPrescriptionID = New System.Windows.Forms.Label
        Me.lblPrescriptionID = New System.Windows.Forms.Label
        Me.nmRefillReminder = New System.Windows.Forms.Label
        Me.lblRefillReminder = New System.Windows.Forms.Label
        Me.nmRefillBy = New System.Windows.Forms.Label
        Me.lblRefillBy = New System.Windows.Forms.Label
        Me.nmRefills = New System.Windows.Forms.Label
        Me.lblRefills = New System.Windows.Forms.Label
        Me.editBox3 = New System.Windows.Forms.TextBox
        Me.tpNotes = New System.Windows.Forms.TabPage
        Me.Frame4 = New System.Windows.Forms.Panel
        Me.Notes = New System.Windows.Forms.TextBox
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.btnUndo = New System.Windows.Forms.ToolBarButton
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.btnPaste = New System.Windows.Forms.ToolBarButton
        Me.btnCut = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnCopy = New System.Windows.Forms.ToolBarButton
        Me.btnSep = New System.Windows.Forms.ToolBarButton
        Me.btnCalendarAdd = New System.Windows.Forms.ToolBarButton
        Me.btnCalendarDel = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1.Buttons.Add(Me.btnCut)
        Me.ToolBar1.Buttons.Add(Me.btnCopy)
        Me.ToolBar1.Buttons.Add(Me.btnPaste)
        Me.ToolBar1.Buttons.Add(Me.btnUndo)
        Me.ToolBar1.Buttons.Add(Me.btnSep)
        Me.ToolBar1.Buttons.Add(Me.btnCalendarAdd)
        Me.ToolBar1.Buttons.Add(Me.btnCalendarDel)
        Me.btnSep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PocketRx"

        'VScroll1
        Me.VScroll1.Visible = False
        Me.VScroll1.Parent = Me
        'TabControl1
        Me.TabControl1.Parent = Me
        'StatBarFrame
        Me.StatBarFrame.Parent = Me
        Me.ToolBar1.Parent = Me
        'StatBarFrame
        Me.StatBarFrame.Visible = False

        'lblColon
        Me.lblColon.Font = m_fntTitle
        Me.lblColon.ForeColor = SystemColors.Highlight
        Me.lblColon.Width = 8
        Me.lblColon.Text = ":"

        'lblStatBarName
        Me.lblStatBarName.Font = m_fntTitle
        Me.lblStatBarName.ForeColor = SystemColors.Highlight

        Me.lblColon.Parent = Me.StatBarFrame
        Me.pbStatusBar.Parent = Me.StatBarFrame
        Me.pbPocketRx.Parent = Me.StatBarFrame
        Me.lblStatBarName.Parent = Me.StatBarFrame
        'tpProperties
        Me.tpProperties.Text = "Properties"
        ' Font
        Me.nmPatient.Font = m_fntReg
        Me.lblPatient.Font = m_fntReg
        Me.nmManufacturer.Font = m_fntReg
        ' Text
        Me.nmPatient.Text = "Patient:"
        Me.nmPatient.TextAlign = ContentAlignment.TopRight
        Me.nmManufacturer.Text = "Manufacturer:"
        Me.nmManufacturer.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblManufacturer.Font = m_fntReg
        Me.nmStatus.Font = m_fntReg
        ' Text
        Me.nmStatus.Text = "Status:"
        Me.nmStatus.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblStatus.Font = m_fntReg
        Me.nmDiscardAfter.Font = m_fntReg
        ' Text
        Me.nmDiscardAfter.Text = "Discard After:"
        Me.nmDiscardAfter.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblDiscardAfter.Font = m_fntReg
        Me.nmDoctor.Font = m_fntReg
        ' Text
        Me.nmDoctor.Text = "Doctor:"
        Me.nmDoctor.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblDoctor.Font = m_fntReg
        Me.nmPharmacy.Font = m_fntReg
        ' Text
        Me.nmPharmacy.Text = "Pharmacy:"
        Me.nmPharmacy.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblPharmacy.Font = m_fntReg
        Me.nmDescription.Font = m_fntReg
        ' Text
        Me.nmDescription.Text = "Description:"
        Me.nmDescription.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblDescription.Font = m_fntReg
        Me.oCmbInput1.Visible = False
        Me.oCmbInput1.Font = m_fntReg
        Me.oCmbInput1.Location = New System.Drawing.Point(-100, -100)
        Me.editBox1.Visible = False
        Me.editBox1.Font = m_fntReg
        Me.editBox1.Location = New System.Drawing.Point(-100, -100)
        Me.lblID.Visible = False
        ' Font
        Me.nmName.Font = m_fntBld
        ' Text
        Me.nmName.Text = "Prescription:"
        Me.nmName.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblName.Font = m_fntReg
        ' tpDirections
        Me.tpDirections.Text = "Directions"
        ' Font
        Me.lblStartTime.Font = m_fntReg
        Me.lblEvery.Font = m_fntReg
        Me.lblTimesPerAmount.Font = m_fntReg
        Me.lblTake.Font = m_fntReg
        Me.oCmbInput2.Visible = False
        Me.oCmbInput2.Font = m_fntReg
        Me.oCmbInput2.Location = New System.Drawing.Point(-100, -100)
        Me.ckScheduleAwake.Font = m_fntReg
        ' Text
        Me.ckScheduleAwake.Text = "From"
        Me.ckRemindMe.Font = m_fntReg
        ' Text
        Me.ckRemindMe.Text = "Remind Me"
        Me.lblEveryUnit.Font = m_fntReg
        Me.lblTakeUnit.Font = m_fntReg
        Me.lblEndDate.Font = m_fntReg
        Me.lblStartDate.Font = m_fntReg
        Me.lblBetweenEndTime.Font = m_fntReg
        Me.lblBetweenStartTime.Font = m_fntReg
        Me.lblForAmount.Font = m_fntReg
        Me.lblForUnit.Font = m_fntReg
        Me.nmTo.Font = m_fntReg
        ' Text
        Me.nmTo.Text = "to"
        Me.nmEvery.Font = m_fntReg
        ' Text
        Me.nmEvery.Text = "Every"
        Me.nmTake.Font = m_fntBld
        ' Text
        Me.nmTake.Text = "Take:"
        Me.nmTake.TextAlign = ContentAlignment.TopRight
        Me.nmStart.Font = m_fntBld
        ' Text
        Me.nmStart.Text = "Start On:"
        Me.nmStart.TextAlign = ContentAlignment.TopRight
        Me.nmOptions.Font = m_fntBld
        ' Text
        Me.nmOptions.Text = "Options:"
        Me.nmTimesPer.Font = m_fntReg
        ' Text
        Me.nmTimesPer.Text = "times per day"
        Me.nmHowOften.Font = m_fntBld
        ' Text
        Me.nmHowOften.Text = "How Often?"
        Me.nmForHowLong.Font = m_fntBld
        ' Text
        Me.nmForHowLong.Text = "For How Long?"
        Me.nmUntil.Font = m_fntReg
        ' Text
        Me.nmUntil.Text = "Until"
        Me.nmAlways.Font = m_fntReg
        ' Text
        Me.nmAlways.Text = "Always"
        Me.nmFor.Font = New System.Drawing.Font("Tahoma", 8, FontStyle.Regular)
        ' Text
        Me.nmFor.Text = "For"
        Me.editBox2.Visible = False
        Me.editBox2.Font = m_fntReg
        Me.editBox2.Location = New System.Drawing.Point(-100, -100)
        ' tpRefills
        Me.tpRefills.Text = "Refills"
        ' Font
        Me.nmDateFilled.Font = m_fntReg
        ' Text
        Me.nmDateFilled.Text = "Date Filled:"
        Me.nmDateFilled.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblDateFilled.Font = m_fntReg
        Me.nmOriginDate.Font = m_fntReg
        ' Text
        Me.nmOriginDate.Text = "Origin Date:"
        Me.nmOriginDate.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblOriginDate.Font = m_fntReg
        Me.nmPrescriptionID.Font = m_fntReg
        ' Text
        Me.nmPrescriptionID.Text = "Prescription #:"
        Me.nmPrescriptionID.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblPrescriptionID.Font = m_fntReg
        Me.nmRefillReminder.Font = m_fntReg
        ' Text
        Me.nmRefillReminder.Text = "As Of:"
        Me.nmRefillReminder.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblRefillReminder.Font = m_fntReg
        Me.nmRefillBy.Font = m_fntReg
        ' Text
        Me.nmRefillBy.Text = "Refill By:"
        Me.nmRefillBy.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblRefillBy.Font = m_fntReg
        Me.nmRefills.Font = m_fntBld
        ' Text
        Me.nmRefills.Text = "Refills Avail:"
        Me.nmRefills.TextAlign = ContentAlignment.TopRight
        ' Font
        Me.lblRefills.Font = m_fntReg
        Me.editBox3.Visible = False
        Me.editBox3.Font = m_fntReg
        Me.editBox3.Location = New System.Drawing.Point(-100, -100)
        ' tpNotes
        Me.tpNotes.Text = "Notes"
        ' Font
        Me.Notes.Font = m_fntReg
        ' Multiline
        Me.Notes.Multiline = True
        ' ScrollBars
        Me.Notes.ScrollBars = ScrollBars.Vertical
        ' tpProperties
        Me.tpProperties.Parent = Me.TabControl1
        ' tpDirections
        Me.tpDirections.Parent = Me.TabControl1
        ' tpRefills
        Me.tpRefills.Parent = Me.TabControl1
        ' tpNotes
        Me.tpNotes.Parent = Me.TabControl1
        ' Frame1
        Me.Frame1.Parent = Me.tpProperties
        ' Frame2
        Me.Frame2.Parent = Me.tpDirections
        ' Frame3
        Me.Frame3.Parent = Me.tpRefills
        ' Frame4
        Me.Frame4.Parent = Me.tpNotes
        ' Frame1
        Me.Frame1.Visible = False
        ' Parent
        Me.nmPatient.Parent = Me.Frame1
        Me.lblPatient.Parent = Me.Frame1
        Me.nmManufacturer.Parent = Me.Frame1
        Me.lblManufacturer.Parent = Me.Frame1
        Me.nmStatus.Parent = Me.Frame1
        Me.lblStatus.Parent = Me.Frame1
        Me.nmDiscardAfter.Parent = Me.Frame1
        Me.lblDiscardAfter.Parent = Me.Frame1
        Me.nmDoctor.Parent = Me.Frame1
        Me.lblDoctor.Parent = Me.Frame1
        Me.nmPharmacy.Parent = Me.Frame1
        Me.lblPharmacy.Parent = Me.Frame1
        Me.nmDescription.Parent = Me.Frame1
        Me.lblDescription.Parent = Me.Frame1
        Me.oCmbInput1.Parent = Me.Frame1
        Me.editBox1.Parent = Me.Frame1
        Me.lblID.Parent = Me.Frame1
        Me.nmName.Parent = Me.Frame1
        Me.lblName.Parent = Me.Frame1

        'Frame2
        Me.Frame2.Visible = False
        ' Parent
        Me.lblStartTime.Parent = Me.Frame2
        Me.lblEvery.Parent = Me.Frame2
        Me.lblTimesPerAmount.Parent = Me.Frame2
        Me.lblTake.Parent = Me.Frame2
        Me.oCmbInput2.Parent = Me.Frame2
        Me.ckScheduleAwake.Parent = Me.Frame2
        Me.ckRemindMe.Parent = Me.Frame2
        Me.lblEveryUnit.Parent = Me.Frame2
        Me.lblTakeUnit.Parent = Me.Frame2
        Me.lblEndDate.Parent = Me.Frame2
        Me.lblStartDate.Parent = Me.Frame2
        Me.lblBetweenEndTime.Parent = Me.Frame2
        Me.lblBetweenStartTime.Parent = Me.Frame2
        Me.lblForAmount.Parent = Me.Frame2
        Me.lblForUnit.Parent = Me.Frame2
        Me.nmTo.Parent = Me.Frame2
        Me.nmEvery.Parent = Me.Frame2
        Me.nmTake.Parent = Me.Frame2
        Me.nmStart.Parent = Me.Frame2
        Me.nmOptions.Parent = Me.Frame2
        Me.nmTimesPer.Parent = Me.Frame2
        Me.nmHowOften.Parent = Me.Frame2
        Me.nmForHowLong.Parent = Me.Frame2
        Me.obTimesPer.Parent = Me.Frame2
        Me.obEvery.Parent = Me.Frame2
        Me.obAlways.Parent = Me.Frame2
        Me.obUntil.Parent = Me.Frame2
        Me.obFor.Parent = Me.Frame2
        Me.nmUntil.Parent = Me.Frame2
        Me.nmAlways.Parent = Me.Frame2
        Me.nmFor.Parent = Me.Frame2
        Me.editBox2.Parent = Me.Frame2
        ' Frame3
        Me.Frame3.Visible = False
        ' Parent
        Me.nmDateFilled.Parent = Me.Frame3
        Me.lblDateFilled.Parent = Me.Frame3
        Me.nmOriginDate.Parent = Me.Frame3
        Me.lblOriginDate.Parent = Me.Frame3
        Me.nmPrescriptionID.Parent = Me.Frame3
        Me.lblPrescriptionID.Parent = Me.Frame3
        Me.nmRefillReminder.Parent = Me.Frame3
        Me.lblRefillReminder.Parent = Me.Frame3
        Me.nmRefillBy.Parent = Me.Frame3
        Me.lblRefillBy.Parent = Me.Frame3
        Me.nmRefills.Parent = Me.Frame3
        Me.lblRefills.Parent = Me.Frame3
        Me.editBox3.Parent = Me.Frame3
        ' Frame4
        Me.Frame4.Visible = False
        ' Parent
        Me.Notes.Parent = Me.Frame4
        Me.m_Tmr = New System.Windows.Forms.Timer
        Me.m_Tmr.Enabled = False
        Me.m_Tmr.Interval = 1000
    End Sub


    ''' <summary>
    ''' Must run after InitializeComponent, which creates Frame1 to Frame3 and StatBarFrame. Before
    ''' that, each Parent would be set to Nothing and the line would belong to no panel.
    ''' </summary>
    Private Sub InitializeLines()
        lnName = New Line
        lnName.Parent = Me.Frame1
        lnDescription = New Line
        lnDescription.Parent = Me.Frame1
        lnPatient = New Line
        lnPatient.Parent = Me.Frame1
        lnPharmacy = New Line
        lnPharmacy.Parent = Me.Frame1
        lnDoctor = New Line
        lnDoctor.Parent = Me.Frame1
        lnDiscardAfter = New Line
        lnDiscardAfter.Parent = Me.Frame1
        lnStatus = New Line
        lnStatus.Parent = Me.Frame1
        lnManufacturer = New Line
        lnManufacturer.Parent = Me.Frame1

        ' Each group goes into the frame that holds the labels of the same names, so the lines
        ' appear and hide with their tab.
        lnStartDate = New Line
        lnStartDate.Parent = Me.Frame2
        lnStartTime = New Line
        lnStartTime.Parent = Me.Frame2
        lnTake = New Line
        lnTake.Parent = Me.Frame2
        lnTakeUnit = New Line
        lnTakeUnit.Parent = Me.Frame2
        lnTimesPerAmount = New Line
        lnTimesPerAmount.Parent = Me.Frame2
        lnEvery = New Line
        lnEvery.Parent = Me.Frame2
        lnEveryUnit = New Line
        lnEveryUnit.Parent = Me.Frame2
        lnForAmount = New Line
        lnForAmount.Parent = Me.Frame2
        lnForUnit = New Line
        lnForUnit.Parent = Me.Frame2
        lnEndDate = New Line
        lnEndDate.Parent = Me.Frame2
        lnBetweenStartTime = New Line
        lnBetweenStartTime.Parent = Me.Frame2
        lnBetweenEndTime = New Line
        lnBetweenEndTime.Parent = Me.Frame2

        lnRefills = New Line
        lnRefills.Parent = Me.Frame3
        lnRefillReminder = New Line
        lnRefillReminder.Parent = Me.Frame3
        lnRefillBy = New Line
        lnRefillBy.Parent = Me.Frame3
        lnPrescriptionID = New Line
        lnPrescriptionID.Parent = Me.Frame3
        lnOriginDate = New Line
        lnOriginDate.Parent = Me.Frame3
        lnDateFilled = New Line
        lnDateFilled.Parent = Me.Frame3

        StatBarLine = New Line
        StatBarLine.Parent = Me.StatBarFrame
    End Sub

    ''' <summary>
    ''' Must also run after InitializeComponent, since Controls.Add on a frame not yet created
    ''' throws. There is one picker per frame, so each tab has its own picker for dates.
    ''' </summary>
    Private Sub InitializeDatePickers()
        oDatePicker1 = New DateTimePickerControl.DateTimePicker
        oDatePicker2 = New DateTimePickerControl.DateTimePicker
        oDatePicker3 = New DateTimePickerControl.DateTimePicker

        ' Hidden and parked at (-100, -100), like the edit boxes and combo boxes, so it cannot be
        ' seen or tapped until moved over a field.
        oDatePicker1.Visible = False
        oDatePicker1.Location = New System.Drawing.Point(-100, -100)
        oDatePicker1.Size = New System.Drawing.Size(128, 20)
        oDatePicker1.Format = DateTimePickerControl.DateTimePickerFormat.[Short]
        oDatePicker1.Font = m_fntReg
        Me.Frame1.Controls.Add(oDatePicker1)

        oDatePicker2.Visible = False
        oDatePicker2.Location = New System.Drawing.Point(-100, -100)
        oDatePicker2.Size = New System.Drawing.Size(128, 20)
        oDatePicker2.Format = DateTimePickerControl.DateTimePickerFormat.[Short]
        oDatePicker2.Font = m_fntReg
        Me.Frame2.Controls.Add(oDatePicker2)

        oDatePicker3.Visible = False
        oDatePicker3.Location = New System.Drawing.Point(-100, -100)
        oDatePicker3.Size = New System.Drawing.Size(128, 20)
        oDatePicker3.Format = DateTimePickerControl.DateTimePickerFormat.[Short]
        oDatePicker3.Font = m_fntReg
        Me.Frame3.Controls.Add(oDatePicker3)
    End Sub

End Class
