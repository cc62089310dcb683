Imports InTheHand.PocketOutlook

Module PoomSupport

    Public Const HOW_OFTEN_TYPE_TIMES_PER As String = "TimesPer"
    Public Const HOW_OFTEN_TYPE_EVERY As String = "Every"

    Public Const HOW_LONG_TYPE_UNTIL As String = "Until"
    Public Const HOW_LONG_TYPE_FOR As String = "For"
    Public Const HOW_LONG_TYPE_ALWAYS As String = "Always"

    'These constants are for the "Every" "EveryUnit"
    Public Const EVERY_HOUR As String = "hour(s)"
    Public Const EVERY_DAY As String = "day(s)"
    Public Const EVERY_WEEK As String = "week(s)"
    Public Const EVERY_MONTH As String = "month(s)"

    'These constants are for the "TimesPer" "TimesPerUnit"
    Public Const TIMES_PER_DAY As String = "day"
    Public Const TIMES_PER_WEEK As String = "week"
    Public Const TIMES_PER_MONTH As String = "month"
    Public Const TIMES_PER_YEAR As String = "year"

    'These constants are for the "For" "ForUnit"
    Public Const FOR_DAY As String = "day(s)"
    Public Const FOR_WEEK As String = "week(s)"
    Public Const FOR_MONTH As String = "month(s)"
    Public Const FOR_YEAR As String = "year(s)"
    Public Const FOR_DOSE As String = "dose(s)"

    Public Const RECURRENCE_TYPE_NONE As Integer = 0
    Public Const RECURRENCE_TYPE_DAILY As Integer = 1
    Public Const RECURRENCE_TYPE_WEEKLY As Integer = 2
    Public Const RECURRENCE_TYPE_MONTHLY As Integer = 3
    Public Const RECURRENCE_TYPE_YEARLY As Integer = 4

    ''' <summary>
    ''' Creates and saves one appointment, recurring when RecurrenceType is 1 to 4. It returns the
    ''' new Oid, or -1 when the type or start weekday is not recognised or saving fails. An
    ''' appointment with an unrecognised type is never saved.
    ''' </summary>
    Public Function AddAppointment(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal Subject As String, ByVal Categories As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Notes As String, ByVal RecurrenceType As Long, ByVal Duration As Long, ByVal BusyStatus As String, ByVal ReminderSet As Boolean, ByVal Interval As Long, ByVal Occurrences As Long, ByVal HasEndDate As Boolean) As Long

        Dim oAppt As Appointment
        Dim oRec As InTheHand.PocketOutlook.RecurrencePattern
        Dim Result As Long = 0

        oAppt = oPoom.CreateAppointment()

        oAppt.Subject = Subject

        oAppt.Categories = Categories

        oAppt.Start = StartDate

        ' Duration is in minutes.
        oAppt.Duration = TimeSpan.FromMinutes(CDbl(Duration))

        If Trim(Notes) <> "" Then
            oAppt.Body = Notes
        End If

        oAppt.Sensitivity = InTheHand.PocketOutlook.Sensitivity.Normal

        ' An Interval of 0 is treated as 1 so the pattern always advances.
        If Interval = 0 Then Interval = 1

        ' Only the exact lowercase "busy" marks the time busy. Any other value, including "",
        ' leaves it free.
        If BusyStatus = "busy" Then
            oAppt.BusyStatus = InTheHand.PocketOutlook.BusyStatus.Busy
        Else
            oAppt.BusyStatus = InTheHand.PocketOutlook.BusyStatus.Free
        End If

        'RecurrenceType will be 0 for none, 1 for Daily, 2 for Weekly, 3 for Monthly and 4 for Yearly
        If RecurrenceType <> RECURRENCE_TYPE_NONE Then

            oRec = oAppt.RecurrencePattern

            Select Case RecurrenceType
                Case RECURRENCE_TYPE_DAILY
                    oRec.RecurrenceType = InTheHand.PocketOutlook.RecurrenceType.Daily
                    oRec.Interval = Interval
                Case RECURRENCE_TYPE_WEEKLY
                    oRec.RecurrenceType = InTheHand.PocketOutlook.RecurrenceType.Weekly
                    oRec.Interval = Interval
                    ' DatePart "w" counts from Sunday = 1 to Saturday = 7, so the weekly pattern
                    ' repeats on the start date's weekday.
                    Select Case DatePart("w", StartDate)
                        Case 2
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Monday
                        Case 3
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Tuesday
                        Case 4
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Wednesday
                        Case 5
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Thursday
                        Case 6
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Friday
                        Case 7
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Saturday
                        Case 1
                            oRec.DayOfWeekMask = InTheHand.PocketOutlook.DaysOfWeek.Sunday
                        Case Else
                            Result = -1
                    End Select

                Case RECURRENCE_TYPE_MONTHLY
                    oRec.RecurrenceType = InTheHand.PocketOutlook.RecurrenceType.Monthly
                    oRec.Interval = Interval
                    ' Monthly and yearly patterns take the day and month from the start date, so a
                    ' start on the 15th repeats on the 15th.
                    oRec.DayOfMonth = DatePart("d", StartDate)
                Case RECURRENCE_TYPE_YEARLY
                    oRec.RecurrenceType = InTheHand.PocketOutlook.RecurrenceType.Yearly
                    oRec.MonthOfYear = DatePart("m", StartDate)
                    oRec.DayOfMonth = DatePart("d", StartDate)
                    'dont need interval for Yearly

                Case Else
                    Result = -1
            End Select
            If Not HasEndDate Then
                oRec.NoEndDate = True
            Else
                oRec.NoEndDate = False
                oRec.PatternEndDate = EndDate
            End If
            ' Occurrences is applied after the end-date settings and only when positive. A value
            ' of zero leaves the series ending by date or never.
            If Occurrences > 0 Then oRec.Occurrences = CInt(Occurrences)
        End If

        If Result <> -1 Then
            oAppt.ReminderSet = ReminderSet
            ' When the reminder is on, it fires one minute before each dose.
            If ReminderSet Then oAppt.ReminderMinutesBeforeStart = TimeSpan.FromMinutes(1)
            Try
                oAppt.Save()
            Catch ex As Exception
                Result = -1
            End Try

            If Result <> -1 Then
                Result = oAppt.Oid
            End If
        End If

        'Should Return new Oid
        AddAppointment = Result

    End Function

    Private Function BuildSubject(ByVal Name As String, ByVal Take As String, ByVal TakeUnit As String, ByVal Patient As String) As String
        BuildSubject = "Take " & Name & ": " & Take & " " & TakeUnit & ": (" & Patient & ")"
    End Function

    ' --------------------------------------------------------------
    ' Update Appointment Subject
    ' --------------------------------------------------------------
    Public Sub UpdateAppointmentSubject(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal Name As String, ByVal Take As String, ByVal TakeUnit As String, ByVal Patient As String, ByRef oidList() As Long)
        Dim I As Integer
        Dim Subject As String
        Dim tempApp As Appointment

        'Build the Subject
        Subject = BuildSubject(Name, Take, TakeUnit, Patient)

        'Loop thru the list of oids
        For i = 0 To UBound(oidList)
            'add the appointment unless it was not added
            If oidList(i) > 0 Then
                ' Only positive oids are touched. Entries of 0 or -1 mark appointments that were
                ' never added or have been deleted.
                tempApp = oPoom.GetItemFromOid(oidList(i), ItemType.Appointment)

                tempApp.Subject = Subject

                ' Save the appointment.
                Try
                    tempApp.Save()
                Catch ex As Exception
                    'dont care
                End Try
            End If

        Next i

    End Sub


    ' --------------------------------------------------------------
    ' Update Appointment Notes
    ' --------------------------------------------------------------
    Public Sub UpdateAppointmentNotes(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal Notes As String, ByRef oidList() As Long)
        Dim I As Integer
        Dim tempApp As Appointment

        'Loop thru the list of oids
        For i = 0 To UBound(oidList)
            'add the appointment unless it was not added
            If oidList(i) > 0 Then
                tempApp = oPoom.GetItemFromOid(oidList(i), ItemType.Appointment)

                tempApp.Body = Notes

                ' Save the appointment.
                Try
                    tempApp.Save()
                Catch ex As Exception
                    'dont care
                End Try
            End If

        Next i

    End Sub


    ' --------------------------------------------------------------
    ' Update Appointment Reminder
    ' --------------------------------------------------------------
    Public Sub UpdateAppointmentReminderSet(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal ReminderSet As Boolean, ByRef oidList() As Long)
        Dim I As Integer
        Dim tempApp As Appointment

        'Loop thru the list of oids
        For i = 0 To UBound(oidList)
            'add the appointment unless it was not added
            If oidList(i) > 0 Then
                tempApp = oPoom.GetItemFromOid(oidList(i), ItemType.Appointment)

                tempApp.ReminderSet = ReminderSet

                ' Save the appointment.
                Try
                    tempApp.Save()
                Catch ex As Exception
                    'dont care
                End Try
            End If

        Next i

    End Sub

    ' --------------------------------------------------------------
    ' MAIN FUNCTION: Add ALL Take Appointments
    ' --------------------------------------------------------------
    Public Function AddTakeAppointments(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal Name As String, ByVal Take As String, ByVal TakeUnit As String, ByVal TimesPer As String, ByVal TimesPerUnit As String, ByVal Every As String, ByVal EveryUnit As String, ByVal ForAmount As String, ByVal ForUnit As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal HowLongType As String, ByVal HowOftenType As String, ByVal Categories As String, ByVal Notes As String, ByVal ReminderSet As Boolean, ByVal BetweenTimeStart As Date, ByVal BetweenTimeEnd As Date, ByVal Patient As String, ByRef oidList() As Long) As Boolean

        Dim Subject As String
        Dim EndDateLocal As Date  'calculated EndDate

        Dim Tmp As Date

        Dim HasEndDate As Boolean

        Dim TimesPerCounter As Long
        Dim TimesPerTmp As Integer
        Dim ForTmp As Long
        Dim ForMod As Long
        Dim ForAmountLoc As Long
        Dim WithExceptions As Boolean

        Dim RecurrenceInterval As Long
        Dim RecurrenceType As Long
        Dim StartDateList As Date()

        'Inits
        Subject = BuildSubject(Name, Take, TakeUnit, Patient)

        TimesPerCounter = 0
        ForAmountLoc = 0
        ForMod = 0
        RecurrenceInterval = 1

        HasEndDate = False

        ReDim StartDateList(0)

        'For EVERY we need to convert to timesPer so the logic below will work
        If HowOftenType = HOW_OFTEN_TYPE_EVERY Then

            Select Case EveryUnit
                Case EVERY_HOUR
                    ' Each daily dose slot becomes its own daily series. The interval is therefore
                    ' 1 day, and the hour spacing lives in StartDateList.
                    TimesPerCounter = ComputeTimesPerFromEvery(CDbl(Every) * 60, BetweenTimeStart, BetweenTimeEnd)
                    RecurrenceInterval = 1
                    ' BuildDailyStartDateList writes by index, so the array must already hold one
                    ' entry per dose.
                    ReDim StartDateList(TimesPerCounter - 1)
                    BuildDailyStartDateList(TimesPerCounter, StartDate, BetweenTimeStart, BetweenTimeEnd, Tmp, StartDateList, WithExceptions)
                    RecurrenceType = RECURRENCE_TYPE_DAILY
                Case EVERY_DAY
                    TimesPerCounter = 1
                    ' Every is truncated to whole units for the interval, so 2.5 days repeats
                    ' every 2 days.
                    RecurrenceInterval = CLng(Int(Every))
                    RecurrenceType = RECURRENCE_TYPE_DAILY
                    StartDateList(0) = StartDate
                Case EVERY_WEEK
                    TimesPerCounter = 1
                    RecurrenceInterval = CLng(Int(Every))
                    RecurrenceType = RECURRENCE_TYPE_WEEKLY
                    StartDateList(0) = StartDate
                Case EVERY_MONTH
                    TimesPerCounter = 1
                    RecurrenceInterval = CLng(Int(Every))
                    RecurrenceType = RECURRENCE_TYPE_MONTHLY
                    StartDateList(0) = StartDate
                Case Else
                    GoTo SkipDates
            End Select

            'TIMES PER
        ElseIf HowOftenType = HOW_OFTEN_TYPE_TIMES_PER Then  'TimesPer

            Select Case TimesPerUnit

                Case TIMES_PER_DAY
                    'Create the StartDateList which is a list of the Types.

                    RecurrenceType = RECURRENCE_TYPE_DAILY
                    TimesPerCounter = CLng(Int(TimesPer))
                    ReDim StartDateList(TimesPerCounter - 1)
                    BuildDailyStartDateList(CInt(Int(TimesPer)), StartDate, BetweenTimeStart, BetweenTimeEnd, Tmp, StartDateList, WithExceptions)


                Case TIMES_PER_WEEK
                    If CDbl(TimesPer) > 7 * 2 - 1 Then  'this is a guess, could do more math to figure it out
                        'need to create an Every in order to get the points needed
                    End If


                Case TIMES_PER_MONTH


                Case TIMES_PER_YEAR


                Case Else
                    GoTo SkipDates
            End Select

        Else
            GoTo SkipDates
        End If


        'Allocate the oidList
        ReDim oidList(TimesPerCounter - 1)

        'Loop thru the TimesPerCounter Times
        For TimesPerTmp = 0 To TimesPerCounter - 1

            'Determine EndDate
            If HowLongType = HOW_LONG_TYPE_ALWAYS Then
                ' EndDateLocal is not used when HasEndDate is False.
                HasEndDate = False
            ElseIf HowLongType = HOW_LONG_TYPE_UNTIL Then
                ' Until ends every series on the same date, whatever time of day each one starts.
                EndDateLocal = EndDate
                HasEndDate = True
            ElseIf HowLongType = HOW_LONG_TYPE_FOR Then
                'Endate will be computed in AddAppointment
                If ForUnit = FOR_DOSE Then
                    ' A dose count ends the series by occurrences, so no end date is set.
                    ForAmountLoc = CLng(Int(ForAmount))
                    HasEndDate = False
                Else
                    ' Each series ends relative to its own start, which can be a day later after
                    ' rotation.
                    EndDateLocal = ComputeEndDate(StartDateList(TimesPerTmp), CInt(Int(ForAmount)), ForUnit)
                    HasEndDate = True
                End If
            Else
                GoTo SkipDates
            End If

            'Compute the number of occurances
            If (ForAmountLoc > 0) And (TimesPerCounter > 1) Then
                ' Doses are shared out between the daily series. Each gets the whole quotient, and
                ' the first ForMod series get one more. For 10 doses at 3 per day, each gets 3
                ' with remainder 1, so 4 + 3 + 3 = 10.
                ForTmp = CLng(Int(CDbl(ForAmountLoc) / CDbl(TimesPerCounter)))
                If TimesPerTmp = 0 Then
                    ' The remainder is taken once, on the first pass, and used up over the later
                    ' passes by the step below.
                    ForMod = CLng(ForAmountLoc Mod TimesPerCounter)
                End If
            Else
                ForTmp = ForAmountLoc
            End If

            'Add the ForMod
            If ForMod > 0 Then
                ForTmp = ForTmp + 1
                ForMod = ForMod - 1
            End If

            'Add the appointment unless it was not added. A series left with no doses, as the third
            ' of 3 a day for 2 doses, is not added, so its entry stays 0.
            If ForTmp > 0 Or ForAmountLoc = 0 Then oidList(TimesPerTmp) = AddAppointment(oPoom, Subject, Categories, StartDateList(TimesPerTmp), EndDateLocal, Notes, RecurrenceType, 1, "", ReminderSet, RecurrenceInterval, ForTmp, HasEndDate)

            ' On a failed add, appointments already created stay in the calendar with their oids
            ' in oidList. The failing entry is -1 and later ones are 0, and DeleteAppointments
            ' skips both.
            If oidList(TimesPerTmp) = -1 Then GoTo SkipDates

        Next

        If WithExceptions Then

            ' The first occurrence of the first series is moved to the exact start time the user
            ' picked, which BuildDailyStartDateList returned in Tmp.
            If Not AddException(oPoom, oidList(0), StartDateList(0), Tmp) Then
                GoTo SkipDates
            End If

        End If

        ReDim StartDateList(0)

        Return True

SkipDates:

        Return False

    End Function


    ''call from each place where we detect an exception
    Public Function AddException(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal oid As Long, ByVal SchedDate As Date, ByVal ExceptDate As Date)
        Dim oAppt As Appointment
        Dim oExceptAppt As Appointment
        Dim Result As Boolean

        Result = True

        oAppt = oPoom.GetItemFromOid(oid, ItemType.Appointment)

        oExceptAppt = oAppt.RecurrencePattern.GetOccurrence(SchedDate)

        oExceptAppt.Start = ExceptDate

        Try
            oExceptAppt.Save()
        Catch ex As Exception
            Result = False
        End Try

        Return (Result)


    End Function


    Public Sub BuildDailyStartDateList(ByVal TimesPer As Integer, ByVal StartDate As Date, ByVal BetweenTimeStart As Date, ByVal BetweenTimeEnd As Date, ByRef ExceptionStartDate As Date, ByRef StartDateListParm() As Date, ByRef HasExceptionStartDate As Boolean)

        Dim ExtraMinute As Integer
        Dim BetweenTimeEndMinutes As Integer
        Dim DailyAmount As Integer
        Dim BetweenTimeLength As Integer ' between TimeStart and end
        Dim ModForDaily As Integer
        Dim StartDateList(0 To TimesPer - 1) As Date
        Dim ExceptionRatio As Double
        Dim I As Integer
        Dim StartDateTmp As Date
        Dim Tmp As Integer
        Dim StartDateOffset As Integer

        'get how long the BetweenTimeStart - time is in Minutes.
        BetweenTimeLength = CInt(DateDiff("n", BetweenTimeStart, BetweenTimeEnd))

        'if BetweenTimeStart and end are equal then by definition the length is 24 Hours
        If BetweenTimeLength = 0 Then
            BetweenTimeLength = 1440
        End If

        ' determine day offset, anything > 23:50 is counted as same day
        If BetweenTimeLength > 1430 Or TimesPer = 1 Then
            ' Here StartDateOffset only says whether both window ends get a dose. Below it is
            ' reused as the index of the slot the schedule starts at.
            StartDateOffset = 0
        Else
            StartDateOffset = 1
        End If

        ' The window minutes are split into TimesPer - StartDateOffset gaps. A partial window puts
        ' a dose on both ends: 08:00-20:00 (720) with 4 doses gives 720 / 3 = 240, so doses fall
        ' at 08:00, 12:00, 16:00 and 20:00. A full day (1440) with 4 doses divides by 4 instead,
        ' giving 360, so the last dose does not land on the next day's first.
        DailyAmount = CInt(Int(BetweenTimeLength / (TimesPer - StartDateOffset)))
        ' The remainder adds one minute to each gap, starting with the first. For example, 700 / 3
        ' = 233 remainder 1, so the first gap is 234 and the rest are 233.
        ModForDaily = BetweenTimeLength Mod (TimesPer - StartDateOffset)

        'calculate ExceptionRatio (used to determine when the first item starts, and gets off the exception
        ExceptionRatio = Math.Abs((DailyAmount - 70) / ((13 * DailyAmount) / 720))

        ' Worked value: DailyAmount 240 gives |170 / 4.33|, about 39.2. The cap keeps the
        ' tolerance used below at no more than half a gap.
        If ExceptionRatio > 50 Then
            ExceptionRatio = 50
        End If

        'determine if we are a day off now
        If (DatePart("h", BetweenTimeStart) * 60 + DatePart("n", BetweenTimeStart)) >= (DatePart("h", BetweenTimeEnd) * 60 + DatePart("n", BetweenTimeEnd)) Then
            ' If the start is at or after the end in clock time, the window runs past midnight or
            ' covers the whole day. The end is then measured on the next day's scale, with 1440
            ' added.
            BetweenTimeEndMinutes = 1440
        Else
            BetweenTimeEndMinutes = 0
        End If


        'create a dateList of the StartDates. first one will be the one picked by the user
        If TimesPer = 1 Then
            StartDateList(0) = StartDate
        Else
            ' With several doses a day, the first slot sits at the window start on the start date,
            ' not at the chosen start time.
            StartDateList(0) = New Date(DatePart("yyyy", StartDate), DatePart("m", StartDate), DatePart("d", StartDate), DatePart("h", BetweenTimeStart), DatePart("n", BetweenTimeStart), 0)
        End If

        For I = 1 To TimesPer - 1
            'each prior is set to current + DailyAmount

            If ModForDaily > 0 Then
                ModForDaily = ModForDaily - 1
                ExtraMinute = 1
            Else
                ExtraMinute = 0
            End If

            StartDateTmp = DateAdd("n", (DailyAmount + ExtraMinute), StartDateList(I - 1))

            'determine if we are a day off now
            If (DatePart("h", BetweenTimeStart) * 60 + DatePart("n", BetweenTimeStart)) > (DatePart("h", StartDateTmp) * 60 + DatePart("n", StartDateTmp)) Then
                ' A slot whose clock time is earlier than the window start has rolled past
                ' midnight, so 1440 is added before comparing it with the end.
                Tmp = 1440
            Else
                Tmp = 0
            End If


            'determine if the time went past the EndTime
            If Tmp + (DatePart("h", StartDateTmp) * 60 + DatePart("n", StartDateTmp)) > BetweenTimeEndMinutes + (DatePart("h", BetweenTimeEnd) * 60 + DatePart("n", BetweenTimeEnd)) Then
                'yes: set the DateTime to be on Next Day
                StartDateTmp = DateAdd("d", 1, StartDateTmp)
                'set the time back to BetweenTimeStart
                StartDateTmp = New Date(DatePart("yyyy", StartDateTmp), DatePart("m", StartDateTmp), DatePart("d", StartDateTmp), DatePart("h", BetweenTimeStart), DatePart("n", BetweenTimeStart), 0)
            End If

            ' A slot that overshoots the window end is moved to the next day at the window start
            ' time, so doses never fall outside the window.
            StartDateList(I) = StartDateTmp
        Next

        'now loop thru looking for start date and determine which TimesPer to put as the Start TimesPer
        'that one which very close and if TimesPer before a little further from ExceptionRatio then that one will be selected.

        For I = 0 To TimesPer - 1
            ' Times of day are compared as minutes since midnight, hour * 60 + minute. The last
            ' slot is taken when no earlier pair brackets the start time.
            If I < TimesPer - 1 Then
                If StartDate = StartDateList(I) Then
                    StartDateOffset = I
                    Exit For
                ElseIf (DatePart("h", StartDate) * 60 + DatePart("n", StartDate) > (DatePart("h", StartDateList(I)) * 60 + DatePart("n", StartDateList(I))) And DatePart("h", StartDate) * 60 + DatePart("n", StartDate) < (DatePart("h", StartDateList(I + 1)) * 60 + DatePart("n", StartDateList(I + 1)))) Then
                    ' When the start time falls between two slots, the earlier slot is kept if the
                    ' start is no more than DailyAmount * ExceptionRatio / 100 minutes after it;
                    ' otherwise the later slot is used. With 240 and 39.2 the limit is about 94
                    ' minutes. For slots 08:00 and 12:00, a 09:00 start picks 08:00 and a 10:00
                    ' start picks 12:00.
                    If (DatePart("h", StartDate) * 60 + DatePart("n", StartDate)) - (DatePart("h", StartDateList(I)) * 60 + DatePart("n", StartDateList(I))) <= (DailyAmount * (ExceptionRatio / 100)) Then
                        StartDateOffset = I
                        Exit For
                    Else
                        StartDateOffset = I + 1
                        Exit For
                    End If
                ElseIf (DatePart("h", StartDate) * 60 + DatePart("n", StartDate) > (DatePart("h", StartDateList(I)) * 60 + DatePart("n", StartDateList(I))) And DatePart("h", StartDate) * 60 + DatePart("n", StartDate) > (DatePart("h", StartDateList(I + 1)) * 60 + DatePart("n", StartDateList(I + 1))) And DatePart(DateInterval.Day, StartDateList(I)) < DatePart(DateInterval.Day, StartDateList(I + 1))) Then
                    If (DatePart("h", StartDate) * 60 + DatePart("n", StartDate)) - (DatePart("h", StartDateList(I)) * 60 + DatePart("n", StartDateList(I))) <= (DailyAmount * (ExceptionRatio / 100)) Then
                        StartDateOffset = I
                        Exit For
                    Else
                        StartDateOffset = I + 1
                        Exit For
                    End If
                Else
                    'do nothing
                End If
            Else
                'found the last one, take it
                StartDateOffset = I
            End If
        Next

        'at this point, StartDateOffset is the list to use as the start date EXCEPT
        'this is not a Times Per for the StartDate unless the StartDate is the same as the one used.
        'if not the same then the StartDate becomes an Exception

        'set flag to mark if StartDate is an exception

        'if we are the same then no exception
        If StartDate = StartDateList(StartDateOffset) Or Math.Abs(DateDiff("n", StartDate, StartDateList(StartDateOffset))) < 1 Then
            ' A start within the same minute counts as on schedule. Otherwise the actual start
            ' time is handed back so the caller can move that one occurrence.
            HasExceptionStartDate = False
        Else
            'no we arent so mark then Flag for the exception
            HasExceptionStartDate = True
            ExceptionStartDate = StartDate
        End If


        I = 0
        ' The list is rotated so the chosen slot comes first. Slots before it are pushed one day
        ' later, so no series starts before the chosen dose. For example, slots 08:00, 12:00 and
        ' 16:00 with index 1 become 12:00, 16:00, then 08:00 the next day.
        For Tmp = StartDateOffset To TimesPer - 1
            StartDateListParm(I) = StartDateList(Tmp)
            I = I + 1
        Next

        For Tmp = 0 To StartDateOffset - 1
            StartDateListParm(I) = DateAdd("d", 1, StartDateList(Tmp))
            I = I + 1
        Next

        ReDim StartDateList(0)

    End Sub

    Public Function ComputeTimesPerFromEvery(ByVal EveryInMinutes As Integer, ByVal BetweenTimeStart As Date, ByVal BetweenTimeEnd As Date) As Integer
        Dim Tmp As Integer

        'get how long the BetweenTimeStart - time is in Minutes.
        Tmp = CInt(DateDiff("n", BetweenTimeStart, BetweenTimeEnd))

        'if BetweenTimeStart and end are equal then by definition the length is 24 Hours
        If Tmp = 0 Then
            ' Over a full day the dose count is 1440 / interval, so every 6 hours gives 4. A
            ' partial window counts both ends, so 08:00-20:00 every 4 hours gives 720 / 240 + 1 =
            ' 4. CInt rounds, so 720 / 300 + 1 = 3.4 gives 3.
            Tmp = 1440

            ComputeTimesPerFromEvery = CInt(Tmp / EveryInMinutes)

        Else
            'need to add 1 for the 0:00 time too since the last dose could be the next day
            ComputeTimesPerFromEvery = CInt(Tmp / EveryInMinutes + 1)

        End If

    End Function

    Public Function ComputeEndDate(ByVal StartDate As Date, ByVal ForAmount As Integer, ByVal ForUnit As String) As Date

        Select Case ForUnit
            Case FOR_DAY
                ' The start day counts as the first day, so 3 days from Monday ends on Wednesday.
                ComputeEndDate = DateAdd("d", (ForAmount - 1), StartDate)

            Case FOR_WEEK
                ' Weeks add whole days with no minus one, so 2 weeks from Monday the 1st ends on
                ' Monday the 15th.
                ComputeEndDate = DateAdd("d", ForAmount * 7, StartDate)

            Case FOR_MONTH
                ComputeEndDate = DateAdd("m", ForAmount, StartDate)

            Case FOR_YEAR
                ComputeEndDate = DateAdd("yyyy", ForAmount, StartDate)

            ' For doses or an unknown unit the default Date is returned. The caller only calls
            ' this for other units, since a dose count ends the series through Occurrences.
            Case FOR_DOSE
                'DO NOTHING
            Case Else
                'do nothing
        End Select


    End Function


    Public Function DeleteAppointments(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByRef oidList() As Long) As Boolean

        Dim I As Integer

        ' True only when every listed appointment was deleted.
        DeleteAppointments = True
        For I = 0 To UBound(oidList)
            If oidList(I) > 0 Then
                If Not DeleteAppointment(oPoom, oidList(I)) Then DeleteAppointments = False
                ' Zeroing marks the entry as gone so later calls skip it, whatever
                ' DeleteAppointment returned.
                oidList(I) = 0
            End If
        Next

    End Function

    Public Function DeleteAppointment(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal oid As Long) As Boolean
        Dim tmpApp As Appointment

        On Error Resume Next
        Err.Clear()

        tmpApp = oPoom.GetItemFromOid(oid, ItemType.Appointment)

        If Err.Number = 0 Then
            Err.Clear()
            tmpApp.Delete()
            If Err.Number = 0 Then
                DeleteAppointment = True
            Else
                DeleteAppointment = False
            End If
        Else
            ' An oid that cannot be looked up counts as deleted, so an appointment already removed
            ' from the calendar does not report failure.
            DeleteAppointment = True
        End If

    End Function

    Public Function AppointmentExists(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal oid As Long) As Boolean
        Dim tmpApp As Appointment

        On Error Resume Next
        Err.Clear()

        ' Any lookup error, such as an oid no longer in the calendar, reads as not existing.
        tmpApp = oPoom.GetItemFromOid(oid, ItemType.Appointment)

        If Err.Number = 0 Then
            AppointmentExists = True
        Else
            AppointmentExists = False
        End If

    End Function

    Public Function InCalendar(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByRef oidList() As Long) As Boolean
        'if any appts are in the calendar then this exits with TRUE, if not found any then return false
        'let caller determine if more than 1 or all
        On Error Resume Next
        InCalendar = False

        Dim I As Integer

        ' The loop stops at the first positive oid found. An empty list returns False.
        For I = 0 To UBound(oidList)
            If oidList(I) > 0 Then
                If AppointmentExists(oPoom, oidList(I)) Then
                    InCalendar = True
                    Exit For
                End If
            End If
        Next

    End Function


    Public Function AppointmentReminderExists(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByVal oid As Long) As Boolean

        Dim tmpApp As Appointment

        On Error Resume Next
        Err.Clear()

        tmpApp = oPoom.GetItemFromOid(oid, ItemType.Appointment)

        If Err.Number = 0 Then
            If tmpApp.ReminderSet Then
                AppointmentReminderExists = True
            Else
                AppointmentReminderExists = False
            End If
        Else
            AppointmentReminderExists = False
        End If

    End Function


    Public Function HasCalendarReminder(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByRef oidList() As Long) As Boolean

        Dim I As Integer
        Dim Result As Boolean

        Result = False

        'if any appts are in the calendar then this exits with TRUE, if not found any then return false
        'let caller determine if more than 1 or all

        If Not oidList Is Nothing Then
            ' The Nothing check comes first because UBound fails on an unallocated array.
            If InCalendar(oPoom, oidList) Then
                For I = 0 To UBound(oidList)
                    If oidList(I) > 0 Then
                        If AppointmentReminderExists(oPoom, oidList(I)) Then
                            Result = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        HasCalendarReminder = Result

    End Function

    Public Function HasTask(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByRef oidList() As Long) As Boolean
        Dim Result As Boolean
        Result = False

        ' This always returns False, so HasTaskReminder is always False too.
        HasTask = Result

    End Function


    Public Function HasTaskReminder(ByRef oPoom As InTheHand.PocketOutlook.OutlookApplication, ByRef oidList() As Long) As Boolean

        Dim Result As Boolean

        Result = HasTask(oPoom, oidList)

        HasTaskReminder = Result

    End Function

End Module
