Imports System.Xml
Imports InTheHand.PocketOutlook

''' <summary>
''' Tests the reminder side of prescriptions, both through the prescription form's toolbar and
''' option controls and by calling the calendar helpers directly. Each test checks the appointments
''' a change leaves in the calendar through their oids.
''' </summary>
Public Class ReminderTests
    Inherits ProgramTest

    ''' <summary>
    ''' The toolbar's click handler is private, so it is invoked through reflection with the form's
    ''' own toolbar as sender.
    ''' </summary>
    Private Sub Press(ByVal rx As PrescriptionInfo, ByVal button As ToolBarButton)
        Raise(rx, "ToolBar1_ButtonClick", rx.ToolBar1, New ToolBarButtonClickEventArgs(button))
    End Sub

    ''' <summary>
    ''' Reads the comma-separated oid list of the first prescription from the file on disk, so it
    ''' reflects only what has been saved.
    ''' </summary>
    Private Function OidList() As String
        Return XMLSupport.GetElementText(Saved().GetElementsByTagName("Prescription")(0), "Oid_List")
    End Function

    Private Function Appointment(ByVal oid As String) As Appointment
        Return appPO.GetItemFromOid(CInt(oid), ItemType.Appointment)
    End Function

    <Fact>
    Public Sub ToolbarAddsRecreatesAndRemovesTakeReminders()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPrescription.PerformClick()
        Dim rx As PrescriptionInfo = form.frmPrescriptionInfo
        rx.lblName.Text = "Amoxicillin"
        rx.lblStartTime.Text = "9:00 AM"
        ' Start deletes the calendar file, so the first appointment made gets oid 1 and the list
        ' holds just "1".
        Press(rx, rx.btnCalendarAdd)
        Assert.Equal("1", OidList())
        ' The subject fills in the drug name, while the empty dose, unit and patient still leave
        ' their separators and brackets.
        Assert.Equal("Take Amoxicillin:  : ()", Appointment("1").Subject)
        Assert.Equal(#9:00:00 AM#.TimeOfDay, Appointment("1").Start.TimeOfDay)
        Assert.True(rx.btnCalendarDel.Enabled)

        ' The message box is modal, so the answer is scheduled before the change that raises it,
        ' and the timer presses OK while the box blocks.
        Program.Answer(DialogResult.OK)
        ' Changing the times per day deletes appointment 1 and makes three new ones. They are
        ' spread over the waking hours six hours apart, at 8, 14 and 20 o'clock.
        rx.lblTimesPerAmount.Text = "3"
        Assert.StartsWith("Changing the Times Per Day for this prescription will delete the item", Messages.Single())
        Dim oids() As String = OidList().Split(","c)
        Assert.Equal(3, oids.Length)
        Assert.False(PoomSupport.AppointmentExists(appPO, 1))
        Assert.Equal({8, 14, 20}, oids.Select(Function(o) Appointment(o).Start.Hour).ToArray())

        ' The reminder, name, patient and notes changes are not applied at once. After the typing
        ' pause, every appointment is updated in place under the same oids.
        Raise(rx.ckRemindMe, "OnClick", EventArgs.Empty)
        rx.lblName.Text = "Amoxil"
        rx.lblPatient.Text = "Ann"
        rx.Notes.Text = "With food"
        WaitForPause(rx.m_Tmr)
        Assert.False(Appointment(oids(0)).ReminderSet)
        Assert.Equal("Take Amoxil:  : (Ann)", Appointment(oids(2)).Subject)
        Assert.Equal("With food", Appointment(oids(1)).Body)

        ' Switching to always asks first and then re-creates the appointments. The oids are
        ' therefore read again before the recurrence is checked for no end date.
        Program.Answer(DialogResult.OK)
        Raise(rx.obAlways, "OnClick", EventArgs.Empty)
        Assert.Equal("Always", CType(Saved().GetElementsByTagName("Prescription")(0), XmlElement).GetAttribute("How_Long_Type"))
        oids = OidList().Split(","c)
        Assert.True(Appointment(oids(0)).RecurrencePattern.NoEndDate)

        ' Removing the reminders asks for confirmation, empties the oid list, deletes every
        ' appointment from the previous list and turns the add button back on.
        Program.Answer(DialogResult.OK)
        Press(rx, rx.btnCalendarDel)
        Assert.Equal("", OidList())
        Assert.False(oids.Any(Function(o) PoomSupport.AppointmentExists(appPO, CLng(o))))
        Assert.True(rx.btnCalendarAdd.Enabled)
    End Sub

    <Fact>
    Public Sub EveryHoursIsFittedToTheWakingHoursAroundTheTakeTime()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPrescription.PerformClick()
        Dim rx As PrescriptionInfo = form.frmPrescriptionInfo
        ' The schedule is every 5 hours within waking hours, with a 7 PM take time. Counting back
        ' from 7 PM gives 2 PM and 9 AM; the next step, 4 AM, falls before the waking start, so
        ' the doses run from 9 AM to 7 PM.
        Raise(rx.obEvery, "OnClick", EventArgs.Empty)
        rx.lblEvery.Text = "5"
        rx.lblEveryUnit.Text = "hour(s)"
        rx.ckScheduleAwake.Checked = True
        rx.lblStartTime.Text = "7:00 PM"
        Program.Answer(DialogResult.OK)
        Press(rx, rx.btnCalendarAdd)
        Assert.EndsWith("From:  " & #9:00:00 AM#.ToShortTimeString() & "-" & #7:00:00 PM#.ToShortTimeString(), Messages.Single())
        ' The fitted start is stored as the prescription's between-start time.
        Assert.Equal(#9:00:00 AM#.ToShortTimeString(), CType(Saved().GetElementsByTagName("Prescription")(0), XmlElement).GetAttribute("Between_Start_Time"))
    End Sub

    <Fact>
    Public Sub DeletingAPrescriptionRemovesItsReminders()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPrescription.PerformClick()
        Dim rx As PrescriptionInfo = form.frmPrescriptionInfo
        rx.lblStartTime.Text = "9:00 AM"
        Press(rx, rx.btnCalendarAdd)
        rx.Close()
        ' Stores 0 for the delete-item prompt setting before deleting. The test then expects
        ' exactly one message box, the calendar warning.
        AppSupport.SavePromptWarnSetting("Delete_Item", 0)
        Program.Answer(DialogResult.Yes)
        form.mnuDelete.PerformClick()
        Assert.StartsWith("Deleting this item will remove it from your Calendar.", Messages.Single())
        ' Answering Yes must remove both the appointment with oid 1 and the prescription from the
        ' saved file.
        Assert.False(PoomSupport.AppointmentExists(appPO, 1))
        Assert.Equal(0, Saved().GetElementsByTagName("Prescription").Count)
    End Sub

    <Fact>
    Public Sub DailyDosesAreSpreadOverWakingHours()
        Dim exception As Date, list(2) As Date, hasException As Boolean
        ' Three doses between 8 AM and 8 PM lie 720 / 2 = 360 minutes apart. A take time of
        ' exactly 8 AM therefore gives 8 AM, 2 PM and 8 PM with no exception.
        PoomSupport.BuildDailyStartDateList(3, #1/5/2026 8:00:00 AM#, #8:00:00 AM#, #8:00:00 PM#, exception, list, hasException)
        Assert.Equal({#1/5/2026 8:00:00 AM#, #1/5/2026 2:00:00 PM#, #1/5/2026 8:00:00 PM#}, list)
        Assert.False(hasException)

        ' A take time of 9 AM falls between slots. The list still starts at the 8 AM slot, and the
        ' 9 AM time is handed back as an exception date.
        PoomSupport.BuildDailyStartDateList(3, #1/5/2026 9:00:00 AM#, #8:00:00 AM#, #8:00:00 PM#, exception, list, hasException)
        Assert.Equal(#1/5/2026 8:00:00 AM#, list(0))
        Assert.True(hasException)
        Assert.Equal(#1/5/2026 9:00:00 AM#, exception)

        ' At 11:30 AM the 8 AM slot has passed, so the list starts at 2 PM and the 8 AM dose moves
        ' to the next day.
        PoomSupport.BuildDailyStartDateList(3, #1/5/2026 11:30:00 AM#, #8:00:00 AM#, #8:00:00 PM#, exception, list, hasException)
        Assert.Equal({#1/5/2026 2:00:00 PM#, #1/5/2026 8:00:00 PM#, #1/6/2026 8:00:00 AM#}, list)
        ' The same case is run under a day-first culture, with day 13, which cannot be read as a
        ' month, and must give the same dates. The culture is restored in Finally so later tests
        ' are unaffected.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            PoomSupport.BuildDailyStartDateList(3, #1/13/2026 11:30:00 AM#, #8:00:00 AM#, #8:00:00 PM#, exception, list, hasException)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal({#1/13/2026 2:00:00 PM#, #1/13/2026 8:00:00 PM#, #1/14/2026 8:00:00 AM#}, list)

        ' Minutes between doses are set against the waking span. 720 / 240 = 3 intervals gives 4
        ' doses, and 720 / 300 truncates to 2 and gives 3. Equal start and end count as a whole
        ' day, so 1440 / 360 = 4.
        Assert.Equal(4, PoomSupport.ComputeTimesPerFromEvery(240, #8:00:00 AM#, #8:00:00 PM#))
        Assert.Equal(3, PoomSupport.ComputeTimesPerFromEvery(300, #8:00:00 AM#, #8:00:00 PM#))
        Assert.Equal(4, PoomSupport.ComputeTimesPerFromEvery(360, #8:00:00 AM#, #8:00:00 AM#))
    End Sub

    <Fact>
    Public Sub EndDatesCountFromTheStartDay()
        ' The start day counts as day one, so 3 days from the 5th ends on the 7th. Weeks add 7
        ' days each, months and years keep the day of the month, and a count of doses gives the
        ' empty date.
        Assert.Equal(#1/7/2026#, PoomSupport.ComputeEndDate(#1/5/2026#, 3, "day(s)"))
        Assert.Equal(#1/19/2026#, PoomSupport.ComputeEndDate(#1/5/2026#, 2, "week(s)"))
        Assert.Equal(#2/5/2026#, PoomSupport.ComputeEndDate(#1/5/2026#, 1, "month(s)"))
        Assert.Equal(#1/5/2027#, PoomSupport.ComputeEndDate(#1/5/2026#, 1, "year(s)"))
        Assert.Equal(New Date, PoomSupport.ComputeEndDate(#1/5/2026#, 10, "dose(s)"))
    End Sub

    <Fact>
    Public Sub DosesAreSharedOutBetweenTheDailySeries()
        Program.Start()
        Dim oids() As Long
        ' Ten doses at three a day are shared out as 10 \ 3 = 3 per daily series, with the 1 left
        ' over going to the first, giving 4, 3 and 3 occurrences.
        Assert.True(PoomSupport.AddTakeAppointments(appPO, "Rx", "1", "tablet(s)", "3", "day", "", "", "10", "dose(s)", #1/5/2026 8:00:00 AM#, Nothing, "For", "TimesPer", "PocketRx", "", True, #8:00:00 AM#, #8:00:00 PM#, "Ann", oids))
        Assert.Equal({4, 3, 3}, oids.Select(Function(o) Appointment(o).RecurrencePattern.Occurrences).ToArray())
        ' With 2 doses the shares are 1, 1 and 0. The series with no doses is not made, which
        ' leaves oid 0 in its slot.
        Assert.True(PoomSupport.AddTakeAppointments(appPO, "Rx", "1", "tablet(s)", "3", "day", "", "", "2", "dose(s)", #1/5/2026 8:00:00 AM#, Nothing, "For", "TimesPer", "PocketRx", "", True, #8:00:00 AM#, #8:00:00 PM#, "Ann", oids))
        Assert.Equal(0L, oids(2))

        ' Every 4 hours from 8 AM, within 8 AM to 8 PM, makes one daily series per time, at 8, 12,
        ' 16 and 20 o'clock, each ending on the until date.
        Assert.True(PoomSupport.AddTakeAppointments(appPO, "Rx", "1", "tablet(s)", "", "day", "4", "hour(s)", "", "", #1/5/2026 8:00:00 AM#, #2/1/2026#, "Until", "Every", "PocketRx", "", True, #8:00:00 AM#, #8:00:00 PM#, "Ann", oids))
        Assert.Equal({8, 12, 16, 20}, oids.Select(Function(o) Appointment(o).Start.Hour).ToArray())
        Assert.Equal(#2/1/2026#, Appointment(oids(0)).RecurrencePattern.PatternEndDate)
    End Sub

    <Fact>
    Public Sub UnknownScheduleFailsAndMissingAppointmentsCountAsDeleted()
        Program.Start()
        ' The oid array holds 5 beforehand so the test can show that failing calls leave it
        ' untouched.
        Dim oids() As Long = {5}
        ' An unknown schedule type and an unknown interval unit must each make the call return
        ' False.
        Assert.False(PoomSupport.AddTakeAppointments(appPO, "Rx", "1", "", "3", "day", "", "", "", "", Today, Today, "Always", "Sometimes", "PocketRx", "", True, #8:00:00 AM#, #8:00:00 PM#, "", oids))
        Assert.False(PoomSupport.AddTakeAppointments(appPO, "Rx", "1", "", "", "day", "2", "fortnight(s)", "", "", Today, Today, "Always", "Every", "PocketRx", "", True, #8:00:00 AM#, #8:00:00 PM#, "", oids))
        Assert.Equal({5L}, oids)
        ' No appointment with oid 5 exists in the fresh calendar, yet deleting it succeeds and the
        ' list is reported as not in the calendar.
        Assert.True(PoomSupport.DeleteAppointment(appPO, 5))
        Assert.False(PoomSupport.InCalendar(appPO, oids))
    End Sub
End Class
