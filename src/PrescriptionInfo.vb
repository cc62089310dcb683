' Declares the controls and working state of a tabbed Windows CE form, and builds it in a fixed
' order. The constructor creates the designer controls, sizes the id list, prepares the line and
' date-picker fields, and then docks the tab control and toolbar. Editing state is held in shared
' fields that the form's handlers can read and change: the current node, the old value, the active
' editor controls and several Boolean flags. Four tab pages, several panels and one vertical
' scroll bar hold the labels, edit boxes, combo boxes and check boxes.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports System.Threading

Partial Public Class PrescriptionInfo
    Inherits Form

    Private hook As MessageHook
    Private FrameTop As Integer
    Private OtherControl As Control
    Private oDatePicker As DateTimePickerControl.DateTimePicker
    Private oCmbInput As ComboBox
    Private oNode As Object   'stuff for Field
    Private oldValue As String   'another stuff for field
    ''' <summary>
    ''' Starts True when the instance is created, and the constructor does not clear it, so the form
    ''' counts as populating until other code sets it to False.
    ''' </summary>
    Private populatingForm As Boolean = True
    Private editBox As TextBox
    Private multiLineEditBox As TextBox
    ''' <summary>
    ''' Stays Nothing until the constructor ReDims it. After that it has one element with upper
    ''' bound 0, so index 0 exists as soon as the form is constructed.
    ''' </summary>
    Private oidList() As Long
    ''' <summary>
    ''' Each form instance creates its own three Tahoma fonts when its fields are initialized,
    ''' before the constructor body runs: 8-point regular, 8-point bold and 9-point bold.
    ''' </summary>
    Private m_fntReg As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Private m_fntBld As Font = New Font("Tahoma", 8, FontStyle.Bold)
    Private m_fntTitle As Font = New Font("Tahoma", 9, FontStyle.Bold)
    Private bInitialized As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it starts False, the default for a Visual Basic Boolean.
    ''' </summary>
    Private bShouldReallyClose As Boolean
    Private bShowingMsgBox As Boolean = False
    Private bDoNotChange As Boolean = False
    ''' <summary>
    ''' The slashes are quoted, so a format call writes them as literal characters instead of the
    ''' current culture's date separator.
    ''' </summary>
    Private Const DEFAULT_DATE_FORMAT As String = "MM'/'dd'/'yy'"
    Private Const DEFAULT_TIME_FORMAT As String = "'hh':'mm' 'tt"
    Private Const OTHER_STRING As String = "..."

    ''' <summary>
    ''' These line fields and StatBarLine are used by InitializeLines, which the constructor calls
    ''' only after InitializeComponent has run.
    ''' </summary>
    Friend lnName As Line
    Friend lnDescription As Line
    Friend lnPatient As Line
    Friend lnPharmacy As Line
    Friend lnDoctor As Line
    Friend lnDiscardAfter As Line
    Friend lnStatus As Line
    Friend lnManufacturer As Line
    Friend lnStartDate As Line
    Friend lnStartTime As Line
    Friend lnTake As Line
    Friend lnTakeUnit As Line
    Friend lnTimesPerAmount As Line
    Friend lnEvery As Line
    Friend lnEveryUnit As Line
    Friend lnForAmount As Line
    Friend lnForUnit As Line
    Friend lnEndDate As Line
    Friend lnBetweenStartTime As Line
    Friend lnBetweenEndTime As Line
    Friend lnRefills As Line
    Friend lnRefillReminder As Line
    Friend lnRefillBy As Line
    Friend lnPrescriptionID As Line
    Friend lnOriginDate As Line
    Friend lnDateFilled As Line
    Friend StatBarLine As Line

    ''' <summary>
    ''' These three pickers are separate from oDatePicker, the single picker field declared earlier;
    ''' the constructor calls InitializeDatePickers after InitializeLines.
    ''' </summary>
    Friend oDatePicker1 As DateTimePickerControl.DateTimePicker
    Friend oDatePicker2 As DateTimePickerControl.DateTimePicker
    Friend oDatePicker3 As DateTimePickerControl.DateTimePicker

    ''' <summary>
    ''' Declared WithEvents, so methods with a Handles m_Tmr.Tick clause are bound to whichever
    ''' Timer instance this field holds. Assigning a new instance moves that binding to it.
    ''' </summary>
    Friend WithEvents m_Tmr As System.Windows.Forms.Timer
    ''' <summary>
    ''' Private and WithEvents: events raised by the ClipBoard object can be handled through Handles
    ''' clauses on this form only.
    ''' </summary>
    Private WithEvents oUndo As ClipBoard

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The order of steps matters. TabControl1 and ToolBar1 are handed to
    ''' modDialog.DockTabsAndToolBar only at the end, after InitializeComponent, the ReDim and both
    ''' Initialize calls have run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Replaces Nothing with a one-element array; ReDim without Preserve yields a default
        ' element at index 0.
        ReDim oidList(0)

        InitializeLines()
        InitializeDatePickers()

        'Add any initialization after the InitializeComponent() call
        modDialog.DockTabsAndToolBar(TabControl1, ToolBar1)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Passes the disposing flag unchanged to Form.Dispose. That call disposes the child
        ' controls in the Controls collection, so this override adds no cleanup of its own.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Every designer field below is WithEvents, so Handles clauses bind to whatever control
    ''' instance the field currently holds.
    ''' </summary>
    Friend WithEvents StatBarFrame As System.Windows.Forms.Panel
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents pbStatusBar As System.Windows.Forms.PictureBox
    Friend WithEvents pbPocketRx As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatBarName As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpProperties As System.Windows.Forms.TabPage
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents oCmbInput1 As System.Windows.Forms.ComboBox
    Friend WithEvents editBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tpNotes As System.Windows.Forms.TabPage
    Friend WithEvents Frame4 As System.Windows.Forms.Panel
    Friend WithEvents Notes As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The Windows CE soft input panel; its Enabled state and EnabledChanged event reflect the
    ''' on-screen keyboard being shown or hidden.
    ''' </summary>
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents btnUndo As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' The only scroll bar declared on the form; the form's other visible controls are the tab
    ''' control, the toolbar and the status bar panel.
    ''' </summary>
    Friend WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Friend WithEvents btnPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents nmName As System.Windows.Forms.Label
    Friend WithEvents tpDirections As System.Windows.Forms.TabPage
    Friend WithEvents tpRefills As System.Windows.Forms.TabPage
    Friend WithEvents nmEvery As System.Windows.Forms.Label
    Friend WithEvents nmTake As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.Panel
    Friend WithEvents nmStart As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents nmTimesPer As System.Windows.Forms.Label
    Friend WithEvents lblTimesPerAmount As System.Windows.Forms.Label
    Friend WithEvents lblTake As System.Windows.Forms.Label
    Friend WithEvents nmOptions As System.Windows.Forms.Label
    Friend WithEvents nmHowOften As System.Windows.Forms.Label
    Friend WithEvents nmTo As System.Windows.Forms.Label
    Friend WithEvents nmForHowLong As System.Windows.Forms.Label
    Friend WithEvents lblTakeUnit As System.Windows.Forms.Label
    Friend WithEvents lblForAmount As System.Windows.Forms.Label
    Friend WithEvents btnCalendarDel As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnCalendarAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSep As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblRefills As System.Windows.Forms.Label
    Friend WithEvents nmRefills As System.Windows.Forms.Label
    Friend WithEvents lblRefillBy As System.Windows.Forms.Label
    Friend WithEvents nmRefillBy As System.Windows.Forms.Label
    Friend WithEvents lblRefillReminder As System.Windows.Forms.Label
    Friend WithEvents lblForUnit As System.Windows.Forms.Label
    Friend WithEvents nmRefillReminder As System.Windows.Forms.Label
    Friend WithEvents obTimesPer As System.Windows.Forms.PictureBox
    Friend WithEvents lblPrescriptionID As System.Windows.Forms.Label
    Friend WithEvents nmPrescriptionID As System.Windows.Forms.Label
    Friend WithEvents lblBetweenEndTime As System.Windows.Forms.Label
    Friend WithEvents lblOriginDate As System.Windows.Forms.Label
    Friend WithEvents lblBetweenStartTime As System.Windows.Forms.Label
    Friend WithEvents nmDescription As System.Windows.Forms.Label
    Friend WithEvents nmPharmacy As System.Windows.Forms.Label
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents obEvery As System.Windows.Forms.PictureBox
    Friend WithEvents nmOriginDate As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPharmacy As System.Windows.Forms.Label
    ''' <summary>
    ''' editBox2 and editBox3 sit beside editBox1 as designer-created text boxes. They are separate
    ''' from the editBox and multiLineEditBox fields, which start as Nothing.
    ''' </summary>
    Friend WithEvents editBox3 As System.Windows.Forms.TextBox
    Friend WithEvents obAlways As System.Windows.Forms.PictureBox
    Friend WithEvents editBox2 As System.Windows.Forms.TextBox
    Friend WithEvents obUntil As System.Windows.Forms.PictureBox
    Friend WithEvents nmDoctor As System.Windows.Forms.Label
    Friend WithEvents obFor As System.Windows.Forms.PictureBox
    Friend WithEvents Frame3 As System.Windows.Forms.Panel
    Friend WithEvents nmUntil As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblDoctor As System.Windows.Forms.Label
    Friend WithEvents nmAlways As System.Windows.Forms.Label
    Friend WithEvents lblDateFilled As System.Windows.Forms.Label
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents nmFor As System.Windows.Forms.Label
    Friend WithEvents nmPatient As System.Windows.Forms.Label
    Friend WithEvents lblManufacturer As System.Windows.Forms.Label
    Friend WithEvents nmDiscardAfter As System.Windows.Forms.Label
    Friend WithEvents nmManufacturer As System.Windows.Forms.Label
    Friend WithEvents lblEveryUnit As System.Windows.Forms.Label
    Friend WithEvents nmStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' Both check boxes are WithEvents, so their CheckedChanged events can be bound through Handles
    ''' clauses like the other designer controls.
    ''' </summary>
    Friend WithEvents ckRemindMe As System.Windows.Forms.CheckBox
    Friend WithEvents ckScheduleAwake As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiscardAfter As System.Windows.Forms.Label
    Friend WithEvents oCmbInput2 As System.Windows.Forms.ComboBox
    Friend WithEvents nmDateFilled As System.Windows.Forms.Label
    Friend WithEvents lblPatient As System.Windows.Forms.Label
#End Region

End Class
