' Runs manual checks of the reminder scheduling and Pocket Outlook helpers by calling them with
' fixed inputs and showing or saving the results. StartDateListTest runs BuildDailyStartDateList
' on eight combinations of first dose time, allowed window and dose count, and shows each result
' in a message box. It then creates six appointments through AddAppointment that differ in
' recurrence and reminder settings. EndDateTest builds a recurring appointment directly through
' the InTheHand object model, and TakeApptTest calls AddTakeAppointments once. The only state the
' subs share is appPO, which the first and last pass to the helpers.
Imports InTheHand.PocketOutlook

Module PoomTest
    Public Sub StartDateListTest()
        Dim testLongDateAppID As Long
        ' First dose time for the early cases. The window dates below fall in other years, so
        ' across the cases what changes is the window's length and where this time of day sits
        ' within it.
        Dim dTakeStart As Date = #4/26/2003 4:00:00 PM#
        Dim sStr As String

        Dim dExceptionDate As Date
        Dim bHasException As Boolean

        Dim dStartDate As Date
        Dim dBetweenStart As Date
        Dim dBetweenEnd As Date

        Dim StartDateList() As Date

        Dim iTimesPer As Integer
        Dim indx As Integer


        ' The window starts at 3 PM and ends at 3 AM the next day, so it spans midnight.
        dBetweenStart = #3/1/2002 3:00:00 PM#
        dBetweenEnd = #3/2/2002 3:00:00 AM#

        iTimesPer = 8

        ' ReDim with upper bound iTimesPer makes iTimesPer + 1 slots. The display loop reads only
        ' 0 to iTimesPer - 1, so with 8 doses slot 8 is never shown.
        ReDim StartDateList(iTimesPer)

        ' After the call this sub reads dExceptionDate, bHasException and StartDateList, so their
        ' values come back from the call. bHasException is never assigned here.
        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        ' sStr is rebuilt for each case. It holds either the exception date and a blank line, or
        ' nothing, followed by one start time per line.
        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        ' The window runs from 7 AM to 10 PM on one day, and the first dose falls at 10 PM, which
        ' is the window's closing time.
        dTakeStart = #4/26/2003 10:00:00 PM#
        dBetweenStart = #3/1/2002 7:00:00 AM#
        dBetweenEnd = #3/1/2002 10:00:00 PM#

        iTimesPer = 4

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        ' Same 3 PM start as the first case, but the window runs to 5 AM, fourteen hours, with
        ' five doses.
        dTakeStart = #4/26/2003 4:00:00 PM#
        dBetweenStart = #3/1/2002 3:00:00 PM#
        dBetweenEnd = #3/2/2002 5:00:00 AM#

        iTimesPer = 5

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        ' The first dose is at 8 AM, the window's opening time, and the window runs seventeen
        ' hours to 1 AM the next day.
        dTakeStart = #4/26/2003 8:00:00 AM#
        dBetweenStart = #3/1/2002 8:00:00 AM#
        dBetweenEnd = #3/2/2002 1:00:00 AM#

        iTimesPer = 5

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        dTakeStart = #4/26/2003 6:00:00 PM#
        dBetweenStart = #3/1/2002 1:00:00 PM#
        dBetweenEnd = #3/1/2002 8:00:00 PM#

        iTimesPer = 5

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        ' Window start equals window end, a zero-length span, with twelve doses.
        dTakeStart = #4/26/2003 6:00:00 PM#
        dBetweenStart = #3/1/2002 6:00:00 PM#
        dBetweenEnd = #3/1/2002 6:00:00 PM#

        iTimesPer = 12

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        dTakeStart = #4/26/2003 6:00:00 PM#
        dBetweenStart = #3/1/2003 8:00:00 AM#
        dBetweenEnd = #3/1/2003 8:00:00 PM#

        iTimesPer = 3

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        ' Keeps the previous window and changes only the dose count.
        dTakeStart = #4/26/2003 6:00:00 PM#
        iTimesPer = 7

        ReDim StartDateList(iTimesPer)

        Call BuildDailyStartDateList(iTimesPer, dTakeStart, dBetweenStart, dBetweenEnd, dExceptionDate, StartDateList, bHasException)

        If (bHasException = True) Then
            sStr = "Except Date: " & dExceptionDate & vbCr & vbCr
        Else
            sStr = ""
        End If

        For indx = 0 To iTimesPer - 1
            sStr = sStr & StartDateList(indx) & vbCr
        Next

        Call MsgBox(sStr)


        Erase StartDateList

        ' Testing
        testLongDateAppID = AddAppointment(appPO, "Test: non-recurring, no reminder", "PocketRx", #4/26/2003 10:00:00 AM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_NONE, 1, "", False, 1, 0, False)

        ' Each call overwrites testLongDateAppID, so only the last ID is kept. Across the calls,
        ' the recurrence constant, the Boolean that the subjects link to a reminder, and the
        ' number after that Boolean all change. That number is 1 for most calls, 2 for every other
        ' month and 0 for yearly.
        testLongDateAppID = AddAppointment(appPO, "Test: non-recurring, reminder at 11:00AM", "PocketRx", #4/26/2003 11:00:00 AM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_NONE, 1, "", True, 1, 0, False)

        testLongDateAppID = AddAppointment(appPO, "New Test: recurring, reminder at 6:00PM, no end date", "PocketRx", #4/26/2003 6:00:00 PM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_WEEKLY, 1, "", True, 1, 0, False)

        testLongDateAppID = AddAppointment(appPO, "New Test: recurrs monthly, reminder at 7:00PM, no end date", "PocketRx", #4/26/2003 7:00:00 PM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_MONTHLY, 1, "", True, 1, 0, False)

        testLongDateAppID = AddAppointment(appPO, "New Test: recurrs ever other month, reminder at 8:00PM, no end date", "PocketRx", #4/26/2003 8:00:00 PM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_MONTHLY, 1, "", True, 2, 0, False)

        testLongDateAppID = AddAppointment(appPO, "New Test: recurrs ever April, reminder at 9:00PM, no end date", "PocketRx", #4/26/2003 9:00:00 PM#, dStartDate, "These are the notes: NEW POOM", RECURRENCE_TYPE_YEARLY, 1, "", True, 0, 0, False)
    End Sub

    Public Sub EndDateTest()
        Dim oOlApp As OutlookApplication
        Dim oAppt As Appointment
        Dim oPattern As RecurrencePattern

        oOlApp = New OutlookApplication()
        oAppt = oOlApp.CreateAppointment()

        oAppt.Subject = "This is a test"
        oAppt.Categories = "TEST"
        oAppt.Start = New Date(1999, 4, 5, 10, 0, 0)
        oAppt.BusyStatus = BusyStatus.Free

        ' The pattern comes from the appointment, so the settings below apply to it before Save.
        oPattern = oAppt.RecurrencePattern
        oPattern.RecurrenceType = RecurrenceType.Daily
        ' Both an occurrence count of 1 and a pattern end date are set on this pattern.
        oPattern.Occurrences = 1
        oPattern.NoEndDate = False
        ' The end date is midnight today plus 30 days, while Start is fixed in 1999.
        oPattern.PatternEndDate = DateAdd(DateInterval.Day, 30, Today)
        oAppt.Save()
    End Sub

    Public Sub TakeApptTest()
        Dim testLongDateAppList() As Long

        ' "Always" and "TimesPer" are the same strings that the PrescriptionInfo option handlers
        ' store as How_Long_Type and How_Often_Type. testLongDateAppList is passed unsized.
        Call AddTakeAppointments(appPO, "TEST MED", "1", "Tablet(s)", "3", "day", "", "", "", "", #8/4/2003 1:02:00 PM#, #8/4/2003 1:02:00 PM#, "Always", "TimesPer", "PocketRx", "These are the notes!", True, #8:00:00 AM#, #8:00:00 PM#, "Pat Sample", testLongDateAppList)
    End Sub
End Module
