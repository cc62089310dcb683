' Replacement for InTheHand.PocketOutlook, the library over the Pocket PC's Pocket Outlook
' calendar: only the members the program calls. The calendar is kept for real in calendar.xml in
' the program's folder, so appointments outlive a restart and can be read back.
Imports System.Xml

Namespace InTheHand.PocketOutlook

    Public Enum ItemType
        Appointment = 1
    End Enum

    Public Enum BusyStatus
        Free = 0
        Tentative = 1
        Busy = 2
        OutOfOffice = 3
    End Enum

    Public Enum Sensitivity
        Normal = 0
        [Private] = 2
    End Enum

    Public Enum RecurrenceType
        Daily = 0
        Weekly = 1
        Monthly = 2
        Yearly = 5
    End Enum

    <Flags()> Public Enum DaysOfWeek
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    Public Class OutlookApplication
        Implements IDisposable

        ''' <summary>The file the calendar is kept in.</summary>
        Public Shared CalendarFileName As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "calendar.xml")

        Public Function CreateAppointment() As Appointment
            Return New Appointment(Me)
        End Function

        ''' <summary>The stored appointment with this Oid; an Oid the calendar doesn't hold raises an error.</summary>
        Public Function GetItemFromOid(ByVal oid As Integer, ByVal type As ItemType) As Appointment
            Dim element As XmlElement = FindElement(Load(), oid)
            If element Is Nothing Then Throw New ArgumentException("No item with Oid " & oid & " in the calendar.")
            Return Appointment.FromElement(Me, element)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function Load() As XmlDocument
            Dim doc As New XmlDocument
            If System.IO.File.Exists(CalendarFileName) Then
                doc.Load(CalendarFileName)
            Else
                doc.LoadXml("<Calendar NextOid=""1""/>")
            End If
            Return doc
        End Function

        Friend Function FindElement(ByVal doc As XmlDocument, ByVal oid As Integer) As XmlElement
            Return CType(doc.DocumentElement.SelectSingleNode("Appointment[@Oid='" & oid & "']"), XmlElement)
        End Function
    End Class

    Public Class Appointment
        Private m_Application As OutlookApplication
        Private m_Oid As Integer
        Private m_Pattern As RecurrencePattern
        ''' <summary>For an occurrence of a series: the start it has in the series.</summary>
        Private m_OccurrenceOf As Appointment
        Private m_OriginalStart As Date

        Public Subject As String = ""
        Public Categories As String = ""
        Public Start As Date
        Public Duration As TimeSpan
        Public Body As String = ""
        Public Sensitivity As Sensitivity
        Public BusyStatus As BusyStatus
        Public ReminderSet As Boolean
        Public ReminderMinutesBeforeStart As TimeSpan

        Friend Sub New(ByVal application As OutlookApplication)
            m_Application = application
        End Sub

        Public ReadOnly Property Oid() As Integer
            Get
                Return m_Oid
            End Get
        End Property

        Public ReadOnly Property RecurrencePattern() As RecurrencePattern
            Get
                If m_Pattern Is Nothing Then m_Pattern = New RecurrencePattern(Me)
                Return m_Pattern
            End Get
        End Property

        ''' <summary>
        ''' Stores the appointment; a new one gets its Oid here. An occurrence of a series stores
        ''' only its own change, as an exception of the series.
        ''' </summary>
        Public Sub Save()
            Dim doc As XmlDocument = m_Application.Load()
            If m_OccurrenceOf IsNot Nothing Then
                Dim series As XmlElement = m_Application.FindElement(doc, m_OccurrenceOf.Oid)
                If series Is Nothing Then Throw New InvalidOperationException("The series is no longer in the calendar.")
                ' An occurrence keeps only its moved start here, and any other field changed on it
                ' is dropped, unlike Pocket Outlook, where an exception keeps its own subject,
                ' duration and other fields.
                Dim exception As XmlElement = doc.CreateElement("Exception")
                exception.SetAttribute("Original", XmlConvert.ToString(m_OriginalStart, XmlDateTimeSerializationMode.Unspecified))
                exception.SetAttribute("Start", XmlConvert.ToString(Start, XmlDateTimeSerializationMode.Unspecified))
                series.AppendChild(exception)
            Else
                Dim element As XmlElement = Nothing
                If m_Oid <> 0 Then element = m_Application.FindElement(doc, m_Oid)
                If element Is Nothing Then
                    If m_Oid = 0 Then
                        m_Oid = CInt(doc.DocumentElement.GetAttribute("NextOid"))
                        doc.DocumentElement.SetAttribute("NextOid", CStr(m_Oid + 1))
                    End If
                    element = doc.CreateElement("Appointment")
                    doc.DocumentElement.AppendChild(element)
                End If
                element.SetAttribute("Oid", CStr(m_Oid))
                element.SetAttribute("Subject", Subject)
                element.SetAttribute("Categories", Categories)
                element.SetAttribute("Start", XmlConvert.ToString(Start, XmlDateTimeSerializationMode.Unspecified))
                element.SetAttribute("Duration", XmlConvert.ToString(Duration))
                element.SetAttribute("Body", Body)
                element.SetAttribute("Sensitivity", Sensitivity.ToString())
                element.SetAttribute("BusyStatus", BusyStatus.ToString())
                element.SetAttribute("ReminderSet", XmlConvert.ToString(ReminderSet))
                element.SetAttribute("ReminderMinutesBeforeStart", XmlConvert.ToString(ReminderMinutesBeforeStart))
                element.RemoveAttribute("RecurrenceType")
                If m_Pattern IsNot Nothing Then m_Pattern.WriteTo(element)
            End If
            doc.Save(OutlookApplication.CalendarFileName)
        End Sub

        ''' <summary>Removes the appointment, with all its occurrences, from the calendar.</summary>
        Public Sub Delete()
            Dim doc As XmlDocument = m_Application.Load()
            Dim element As XmlElement = m_Application.FindElement(doc, m_Oid)
            If element Is Nothing Then Throw New InvalidOperationException("The item is no longer in the calendar.")
            element.ParentNode.RemoveChild(element)
            doc.Save(OutlookApplication.CalendarFileName)
        End Sub

        Friend Function OccurrenceAt(ByVal start As Date) As Appointment
            Dim occurrence As Appointment = CType(MemberwiseClone(), Appointment)
            occurrence.m_Pattern = Nothing
            occurrence.m_OccurrenceOf = Me
            occurrence.m_OriginalStart = start
            occurrence.Start = start
            Return occurrence
        End Function

        Friend Shared Function FromElement(ByVal application As OutlookApplication, ByVal element As XmlElement) As Appointment
            Dim item As New Appointment(application)
            item.m_Oid = CInt(element.GetAttribute("Oid"))
            item.Subject = element.GetAttribute("Subject")
            item.Categories = element.GetAttribute("Categories")
            item.Start = XmlConvert.ToDateTime(element.GetAttribute("Start"), XmlDateTimeSerializationMode.Unspecified)
            item.Duration = XmlConvert.ToTimeSpan(element.GetAttribute("Duration"))
            item.Body = element.GetAttribute("Body")
            item.Sensitivity = CType([Enum].Parse(GetType(Sensitivity), element.GetAttribute("Sensitivity")), Sensitivity)
            item.BusyStatus = CType([Enum].Parse(GetType(BusyStatus), element.GetAttribute("BusyStatus")), BusyStatus)
            item.ReminderSet = XmlConvert.ToBoolean(element.GetAttribute("ReminderSet"))
            item.ReminderMinutesBeforeStart = XmlConvert.ToTimeSpan(element.GetAttribute("ReminderMinutesBeforeStart"))
            If element.HasAttribute("RecurrenceType") Then item.RecurrencePattern.ReadFrom(element)
            Return item
        End Function
    End Class

    Public Class RecurrencePattern
        Private m_Appointment As Appointment

        Public RecurrenceType As RecurrenceType
        Public Interval As Integer = 1
        Public DayOfWeekMask As DaysOfWeek
        Public DayOfMonth As Integer
        Public MonthOfYear As Integer
        Public NoEndDate As Boolean = True
        Public PatternEndDate As Date
        Public Occurrences As Integer

        Friend Sub New(ByVal appointment As Appointment)
            m_Appointment = appointment
        End Sub

        ''' <summary>The occurrence of the series that starts on this date (and time); saving it moves only it.</summary>
        Public Function GetOccurrence(ByVal [date] As Date) As Appointment
            Dim current As Date = m_Appointment.Start
            Dim count As Integer = 0
            Do While current.Date <= [date].Date
                If current.Date = [date].Date Then Return m_Appointment.OccurrenceAt(current)
                count += 1
                If Occurrences > 0 And count >= Occurrences Then Exit Do
                If Not NoEndDate And current > PatternEndDate Then Exit Do
                Select Case RecurrenceType
                    Case RecurrenceType.Daily
                        current = current.AddDays(Interval)
                    Case RecurrenceType.Weekly
                        ' Weekly steps a whole week (7 times Interval days) from Start and ignores
                        ' DayOfWeekMask in this stub, unlike Pocket Outlook, where a weekly
                        ' pattern recurs on each day the mask sets; a Monday start with Monday and
                        ' Wednesday set finds no Wednesday occurrence here.
                        current = current.AddDays(7 * Interval)
                    Case RecurrenceType.Monthly
                        ' Monthly ignores DayOfMonth here and keeps Start's day, which AddMonths
                        ' clamps to the last day of a shorter month, unlike Pocket Outlook, where
                        ' a monthly pattern falls on DayOfMonth.
                        current = current.AddMonths(Interval)
                    Case Else
                        current = current.AddYears(1)
                End Select
            Loop
            Throw New ArgumentException("The series has no occurrence on " & [date].ToString())
        End Function

        Friend Sub WriteTo(ByVal element As XmlElement)
            element.SetAttribute("RecurrenceType", RecurrenceType.ToString())
            element.SetAttribute("Interval", CStr(Interval))
            element.SetAttribute("DayOfWeekMask", CStr(CInt(DayOfWeekMask)))
            element.SetAttribute("DayOfMonth", CStr(DayOfMonth))
            element.SetAttribute("MonthOfYear", CStr(MonthOfYear))
            element.SetAttribute("NoEndDate", XmlConvert.ToString(NoEndDate))
            element.SetAttribute("PatternEndDate", XmlConvert.ToString(PatternEndDate, XmlDateTimeSerializationMode.Unspecified))
            element.SetAttribute("Occurrences", CStr(Occurrences))
        End Sub

        Friend Sub ReadFrom(ByVal element As XmlElement)
            RecurrenceType = CType([Enum].Parse(GetType(RecurrenceType), element.GetAttribute("RecurrenceType")), RecurrenceType)
            Interval = CInt(element.GetAttribute("Interval"))
            DayOfWeekMask = CType(CInt(element.GetAttribute("DayOfWeekMask")), DaysOfWeek)
            DayOfMonth = CInt(element.GetAttribute("DayOfMonth"))
            MonthOfYear = CInt(element.GetAttribute("MonthOfYear"))
            NoEndDate = XmlConvert.ToBoolean(element.GetAttribute("NoEndDate"))
            PatternEndDate = XmlConvert.ToDateTime(element.GetAttribute("PatternEndDate"), XmlDateTimeSerializationMode.Unspecified)
            Occurrences = CInt(element.GetAttribute("Occurrences"))
        End Sub
    End Class

End Namespace
