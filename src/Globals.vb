' Holds the program-wide state and constants: the data and settings XML documents, their file
' paths, the main form, a clipboard object and a Pocket Outlook application instance, along with
' element names, layout sizes and icon indexes. The XML documents and the Outlook instance are
' created when the module is first used. The two file paths stay Nothing until InitializeGlobals
' runs, so it must be called before either path is read.
Imports System.IO
Imports System.Reflection

Module Globals
    '   Global variables
    Public MainForm As frmDisplayXML
    ''' <summary>
    ''' Settings document, kept separate from the data document in gXML; it starts out empty.
    ''' </summary>
    Public gAppSettingsXML As New System.Xml.XmlDocument
    Public gClipBoard As ClipBoard
    ''' <summary>
    ''' Nothing until InitializeGlobals sets it to settings.prx in the executable's folder.
    ''' </summary>
    Public gAppSettingsFileName As String
    ''' <summary>
    ''' Data document; it starts out empty.
    ''' </summary>
    Public gXML As New System.Xml.XmlDocument
    ''' <summary>
    ''' Nothing until InitializeGlobals sets it to data.prx in the executable's folder.
    ''' </summary>
    Public gFileName As String
    '   Global constants
    Public Const gAppTitle As String = "PocketRx"
    Public Const UNTITLED_TEXT As String = "Untitled"
    Public Const INSURANCE_EFFECTIVE_STATUS As String = "Effective"
    Public Const DEFAULT_TAKE_REMINDER_CATEGORY As String = "PocketRx"
    '   Element names for Xpath queries.
    '   Should be updated if any of these names change in the xml output file
    Public Const PATIENT_ELEMENT_PARENT_NAME As String = "Patients"
    Public Const PATIENT_ELEMENT_NAME As String = "Patient"
    Public Const INSURANCE_ELEMENT_PARENT_NAME As String = "Insurance"
    Public Const INSURANCE_ELEMENT_NAME As String = "Policy"
    Public Const PRESCRIPTION_ELEMENT_PARENT_NAME As String = "Prescriptions"
    Public Const PRESCRIPTION_ELEMENT_NAME As String = "Prescription"
    Public Const DOCTOR_ELEMENT_PARENT_NAME As String = "Physicians"
    Public Const DOCTOR_ELEMENT_NAME As String = "Doctor"
    ''' <summary>
    ''' Holds the same text as gAppTitle but is a separate constant, so changing the title does not
    ''' rename the root element.
    ''' </summary>
    Public Const ROOT_ELEMENT_NAME As String = "PocketRx"
    Public Const PHARMACY_ELEMENT_PARENT_NAME As String = "Pharmacies"
    Public Const PHARMACY_ELEMENT_NAME As String = "Pharmacy"
    Public Const TAKE_ELEMENT_NAME As String = "Take_Amount"
    Public Const EVERY_ELEMENT_NAME As String = "Every_Amount"
    Public Const TIMESPER_ELEMENT_NAME As String = "Times_Per_Amount"
    Public Const FORAMOUNT_ELEMENT_NAME As String = "For_Amount"
    Public Const TAKEUNIT_ELEMENT_PARENT_NAME As String = "Take_Units"
    Public Const TAKEUNIT_ELEMENT_NAME As String = "Take_Unit"
    Public Const POLICYTYPE_ELEMENT_PARENT_NAME As String = "Policy_Types"
    Public Const POLICYTYPE_ELEMENT_NAME As String = "Policy_Type"
    '   Form field constants
    Public Const FIELD_LEFT As Integer = 83
    Public Const FIELD_NAME_LEFT As Integer = 0
    Public Const FIELD_WIDTH As Integer = 136
    Public Const FIELD_HEIGHT As Integer = 16
    Public Const HORIZONTAL_SPACING As Integer = 7
    Public Const VERTICAL_SPACING As Integer = 3
    Public Const LINE_SPACING As Integer = 0
    '   Image constatns
    Public Const LOGO_HEIGHT As Integer = 46
    Public Const LOGO_WIDTH As Integer = 240
    '   Icon index numbers - must match indexes in ImageList object on DisplayXML form
    Public Const ICON_INDEX_PATIENTS As Integer = 0
    Public Const ICON_INDEX_PATIENT_BOY As Integer = 1
    Public Const ICON_INDEX_PATIENT_GIRL As Integer = 2
    Public Const ICON_INDEX_INSURANCE As Integer = 3
    Public Const ICON_INDEX_PRESCRIPTION As Integer = 4
    Public Const ICON_INDEX_DOCTORS As Integer = 5
    Public Const ICON_INDEX_POCKETRX As Integer = 6
    Public Const ICON_INDEX_PHARMACY As Integer = 7
    Public Const ICON_INDEX_PRESCRIPTION_CALENDAR As Integer = 8
    Public Const ICON_INDEX_PRESCRIPTION_DISCARDED As Integer = 9
    Public Const ICON_INDEX_PRESCRIPTION_CALENDAR_BELL As Integer = 10
    Public Const ICON_INDEX_PRESCRIPTION_TASK As Integer = 11
    Public Const ICON_INDEX_PRESCRIPTION_TASK_BELL As Integer = 12
    Public Const ICON_INDEX_PRESCRIPTION_CALENDAR_TASK As Integer = 13
    Public Const ICON_INDEX_PRESCRIPTION_CALENDAR_TASK_BELL As Integer = 14
    Public Const ICON_INDEX_INSURANCE_EXPIRED As Integer = 15
    Public Const ICON_INDEX_PATIENT_ALLERGIES As Integer = 16
    Public Const ICON_INDEX_PATIENT_MEDICAL_HISTORY As Integer = 17
    Public Const ICON_INDEX_NOTES As Integer = 18
    Public Const ICON_INDEX_INSURANCE_RX_COPAY As Integer = 19
    Public Const ICON_INDEX_INSURANCE_SERVICE_COPAY As Integer = 20
    Public Const ICON_INDEX_CALENDAR_DEL As Integer = 21
    Public Const ICON_INDEX_CALENDAR_ADD As Integer = 22
    Public Const ICON_INDEX_COPY As Integer = 23
    Public Const ICON_INDEX_CUT As Integer = 24
    Public Const ICON_INDEX_PASTE As Integer = 25
    Public Const ICON_INDEX_UNDO As Integer = 26
    Public Const ICON_INDEX_TASK_DEL As Integer = 27
    Public Const ICON_INDEX_TASK_ADD As Integer = 28
    Public Const ICON_INDEX_OPTION_ON As Integer = 29
    Public Const ICON_INDEX_OPTION_OFF As Integer = 30
    Public Const ICON_INDEX_INSURANCES As Integer = 31
    Public Const ICON_INDEX_PHARMACIES As Integer = 32
    Public Const ICON_INDEX_PHYSICIANS As Integer = 33
    Public Const ICON_INDEX_PRESCRIPTION_REFILLS As Integer = 34
    Public Const ICON_INDEX_PRESCRIPTION_DIRECTIONS As Integer = 35


    ''' <summary>
    ''' Built as a field initializer, so the Pocket Outlook application object exists as soon as the
    ''' module is first used, before InitializeGlobals.
    ''' </summary>
    Public appPO As New InTheHand.PocketOutlook.OutlookApplication

    Public Sub InitializeGlobals()
        Dim sApplicationPathName As String
        ' CodeBase gives the assembly location as a URI string. Uri.LocalPath turns it into a
        ' file-system path, and GetDirectoryName removes the executable's file name, leaving its
        ' folder.
        sApplicationPathName = Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath)
        ' The backslash is added by hand because the folder path has no trailing separator, which
        ' puts both files directly beside the executable.
        gFileName = sApplicationPathName + "\data.prx"
        gAppSettingsFileName = sApplicationPathName + "\settings.prx"
    End Sub
End Module
