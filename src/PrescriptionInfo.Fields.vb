' Wires each field label on the prescription form to two handlers. On focus, a handler loads the
' single shared combo box, the date picker or the edit box with choices and places it over the
' label and its line control. On text change, a handler validates the new value and writes it as
' an attribute of the current node oNode in gXML, saved to gFileName. Fields that shape the dose
' schedule first call RecreateTakeReminder (DeleteTakeReminder for Status), and the value is saved
' only when that call returns True. When a check fails, the label is set back to oldValue, which
' several focus handlers capture beforehand.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports InTheHand.PocketOutlook
Imports PocketRx.DateTimePickerControl

Partial Public Class PrescriptionInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the shared combo and refills it with patient names from gXML. getListOfNames returns
    ''' the count and fills oNames, and only the first ctr sorted entries are added. The label and
    ''' its line control are passed so the combo is placed where the label sits.
    ''' </summary>
    Private Sub lblPatient_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPatient.GotFocus

        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As String
        ctr = getListOfNames(gXML, "Patient", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next

        PositionCboControl(oCmbInput, lblPatient, lnPatient)

    End Sub
    ''' <summary>
    ''' Pharmacy has no link to reminders, so the text is saved at once with no validation. The
    ''' populatingForm check stops the form-loading code from writing the file back as it fills the
    ''' labels.
    ''' </summary>
    Private Sub lblPharmacy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPharmacy.TextChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Pharmacy", lblPharmacy.Text, gFileName)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same fill, sort and position steps as the patient list, reading Pharmacy entries
    ''' from gXML.
    ''' </summary>
    Private Sub lblPharmacy_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPharmacy.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As String
        ctr = getListOfNames(gXML, "Pharmacy", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next
        PositionCboControl(oCmbInput, lblPharmacy, lnPharmacy)
    End Sub
    ''' <summary>
    ''' Saved directly like Pharmacy; a doctor change neither touches the calendar nor refreshes the
    ''' status bar.
    ''' </summary>
    Private Sub lblDoctor_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDoctor.TextChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Doctor", lblDoctor.Text, gFileName)
        End If
    End Sub
    ''' <summary>
    ''' Builds the doctor list from gXML, sorted as text, then shows it over the label.
    ''' </summary>
    Private Sub lblDoctor_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDoctor.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As String
        ctr = getListOfNames(gXML, "Doctor", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next
        PositionCboControl(oCmbInput, lblDoctor, lnDoctor)
    End Sub
    ''' <summary>
    ''' The date picker's result is stored as the label text, with no date check in this handler.
    ''' </summary>
    Private Sub lblDiscardAfter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDiscardAfter.TextChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Discard_After", lblDiscardAfter.Text, gFileName)
        End If
    End Sub
    Private Sub lblDiscardAfter_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblDiscardAfter.GotFocus
        PositionDatePickerControl(oDatePicker, lblDiscardAfter, lnDiscardAfter)
    End Sub
    ''' <summary>
    ''' A status change first removes existing calendar reminders, but only while btnCalendarDel is
    ''' enabled; otherwise bOK stays True and the change goes straight through.
    ''' UpdatePrescriptionImage runs before the save. If the delete returns False, the old status is
    ''' restored. RefreshStatusBar runs in both outcomes.
    ''' </summary>
    Private Sub lblStatus_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStatus.TextChanged
        Dim bOK As Boolean = True

        If Not populatingForm Then
            If btnCalendarDel.Enabled Then
                bOK = DeleteTakeReminder("Status")
            End If

            If bOK Then
                UpdatePrescriptionImage()
                SaveAttribute(gXML, oNode, "Status", lblStatus.Text, gFileName)
            Else
                ' Setting Text raises TextChanged again; with the flag set, that nested call skips
                ' all work, so the restored value is neither re-validated nor saved.
                populatingForm = True
                lblStatus.Text = oldValue
                populatingForm = False
            End If

            RefreshStatusBar()
        End If

    End Sub
    ''' <summary>
    ''' Status is limited to two fixed choices instead of a list read from XML.
    ''' </summary>
    Private Sub lblStatus_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStatus.GotFocus
        oCmbInput.Items.Clear()
        oCmbInput.Items.Add("Active")
        oCmbInput.Items.Add("Discarded")

        PositionCboControl(oCmbInput, lblStatus, lnStatus)
    End Sub
    Private Sub lblManufacturer_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblManufacturer.TextChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Manufacturer", lblManufacturer.Text, gFileName)
        End If
    End Sub
    Private Sub lblManufacturer_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblManufacturer.GotFocus
        ' Manufacturer is free text, so it gets the edit box rather than a combo.
        PositionEditControl(editBox, lblManufacturer, lnManufacturer)
    End Sub
    ''' <summary>
    ''' Any start date change rebuilds the reminder unconditionally, unlike the Every, For and Until
    ''' fields, which rebuild only while their option is selected. The attribute is written only
    ''' after a successful rebuild; otherwise the old text is put back.
    ''' </summary>
    Private Sub lblStartDate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStartDate.TextChanged
        If Not populatingForm Then
            If RecreateTakeReminder("Start Date") Then
                SaveAttribute(gXML, oNode, "Start_Date", lblStartDate.Text, gFileName)
            Else
                populatingForm = True
                lblStartDate.Text = oldValue
                populatingForm = False
            End If

        End If
    End Sub
    Private Sub lblStartDate_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStartDate.GotFocus
        PositionDatePickerControl(oDatePicker, lblStartDate, lnStartDate)
    End Sub
    ''' <summary>
    ''' Follows the same rebuild, then save or revert, rule as the start date.
    ''' </summary>
    Private Sub lblStartTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStartTime.TextChanged
        If Not populatingForm Then
            If RecreateTakeReminder("Start Time") Then
                SaveAttribute(gXML, oNode, "Start_Time", lblStartTime.Text, gFileName)
            Else
                populatingForm = True
                lblStartTime.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    Private Sub lblStartTime_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblStartTime.GotFocus
        ' True here; the between-time fields pass False to the same fill routine.
        PopulateCboWithTimes(oCmbInput, True)

        PositionCboControl(oCmbInput, lblStartTime, lnStartTime)
    End Sub
    ''' <summary>
    ''' Accepts anything IsNumeric accepts, so a fraction such as 0.5 passes, unlike the
    ''' whole-number checks further down. After saving, subjects of appointments already in the
    ''' calendar are rewritten from the name, amount, unit and patient. No reminder is rebuilt.
    ''' </summary>
    Private Sub lblTake_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTake.TextChanged
        If Not populatingForm Then
            If IsNumeric(lblTake.Text) Then
                SaveAttribute(gXML, oNode, "Take", lblTake.Text, gFileName)

                'Update any existing appointments for this prescription
                If InCalendar(appPO, oidList) Then
                    UpdateAppointmentSubject(appPO, lblName.Text, lblTake.Text, lblTakeUnit.Text, lblPatient.Text, oidList)
                End If

                RefreshStatusBar()
            Else
                ' On rejection the user is told, and the text captured in lblTake_GotFocus is
                ' restored.
                MyResizeAvoidingMsgBox("Please enter a numeric value as the Take Amount.", MsgBoxStyle.OkOnly, "Invalid Entry")
                populatingForm = True
                lblTake.Text = oldValue
                populatingForm = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Choices come from gAppSettingsXML, not the prescription data. Because oNames is Double,
    ''' Array.Sort orders them by value: 0.5, 1, 2, 10 rather than the text order 0.5, 1, 10, 2.
    ''' OTHER_STRING is appended after the sorted values.
    ''' </summary>
    Private Sub lblTake_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTake.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As Double
        ctr = getListOfNames(gAppSettingsXML, "Take_Amount", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next

        oCmbInput.Items.Add(OTHER_STRING)
        ' Captured before the user picks, so the change handler can restore it if the choice is
        ' rejected.
        oldValue = lblTake.Text

        PositionCboControl(oCmbInput, lblTake, lnTake)
    End Sub
    ''' <summary>
    ''' Saved without validation. Calendar subjects are rewritten because they include the unit.
    ''' Unlike the amount handler, this one does not refresh the status bar.
    ''' </summary>
    Private Sub lblTakeUnit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTakeUnit.TextChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Take_Unit", lblTakeUnit.Text, gFileName)

            'Update any existing appointments for this prescription
            If InCalendar(appPO, oidList) Then
                UpdateAppointmentSubject(appPO, lblName.Text, lblTake.Text, lblTakeUnit.Text, lblPatient.Text, oidList)
            End If

        End If
    End Sub
    Private Sub lblTakeUnit_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTakeUnit.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As String
        ' Unit names from the settings file are sorted as text, and no OTHER_STRING entry is
        ' added.
        ctr = getListOfNames(gAppSettingsXML, "Take_Unit", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next

        PositionCboControl(oCmbInput, lblTakeUnit, lnTakeUnit)
    End Sub
    Private Sub lblTimesPerAmount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTimesPerAmount.TextChanged
        ' bErr gathers both failure paths, non-numeric text and a value that is not a positive
        ' whole number, so one message and one revert serve both.
        Dim bErr As Boolean = False

        If Not populatingForm Then
            If IsNumeric(lblTimesPerAmount.Text) Then
                'Make sure it is whole
                If CInt(lblTimesPerAmount.Text).ToString() = lblTimesPerAmount.Text And CInt(lblTimesPerAmount.Text) > 0 Then
                    Dim bOK As Boolean = True
                    'Recreate any reminder if obTimesPer currently checked
                    If OptionButtonSelected(obTimesPer) Then
                        bOK = RecreateTakeReminder("Times Per Day")
                    Else
                        RefreshStatusBar()
                    End If

                    If bOK Then
                        SaveAttribute(gXML, oNode, "Times_Per", lblTimesPerAmount.Text, gFileName)
                    Else
                        ' A failed rebuild restores the old value quietly, without the
                        ' invalid-entry message shown below.
                        populatingForm = True
                        lblTimesPerAmount.Text = oldValue
                        populatingForm = False
                    End If
                Else
                    bErr = True
                End If
            Else
                bErr = True
            End If

            If bErr Then
                MyResizeAvoidingMsgBox("Please enter a whole number greater than 0 as the Times Per Amount.", MsgBoxStyle.OkOnly, "Invalid Entry")
                populatingForm = True
                lblTimesPerAmount.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    Private Sub lblTimesPerAmount_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblTimesPerAmount.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As Integer
        ' The Integer array sorts numerically, so 12 follows 2. oldValue is captured for the
        ' change handler's revert.
        ctr = getListOfNames(gAppSettingsXML, "Times_Per_Amount", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next

        oCmbInput.Items.Add(OTHER_STRING)
        oldValue = lblTimesPerAmount.Text
        PositionCboControl(oCmbInput, lblTimesPerAmount, lnTimesPerAmount)
    End Sub
    ''' <summary>
    ''' Uses the same positive whole-number rule as the times-per amount; the reminder is rebuilt
    ''' only while obEvery is selected.
    ''' </summary>
    Private Sub lblEvery_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEvery.TextChanged
        Dim bErr As Boolean = False

        If Not populatingForm Then
            If IsNumeric(lblEvery.Text) Then
                'Make sure it is whole
                If CInt(lblEvery.Text).ToString() = lblEvery.Text And CInt(lblEvery.Text) > 0 Then
                    Dim bOK As Boolean = True
                    'Recreate any reminder if obEvery currently checked
                    If OptionButtonSelected(obEvery) Then
                        bOK = RecreateTakeReminder("Every Amount")
                    Else
                        RefreshStatusBar()
                    End If

                    If bOK Then
                        SaveAttribute(gXML, oNode, "Every", lblEvery.Text, gFileName)
                    Else
                        populatingForm = True
                        lblEvery.Text = oldValue
                        populatingForm = False
                    End If
                Else
                    bErr = True
                End If
            Else
                bErr = True
            End If

            If bErr Then
                MyResizeAvoidingMsgBox("Please enter a whole number greater than 0 as the Every Amount.", MsgBoxStyle.OkOnly, "Invalid Entry")
                populatingForm = True
                lblEvery.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    Private Sub lblEvery_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEvery.GotFocus
        oCmbInput.Items.Clear()
        Dim ctr, i As Integer
        Dim oNames() As Integer
        ctr = getListOfNames(gAppSettingsXML, "Every_Amount", "Name", oNames)
        Array.Sort(oNames)

        For i = 0 To ctr - 1
            oCmbInput.Items.Add(oNames(i))
        Next

        oCmbInput.Items.Add(OTHER_STRING)
        oldValue = lblEvery.Text
        PositionCboControl(oCmbInput, lblEvery, lnEvery)
    End Sub
    ''' <summary>
    ''' A unit comes from a fixed list, so there is no numeric check. The rebuild happens only under
    ''' obEvery; otherwise only the status bar updates.
    ''' </summary>
    Private Sub lblEveryUnit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEveryUnit.TextChanged
        If Not populatingForm Then
            Dim bOK As Boolean = True
            'Recreate any reminder if obEvery currently checked
            If OptionButtonSelected(obEvery) Then
                bOK = RecreateTakeReminder("Every Unit")
            Else
                RefreshStatusBar()
            End If

            If bOK Then
                SaveAttribute(gXML, oNode, "Every_Unit", lblEveryUnit.Text, gFileName)
            Else
                populatingForm = True
                lblEveryUnit.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Four fixed units and no OTHER_STRING entry, unlike the amount lists.
    ''' </summary>
    Private Sub lblEveryUnit_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEveryUnit.GotFocus
        oCmbInput.Items.Clear()
        oCmbInput.Items.Add("hour(s)")
        oCmbInput.Items.Add("day(s)")
        oCmbInput.Items.Add("week(s)")
        oCmbInput.Items.Add("month(s)")
        PositionCboControl(oCmbInput, lblEveryUnit, lnEveryUnit)
    End Sub
    ''' <summary>
    ''' Uses the same positive whole-number rule and revert paths as the other amounts, tied to
    ''' obFor.
    ''' </summary>
    Private Sub lblForAmount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblForAmount.TextChanged
        Dim bErr As Boolean = False

        If Not populatingForm Then
            If IsNumeric(lblForAmount.Text) Then
                'Make sure it is whole
                If CInt(lblForAmount.Text).ToString() = lblForAmount.Text And CInt(lblForAmount.Text) > 0 Then
                    Dim bOK As Boolean = True
                    'Recreate any reminder if obFor currently checked
                    If OptionButtonSelected(obFor) Then
                        bOK = RecreateTakeReminder("For Amount")
                    Else
                        RefreshStatusBar()
                    End If

                    If bOK Then
                        SaveAttribute(gXML, oNode, "For_Amount", lblForAmount.Text, gFileName)
                    Else
                        populatingForm = True
                        lblForAmount.Text = oldValue
                        populatingForm = False
                    End If
                Else
                    bErr = True
                End If
            Else
                bErr = True
            End If

            If bErr Then
                MyResizeAvoidingMsgBox("Please enter a whole number greater than 0 as the For Amount.", MsgBoxStyle.OkOnly, "Invalid Entry")
                populatingForm = True
                lblForAmount.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' When the unit is year(s), only 1 and 2 are offered; that branch adds no OTHER_STRING and
    ''' leaves oldValue unchanged. Otherwise the settings list is sorted numerically and added as
    ''' strings.
    ''' </summary>
    Private Sub lblForAmount_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblForAmount.GotFocus
        oCmbInput.Items.Clear()
        'Limit year to either 1 or 2 year span
        If lblForUnit.Text = "year(s)" Then
            oCmbInput.Items.Add("1")
            oCmbInput.Items.Add("2")
        Else
            Dim ctr, i As Integer
            Dim oNames() As Integer
            ctr = getListOfNames(gAppSettingsXML, "For_Amount", "Name", oNames)
            Array.Sort(oNames)

            For i = 0 To ctr - 1
                oCmbInput.Items.Add(oNames(i).ToString())
            Next

            oCmbInput.Items.Add(OTHER_STRING)
            oldValue = lblForAmount.Text
        End If

        PositionCboControl(oCmbInput, lblForAmount, lnForAmount)
    End Sub

    ''' <summary>
    ''' The reminder is rebuilt only while obFor is selected; otherwise the unit is saved after a
    ''' status bar refresh.
    ''' </summary>
    Private Sub lblForUnit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblForUnit.TextChanged
        If Not populatingForm Then
            Dim bOK As Boolean = True
            'Recreate any reminder if obFor currently checked
            If OptionButtonSelected(obFor) Then
                bOK = RecreateTakeReminder("For Unit")
            Else
                RefreshStatusBar()
            End If

            If bOK Then
                SaveAttribute(gXML, oNode, "For_Unit", lblForUnit.Text, gFileName)
            Else
                populatingForm = True
                lblForUnit.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' year(s) is offered only when the amount is non-empty and at most 2. For example, amount "3"
    ''' yields day(s), week(s), month(s) and dose(s), and an empty amount also omits year(s).
    ''' Together with the year branch in lblForAmount_GotFocus, this keeps any year span at 1 or 2.
    ''' </summary>
    Private Sub lblForUnit_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblForUnit.GotFocus
        oCmbInput.Items.Clear()
        oCmbInput.Items.Add("day(s)")
        oCmbInput.Items.Add("week(s)")
        oCmbInput.Items.Add("month(s)")
        'Limit year to either 1 or 2 year span
        If lblForAmount.Text <> "" Then
            If CInt(lblForAmount.Text) <= 2 Then
                oCmbInput.Items.Add("year(s)")
            End If
        End If
        oCmbInput.Items.Add("dose(s)")
        PositionCboControl(oCmbInput, lblForUnit, lnForUnit)
    End Sub
    ''' <summary>
    ''' An end date matters to the reminder only under obUntil. Otherwise it is saved after a status
    ''' bar refresh.
    ''' </summary>
    Private Sub lblEndDate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEndDate.TextChanged
        If Not populatingForm Then
            Dim bOK As Boolean = True
            'Recreate any reminder if obUntil currently checked
            If OptionButtonSelected(obUntil) Then
                bOK = RecreateTakeReminder("Until Date")
            Else
                RefreshStatusBar()
            End If

            If bOK Then
                SaveAttribute(gXML, oNode, "End_Date", lblEndDate.Text, gFileName)
            Else
                populatingForm = True
                lblEndDate.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    Private Sub lblEndDate_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEndDate.GotFocus
        PositionDatePickerControl(oDatePicker, lblEndDate, lnEndDate)
    End Sub

    ''' <summary>
    ''' The awake-window times affect the reminder only while ckScheduleAwake is checked. When it is
    ''' unchecked, the time is saved with just a status bar refresh.
    ''' </summary>
    Private Sub lblBetweenStartTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblBetweenStartTime.TextChanged
        If Not populatingForm Then
            Dim bOK As Boolean = True
            If ckScheduleAwake.Checked Then
                bOK = RecreateTakeReminder("Start Time")
            Else
                RefreshStatusBar()
            End If

            If bOK Then
                SaveAttribute(gXML, oNode, "Between_Start_Time", lblBetweenStartTime.Text, gFileName)
            Else
                populatingForm = True
                lblBetweenStartTime.Text = oldValue
                populatingForm = False
            End If

        End If
    End Sub
    Private Sub lblBetweenStartTime_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblBetweenStartTime.GotFocus

        PopulateCboWithTimes(oCmbInput, False)

        PositionCboControl(oCmbInput, lblBetweenStartTime, lnBetweenStartTime)
    End Sub

    ''' <summary>
    ''' Mirrors the start of the window: rebuild while ckScheduleAwake is checked, and restore
    ''' oldValue if that fails.
    ''' </summary>
    Private Sub lblBetweenEndTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblBetweenEndTime.TextChanged
        If Not populatingForm Then
            Dim bOK As Boolean = True
            If ckScheduleAwake.Checked Then
                bOK = RecreateTakeReminder("End Time")
            Else
                RefreshStatusBar()
            End If

            If bOK Then
                SaveAttribute(gXML, oNode, "Between_End_Time", lblBetweenEndTime.Text, gFileName)
            Else
                populatingForm = True
                lblBetweenEndTime.Text = oldValue
                populatingForm = False
            End If
        End If
    End Sub
    Private Sub lblBetweenEndTime_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblBetweenEndTime.GotFocus

        PopulateCboWithTimes(oCmbInput, False)

        PositionCboControl(oCmbInput, lblBetweenEndTime, lnBetweenEndTime)
    End Sub
    ''' <summary>
    ''' The flag is stored as CStr of a Boolean, "True" or "False". Existing appointments get their
    ''' reminder setting switched to match without being rebuilt, and the status bar and image are
    ''' refreshed.
    ''' </summary>
    Private Sub ckRemindMe_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckRemindMe.CheckStateChanged
        If Not populatingForm Then
            SaveAttribute(gXML, oNode, "Remind_Me", CStr(ckRemindMe.Checked), gFileName)

            If InCalendar(appPO, oidList) Then
                UpdateAppointmentReminderSet(appPO, ckRemindMe.Checked, oidList)

            End If

            RefreshStatusBar()
            UpdatePrescriptionImage()
        End If
    End Sub
    ''' <summary>
    ''' HideControl is given all four input controls and oldValue, and nothing happens unless it
    ''' returns True. If the rebuild fails, the check is flipped back under populatingForm, so this
    ''' handler does not run again and the stored value stays as it was.
    ''' </summary>
    Private Sub ckScheduleAwake_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckScheduleAwake.CheckStateChanged
        If Not populatingForm Then
            If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) Then
                If RecreateTakeReminder("Schedule From/To") Then
                    SaveAttribute(gXML, oNode, "Schedule_Awake", CStr(ckScheduleAwake.Checked), gFileName)
                Else
                    populatingForm = True
                    ckScheduleAwake.Checked = Not (ckScheduleAwake.Checked)
                    populatingForm = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking the For option when it is already selected does nothing.
    ''' </summary>
    Private Sub obFor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles obFor.Click
        If Not populatingForm Then
            If OptionButtonSelected(obFor) Then
                'Do nothing
            Else
                'Remove control
                Dim bFor, bAlways, bUntil As Boolean

                If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) Then
                    ' The current states are read back from each option's Text through CBool, so
                    ' that Text must hold a Boolean string. They are kept for the restore below.
                    bFor = CBool(obFor.Text)
                    bAlways = CBool(obAlways.Text)
                    bUntil = CBool(obUntil.Text)
                    ' The new selection is applied before the rebuild so RecreateTakeReminder sees
                    ' For as the type.
                    SetOptionButton(obFor, True)
                    SetOptionButton(obAlways, False)
                    SetOptionButton(obUntil, False)
                    ' Runs before the rebuild and is not undone if the rebuild fails.
                    PositionNoneControl()

                    If RecreateTakeReminder("How Long Type") Then
                        SaveAttribute(gXML, oNode, "How_Long_Type", "For", gFileName)
                    Else
                        ' On failure the three saved states are put back, and How_Long_Type keeps
                        ' its stored value.
                        SetOptionButton(obFor, bFor)
                        SetOptionButton(obAlways, bAlways)
                        SetOptionButton(obUntil, bUntil)
                    End If
                End If
            End If
        End If

    End Sub

End Class
