' Keeps a prescription's calendar take reminders in step with the form. It builds appointments
' from the schedule fields, removes them, and rebuilds them when a field that shapes them changes.
' The array oidList holds the ids of the appointments created: ReadOidList loads and filters it
' from a comma string, ScheduleTakeReminder fills it through AddTakeAppointments and saves it, and
' UnscheduleTakeReminder deletes those appointments and blanks the stored Oid_List. Before a
' rebuild, ScheduleWorksOutEven and ValidateScheduleFields must both pass; each relies on
' AreValidTimes to place the take time inside the from/to window. The text-change handlers save
' edits to the XML node only while populatingForm is False.
Imports Microsoft.WindowsCE.Forms
Imports System.Xml
Imports PocketRx.AppSupport
Imports PocketRx.XMLSupport
Imports PocketRx.modDialog
Imports PocketRx.Globals
Imports PocketRx.PoomSupport

Partial Public Class PrescriptionInfo
    Inherits System.Windows.Forms.Form

    Private previousNotesLength As Integer

    ''' <summary>
    ''' Splits the comma list and keeps only positive ids whose appointment still exists, packing
    ''' them at the front of oidList. It then saves the filtered list and returns how many ids were
    ''' kept. For example, "12,,0,7" with appointment 7 gone leaves oidList = {12} and returns 1. If
    ''' no id is kept, the array is not shrunk. A non-empty entry that is not numeric makes CLng
    ''' throw.
    ''' </summary>
    Public Function ReadOidList(ByVal oidString) As Integer

        Dim idx As Integer = 0
        Dim temp() As String
        Dim x As Integer, rc As Integer

        temp = Split(oidString, ",")

        If UBound(temp) <> -1 Then
            ' The array is sized for every entry first; entries that are skipped leave unused
            ' slots at the end, which the Preserve below trims.
            ReDim oidList(UBound(temp))
            For x = 0 To UBound(temp)
                If temp(x) <> "" Then
                    If CLng(temp(x)) > 0 Then
                        If AppointmentExists(appPO, CLng(temp(x))) Then
                            oidList(idx) = CLng(temp(x))
                            idx += 1
                        End If
                    End If
                End If
            Next
            If idx > 0 Then
                ReDim Preserve oidList(idx - 1)
            End If
            SaveOidList()
        End If

        rc = idx

        Return rc

    End Function
    ''' <summary>
    ''' Returns whether the caller should save the changed field. Nothing is rebuilt unless the
    ''' reminders are already on the calendar. A warning can be cancelled, which gives False. After
    ''' that, ScheduleWorksOutEven and ValidateScheduleFields must both pass before the
    ''' delete-and-add runs, and either can give False after showing its own message. When there are
    ''' no reminders on the calendar, it only refreshes the status bar and returns True.
    ''' </summary>
    Private Function RecreateTakeReminder(ByVal fieldName As String) As Boolean
        Dim msg As String, rc As Boolean, response As MsgBoxResult
        Dim saveChange As Boolean
        Dim warnBefore As Boolean

        warnBefore = WarningRequiredForPrompt("Recreate_Take_Reminder")
        saveChange = True
        msg = ""

        If InCalendar(appPO, oidList) Then
            If warnBefore Then
                msg = "Changing the " & fieldName & " for this prescription will delete the item from your calendar and recreate it.  Are you sure you want to continue?"
                response = MyResizeAvoidingMsgBox(msg, MsgBoxStyle.OkCancel, "Warning")

                If response <> MsgBoxResult.Ok Then 'User cancelled - don't save change to XML
                    saveChange = False
                End If
            End If
            If saveChange Then
                If ScheduleWorksOutEven() Then
                    If ValidateScheduleFields() Then
                        'Must do a delete and resave
                        RemoveTakeReminder()
                        ' The old appointments are already deleted by this point. A failed add
                        ' leaves the prescription off the calendar and the field change unsaved.
                        If Not AddTakeReminder() Then
                            MyResizeAvoidingMsgBox("The prescription was removed from your calendar.  However, there was an error in recreating the prescription on your calendar.  Please double check the information provided and try again.", MsgBoxStyle.OkOnly, "Error")
                            saveChange = False
                        End If
                    Else
                        saveChange = False
                    End If
                Else
                    saveChange = False
                End If
            End If
        Else
            Call RefreshStatusBar()
        End If

        rc = saveChange
        Return rc

    End Function
    ''' <summary>
    ''' Returns False only when the user cancels the warning; in every other case the change may be
    ''' saved. When fieldName is Nothing, the generic "This will" wording is used. With warnings
    ''' turned off, the reminders are removed without asking. If nothing is on the calendar, only
    ''' the button states are reset.
    ''' </summary>
    Private Function DeleteTakeReminder(ByVal fieldName As String) As Boolean
        Dim warnBefore As Boolean
        Dim rc As Boolean
        Dim msg As String
        Dim saveChange As Boolean
        Dim response As MsgBoxResult

        saveChange = True
        msg = ""
        warnBefore = WarningRequiredForPrompt("Delete_Take_Reminder")
        If InCalendar(appPO, oidList) Then
            If warnBefore Then
                If IsNothing(fieldName) Then
                    msg = "This will "
                Else
                    msg = "Changing the " & fieldName & " for this prescription will "
                End If
                msg = msg & "delete the item from your calendar.  Are you sure you want to continue?"
                response = MyResizeAvoidingMsgBox(msg, MsgBoxStyle.OkCancel, "Warning")

                If response = MsgBoxResult.Ok Then
                    RemoveTakeReminder()
                Else
                    saveChange = False
                End If
            Else
                RemoveTakeReminder()
            End If
        Else
            btnCalendarAdd.Enabled = True
            btnCalendarDel.Enabled = False
        End If

        rc = saveChange
        Return rc
    End Function
    ''' <summary>
    ''' Deletes the appointments and blanks the stored id list, then flips the add/delete buttons
    ''' and refreshes the image to show the prescription is off the calendar.
    ''' </summary>
    Private Sub RemoveTakeReminder()

        UnscheduleTakeReminder()
        btnCalendarAdd.Enabled = True
        btnCalendarDel.Enabled = False
        Call UpdatePrescriptionImage()

    End Sub
    ''' <summary>
    ''' The buttons and image change only when scheduling succeeds, so a failure leaves the form
    ''' showing its state before the call.
    ''' </summary>
    Private Function AddTakeReminder()

        If ScheduleTakeReminder() Then
            btnCalendarAdd.Enabled = False
            btnCalendarDel.Enabled = True
            Call UpdatePrescriptionImage()
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns False with no message when any required input is missing or does not fit: the start
    ''' date or time, a repeat option (Every or TimesPer), a duration option, an end date for Until,
    ''' or a valid awake window. TimesPer is always passed with the unit "day". stopOn is set only
    ''' for Until, so the other modes pass an unset date. On success the new ids in oidList are
    ''' saved.
    ''' </summary>
    Private Function ScheduleTakeReminder()
        Dim startTime As Date, endTime As Date
        Dim rtnValue As Boolean, repeatHow As String, howLong As String, stopOn As Date
        Dim appDT As Date
        Dim rc As Boolean

        If lblStartDate.Text = "" Or lblStartDate.Text = "None" Or lblStartTime.Text = "" Then
            Return False
        End If

        If OptionButtonSelected(obEvery) Then
            repeatHow = "Every"
        ElseIf OptionButtonSelected(obTimesPer) Then
            repeatHow = "TimesPer"
        Else
            Return False
        End If

        If OptionButtonSelected(obUntil) Then
            howLong = "Until"
            If lblEndDate.Text = "" Or lblEndDate.Text = "None" Then
                Return False
            End If
            stopOn = CDate(lblEndDate.Text)
        ElseIf OptionButtonSelected(obFor) Then
            howLong = "For"
        ElseIf OptionButtonSelected(obAlways) Then
            howLong = "Always"
        Else
            Return False
        End If

        ' Without an awake schedule, both window bounds become the start date alone, which CDate
        ' reads as midnight.
        If Not ckScheduleAwake.Checked Then
            startTime = CDate(lblStartDate.Text)
            endTime = CDate(lblStartDate.Text)
        Else
            If lblBetweenStartTime.Text = "" Or lblBetweenEndTime.Text = "" Then
                Return False
            ElseIf Not AreValidTimes(lblStartDate.Text, lblStartTime.Text, lblBetweenStartTime.Text, lblBetweenEndTime.Text, startTime, endTime) Then
                Return False
            End If
        End If

        appDT = CDate(lblStartDate.Text & " " & lblStartTime.Text)

        rc = AddTakeAppointments(appPO, lblName.Text, lblTake.Text, lblTakeUnit.Text, lblTimesPerAmount.Text, "day", lblEvery.Text, lblEveryUnit.Text, lblForAmount.Text, lblForUnit.Text, _
                    appDT, stopOn, howLong, repeatHow, "PocketRx", Notes.Text, ckRemindMe.Checked, startTime, endTime, _
                    lblPatient.Text, oidList)

        If rc Then
            SaveOidList()
            rtnValue = True
        Else
            rtnValue = False
        End If

        Return rtnValue

    End Function
    Private Sub UnscheduleTakeReminder()

        DeleteAppointments(appPO, oidList)
        SaveElement(gXML, oNode, "Oid_List", "", gFileName)

    End Sub
    ''' <summary>
    ''' Gathers every missing or invalid field into one message and shows it once; intCount decides
    ''' singular or plural wording. rtnValue is cleared only by a missing start date or start time.
    ''' It serves only to guard the AreValidTimes check, which needs both values to parse.
    ''' </summary>
    Private Function ValidateScheduleFields() As Boolean

        Dim msg As String, intCount As Integer, rtnValue As Boolean
        Dim rangeStart As Date, rangeEnd As Date
        Dim space As String

        rtnValue = True
        msg = ""
        intCount = 0

        If lblStartDate.Text = "None" Or lblStartDate.Text = "" Then
            msg = msg & "     Start Date" & Chr(13)
            intCount += 1
            rtnValue = False
        End If

        If lblStartTime.Text = "" Then
            msg = msg & "     Start Time" & Chr(13)
            intCount += 1
            rtnValue = False
        End If

        If OptionButtonSelected(obTimesPer) Then
            If lblTimesPerAmount.Text = "" Or Not IsNumeric(lblTimesPerAmount.Text) Then
                msg = msg & "     Times Per Day" & Chr(13)
                intCount += 1
            End If
        ElseIf OptionButtonSelected(obEvery) Then
            If lblEvery.Text = "" Or Not IsNumeric(lblEvery.Text) Then
                msg = msg & "     Every Amount" & Chr(13)
                intCount += 1
            End If

            If lblEveryUnit.Text = "" Then
                msg = msg & "     Every Unit" & Chr(13)
                intCount += 1
            End If
        Else
            msg = msg & "     How Often?" & Chr(13)
            intCount += 1
        End If

        If OptionButtonSelected(obUntil) Then
            If lblEndDate.Text = "" Or lblEndDate.Text = "None" Then
                msg = msg & "     Until" & Chr(13)
                intCount += 1
            Else
                'check against startdate
                If lblStartDate.Text <> "None" And lblStartDate.Text <> "" Then
                    ' Until must fall at least one day after the start date. For example, a start
                    ' and end on the same day give 0 and are reported as "Not after Start".
                    If DateDiff(DateInterval.Day, CDate(lblStartDate.Text), CDate(lblEndDate.Text)) < 1 Then
                        msg = msg & "     Until: Not after Start " & Chr(13)
                        intCount += 1
                    ElseIf DateDiff(DateInterval.Day, CDate(lblStartDate.Text), CDate(lblEndDate.Text)) > 998 Then
                        'The most days that can fit in a repeating event
                        msg = msg & "     Until:  Max Value " & CDate(lblStartDate.Text).AddDays(998).ToShortDateString & Chr(13)
                        intCount += 1
                    End If
                End If
            End If
        ElseIf OptionButtonSelected(obFor) Then
            If lblForAmount.Text = "" Or Not IsNumeric(lblForAmount.Text) Then
                msg = msg & "     For Amount" & Chr(13)
                intCount += 1
            End If

            If lblForUnit.Text = "" Then
                msg = msg & "     For Unit" & Chr(13)
                intCount += 1
            End If
        Else
            If Not OptionButtonSelected(obAlways) Then
                msg = msg & "     For How Long?" & Chr(13)
                intCount += 1
            End If
        End If

        If ckScheduleAwake.Checked Then
            If lblBetweenStartTime.Text = "" Then
                msg = msg & "     From Time" & Chr(13)
                intCount += 1
            End If

            If lblBetweenEndTime.Text = "" Then
                msg = msg & "     To Time" & Chr(13)
                intCount += 1
            End If

            ' AreValidTimes calls CDate on the start date and time, so it runs only when both were
            ' found present above.
            If rtnValue Then
                ' rangeStart and rangeEnd only receive the range bounds, and those values are not
                ' used afterwards.
                If Not AreValidTimes(lblStartDate.Text, lblStartTime.Text, lblBetweenStartTime.Text, lblBetweenEndTime.Text, rangeStart, rangeEnd) Then
                    ' Equal From and To always fail in AreValidTimes, so they get their own
                    ' wording. Any other failure means the take time falls outside the window.
                    If lblBetweenStartTime.Text = lblBetweenEndTime.Text Then
                        msg = msg & "     Between:" & Chr(13) & "From cannot equal To" & Chr(13)
                    Else
                        msg = msg & "     Start Time:" & Chr(13) & "Range " & lblBetweenStartTime.Text & " to " & lblBetweenEndTime.Text & Chr(13)
                    End If
                    intCount += 1
                End If
            End If
        End If

        If intCount = 0 Then
            Return True
        Else
            space = "Please correct the information in the following field"
            If intCount > 1 Then space = space & "s"
            ' Trim drops the trailing Chr(13) left by the last field entry, so the message does
            ' not end with a blank line.
            space = space & " and try again." & Chr(13) & Chr(13) & msg.Trim(Chr(13))
            MyResizeAvoidingMsgBox(space, MsgBoxStyle.OkOnly, "Incorrect Information")
            Return False
        End If

    End Function
    ''' <summary>
    ''' Builds the take time and the window bounds, all on the start date. The outputs are written
    ''' only when the result is True. Equal bounds are rejected before any comparison. A window
    ''' whose end falls earlier in the day than its start is treated as crossing midnight. For
    ''' window 22:00-06:00, a take time of 23:00 moves the end to 06:00 the next day and gives True.
    ''' A take time of 02:00 moves the start back to 22:00 the previous day and gives True. A take
    ''' time of 12:00 ends up after 06:00 and gives False.
    ''' </summary>
    Private Function AreValidTimes(ByVal StartDate As String, ByVal StartTime As String, ByVal BetweenStart As String, ByVal BetweenEnd As String, ByRef BetweenStartOut As Date, ByRef BetweenEndOut As Date) As Boolean

        Dim timeStart As Date, timeEnd As Date, timeDT As Date

        timeDT = CDate(StartDate & " " & StartTime)
        timeStart = CDate(StartDate & " " & BetweenStart)
        timeEnd = CDate(StartDate & " " & BetweenEnd)

        If BetweenStart = BetweenEnd Then
            'calendar date/time control do not allow block events
            Return False
        ElseIf DatePart(DateInterval.Minute, timeEnd) + (DatePart(DateInterval.Hour, timeEnd) * 60) < _
                DatePart(DateInterval.Minute, timeStart) + (DatePart(DateInterval.Hour, timeStart) * 60) Then
            'repeating up to midnight - adjust by day
            If DatePart(DateInterval.Minute, timeDT) + (DatePart(DateInterval.Hour, timeDT) * 60) >= DatePart(DateInterval.Minute, timeStart) + (DatePart(DateInterval.Hour, timeStart) * 60) Then
                'Take time is before between start on next day
                timeEnd = timeEnd.AddDays(1)
            ElseIf DatePart(DateInterval.Minute, timeDT) + (DatePart(DateInterval.Hour, timeDT) * 60) < DatePart(DateInterval.Minute, timeStart) + (DatePart(DateInterval.Hour, timeStart) * 60) Then
                'Take time is between start and end on day 2
                timeStart = timeStart.AddDays(-1)
            End If
        End If

        ' Both bounds are inclusive, so a take time exactly at From or To is accepted.
        If timeStart <= timeDT And timeDT <= timeEnd Then
            BetweenStartOut = timeStart
            BetweenEndOut = timeEnd
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Only "Every N hour(s)" schedules with a numeric amount are checked; every other case returns
    ''' True unchanged. If the window is not an exact multiple of the interval, the user is offered
    ''' a trimmed window. OK saves that window and turns the awake schedule on; Cancel returns
    ''' False. Example: window 08:00-21:00, every 4 hours, take time 09:00. The window is 780
    ''' minutes, leaving 60 over; 09:00 is not after 20:00, so 08:00-20:00 is proposed.
    ''' </summary>
    Private Function ScheduleWorksOutEven() As Boolean

        Dim startDateTime As Date, endTime As Date, startTime As Date, numMinApart As Integer
        Dim betweenStart As String, betweenEnd As String, curSchedule As String
        Dim remainingTime As Integer, msg As MsgBoxResult
        Dim numAppts As Integer

        If OptionButtonSelected(obEvery) And lblEveryUnit.Text = "hour(s)" And IsNumeric(lblEvery.Text) Then
            'Code only handles minutes for these calculations
            startDateTime = CDate(lblStartDate.Text & " " & lblStartTime.Text)

            If ckScheduleAwake.Checked Then
                If Not AreValidTimes(lblStartDate.Text, lblStartTime.Text, lblBetweenStartTime.Text, lblBetweenEndTime.Text, startTime, endTime) Then
                    Return False
                End If

                'how many minutes apart are the two times?
                numMinApart = DateDiff("n", startTime, endTime)

                ' A window shorter than one interval cannot hold two doses, so scheduling stops
                ' here.
                If numMinApart < CDbl(lblEvery.Text) * 60 Then
                    'all scheduled in between times is less than the number of minutes apart requested
                    MyResizeAvoidingMsgBox("Unable to schedule items every " & lblEvery.Text & " hour(s) apart with the specified from/to time.", MsgBoxStyle.OkOnly, "Scheduling Error")
                    Return False
                Else
                    'how many appt
                    numAppts = Math.Floor((numMinApart / (CInt(lblEvery.Text) * 60)) + 1)
                    'what are extra minutes
                    remainingTime = numMinApart Mod (CInt(lblEvery.Text) * 60)
                    'would they fit before start time
                    If startDateTime <= endTime.AddMinutes(-1 * remainingTime) Then
                        'Official start time will end up being between start and end time but earlier than the startdate (economical)
                        betweenEnd = endTime.AddMinutes(-1 * remainingTime).ToShortTimeString
                        ' In the example the proposal is 8:00-20:00, which is 720 minutes, an exact
                        ' multiple of 240.
                        betweenStart = lblBetweenStartTime.Text

                    Else
                        'Official end time will end up being between start and end time but later than the startdate (convenient)
                        betweenEnd = startDateTime.ToShortTimeString
                        ' The take time falls in the leftover tail of the window, so the window is
                        ' anchored to end at the take time. Example: window 08:00-21:00, every 4
                        ' hours, take 20:30. The start becomes 20:30 minus 720 minutes, giving
                        ' 08:30-20:30.
                        betweenStart = startDateTime.AddMinutes(remainingTime - numMinApart).ToShortTimeString
                    End If
                End If
            Else
                ' Without an awake window a full day is used. Example: every 5 hours from 08:00
                ' leaves 1440 mod 300 = 240 minutes, so 08:00-04:00 is proposed. Every 6 hours
                ' leaves 0, so no prompt appears.
                numMinApart = 24 * 60
                numAppts = numMinApart / (CInt(lblEvery.Text) * 60)
                betweenStart = startDateTime.ToShortTimeString
                remainingTime = numMinApart Mod (CInt(lblEvery.Text) * 60) 'should give you the remaining time form the hours in interval
                'single appt starts at startDateTime, add extra minutes to the fact
                betweenEnd = startDateTime.AddMinutes(24 * 60 - remainingTime).ToShortTimeString
            End If

            ' When the interval divides the window exactly, nothing is proposed and the method
            ' returns True.
            If remainingTime <> 0 Then
                If ckScheduleAwake.Checked Then
                    curSchedule = "  From: " & lblBetweenStartTime.Text & "-" & lblBetweenEndTime.Text
                Else
                    curSchedule = "  From: 24 hour schedule"
                End If
                msg = MyResizeAvoidingMsgBox("Current Schedule:" & Chr(13) & "  Every:  " & lblEvery.Text & " hour(s)" & Chr(13) & curSchedule & Chr(13) & "Proposed Adjustment:" & Chr(13) & _
                                    "  Every:  " & lblEvery.Text & " hour(s)" & Chr(13) & "  From:  " & betweenStart & "-" & betweenEnd, MsgBoxStyle.OkCancel, "Schedule Adjustment")
                'adjust whatever necessary and save
                If msg = MsgBoxResult.Ok Then
                    'save values
                    populatingForm = True
                    ' populatingForm is raised while the fields are set; it is the same flag the
                    ' TextChanged handlers below check before saving. The three attributes are
                    ' then written explicitly.
                    ckScheduleAwake.Checked = True
                    lblBetweenStartTime.Text = betweenStart
                    lblBetweenEndTime.Text = betweenEnd
                    SaveAttribute(gXML, oNode, "Between_Start_Time", lblBetweenStartTime.Text, gFileName)
                    SaveAttribute(gXML, oNode, "Between_End_Time", lblBetweenEndTime.Text, gFileName)
                    SaveAttribute(gXML, oNode, "Schedule_Awake", ckScheduleAwake.Checked, gFileName)
                    populatingForm = False
                Else
                    'dont save values
                    Return False
                End If
            End If
        End If

        Return True

    End Function
    ''' <summary>
    ''' Name edits are saved, reflected in the main form's tree and status bar, and, if appointments
    ''' exist, pushed into their subjects, which are built from name, dose, unit and patient.
    ''' </summary>
    Private Sub lblName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.TextChanged

        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Name", lblName.Text, gFileName)
            MainForm.tvSelectedItemUpdate(lblName.Text)
            'patch to keep status bar updated
            Call RefreshStatusBar()
            If InCalendar(appPO, oidList) Then
                Call UpdateAppointmentSubject(appPO, lblName.Text, lblTake.Text, lblTakeUnit.Text, lblPatient.Text, oidList)
            End If
        End If

    End Sub
    Private Sub lblName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.GotFocus

        PositionEditControl(editBox, lblName, lnName)

    End Sub
    Private Sub lblDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDescription.TextChanged

        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Description", lblDescription.Text, gFileName)
        End If

    End Sub
    Private Sub lblDescription_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDescription.GotFocus

        PositionEditControl(editBox, lblDescription, lnDescription)

    End Sub
    ''' <summary>
    ''' The patient is one of the subject parts, so existing appointments are updated to match the
    ''' new value.
    ''' </summary>
    Private Sub lblPatient_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPatient.TextChanged

        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Patient", lblPatient.Text, gFileName)
            If InCalendar(appPO, oidList) Then
                Call UpdateAppointmentSubject(appPO, lblName.Text, lblTake.Text, lblTakeUnit.Text, lblPatient.Text, oidList)
            End If
        End If

    End Sub
End Class
