' Handles the prescription form's duration, frequency, refill, date and notes fields, writing
' edits back to the current XML node through SaveAttribute or SaveElement. The two option-button
' groups apply a new choice, ask RecreateTakeReminder to rebuild the reminders, and then either
' save the choice or restore the previous buttons. Label fields save on every text change and,
' when they gain focus, overlay an edit box or date picker. Notes edits are debounced through
' m_Tmr, whose tick saves the text and pushes it to calendar appointments. The text and option
' handlers return early while populatingForm is set, so loading the form writes nothing back.
Imports InTheHand.PocketOutlook

Partial Public Class PrescriptionInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The click is ignored if the form is loading, if Always is already chosen, or if HideControl
    ''' returns False. Button state is read from each Text with CBool, so Text must hold "True",
    ''' "False" or a number, or CBool throws InvalidCastException.
    ''' </summary>
    Private Sub obAlways_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obAlways.Click

        Dim oldForFlag As Boolean
        Dim oldAlwaysFlag As Boolean
        Dim oldUntilFlag As Boolean

        If populatingForm Then Exit Sub

        If OptionButtonSelected(obAlways) Then Exit Sub

        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = False Then
            Exit Sub
        End If

        oldForFlag = CBool(obFor.Text)
        oldAlwaysFlag = CBool(obAlways.Text)
        oldUntilFlag = CBool(obUntil.Text)

        PositionNoneControl()

        SetOptionButton(obFor, False)
        SetOptionButton(obAlways, True)
        SetOptionButton(obUntil, False)

        ' The new selection is in place before RecreateTakeReminder runs. This handler writes
        ' How_Long_Type only when that call returns True. On False, the saved flags put all three
        ' buttons back as they were.
        If RecreateTakeReminder("How Long Type") Then
            SaveAttribute(gXML, oNode, "How_Long_Type", "Always", gFileName)
        Else
            SetOptionButton(obFor, oldForFlag)
            SetOptionButton(obAlways, oldAlwaysFlag)
            SetOptionButton(obUntil, oldUntilFlag)
        End If
    End Sub

    ''' <summary>
    ''' Same guard, apply, rebuild and roll-back sequence as obAlways_Click, but it stores "Until".
    ''' </summary>
    Private Sub obUntil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obUntil.Click

        Dim oldForFlag As Boolean
        Dim oldAlwaysFlag As Boolean
        Dim oldUntilFlag As Boolean

        If populatingForm Then Exit Sub

        If OptionButtonSelected(obUntil) Then Exit Sub

        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = False Then
            Exit Sub
        End If

        oldForFlag = CBool(obFor.Text)
        oldAlwaysFlag = CBool(obAlways.Text)
        oldUntilFlag = CBool(obUntil.Text)

        PositionNoneControl()

        SetOptionButton(obFor, False)
        SetOptionButton(obAlways, False)
        SetOptionButton(obUntil, True)

        If RecreateTakeReminder("How Long Type") Then
            SaveAttribute(gXML, oNode, "How_Long_Type", "Until", gFileName)
        Else
            SetOptionButton(obFor, oldForFlag)
            SetOptionButton(obAlways, oldAlwaysFlag)
            SetOptionButton(obUntil, oldUntilFlag)
        End If
    End Sub

    ''' <summary>
    ''' The frequency group has only TimesPer and Every. It follows the same sequence as the
    ''' duration handlers, keyed by "How Often Type", so a failed rebuild restores both buttons.
    ''' </summary>
    Private Sub obTimesPer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obTimesPer.Click

        Dim oldTimesPerFlag As Boolean
        Dim oldEveryFlag As Boolean

        If populatingForm Then Exit Sub

        If OptionButtonSelected(obTimesPer) Then Exit Sub

        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = False Then
            Exit Sub
        End If

        oldTimesPerFlag = CBool(obTimesPer.Text)
        oldEveryFlag = CBool(obEvery.Text)

        PositionNoneControl()

        SetOptionButton(obTimesPer, True)
        SetOptionButton(obEvery, False)

        If RecreateTakeReminder("How Often Type") Then
            SaveAttribute(gXML, oNode, "How_Often_Type", "TimesPer", gFileName)
        Else
            SetOptionButton(obTimesPer, oldTimesPerFlag)
            SetOptionButton(obEvery, oldEveryFlag)
        End If
    End Sub

    Private Sub obEvery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obEvery.Click

        Dim oldTimesPerFlag As Boolean
        Dim oldEveryFlag As Boolean

        If populatingForm Then Exit Sub

        If OptionButtonSelected(obEvery) Then Exit Sub

        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = False Then
            Exit Sub
        End If

        oldTimesPerFlag = CBool(obTimesPer.Text)
        oldEveryFlag = CBool(obEvery.Text)

        PositionNoneControl()

        SetOptionButton(obEvery, True)
        SetOptionButton(obTimesPer, False)

        If RecreateTakeReminder("How Often Type") Then
            SaveAttribute(gXML, oNode, "How_Often_Type", "Every", gFileName)
        Else
            SetOptionButton(obTimesPer, oldTimesPerFlag)
            SetOptionButton(obEvery, oldEveryFlag)
        End If
    End Sub

    ''' <summary>
    ''' Every text change outside form loading writes the Refills attribute and refreshes the status
    ''' bar, so no separate save step exists for this field.
    ''' </summary>
    Private Sub lblRefills_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefills.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Refills", lblRefills.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Text fields get the shared editBox, placed using the label and its ln line.
    ''' </summary>
    Private Sub lblRefills_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefills.GotFocus
        PositionEditControl(editBox, lblRefills, lnRefills)
    End Sub

    Private Sub lblRefillReminder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefillReminder.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Refill_Reminder", lblRefillReminder.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    Private Sub lblRefillReminder_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefillReminder.GotFocus
        ' Date fields get oDatePicker instead of editBox.
        PositionDatePickerControl(oDatePicker, lblRefillReminder, lnRefillReminder)
    End Sub


    Private Sub lblRefillBy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefillBy.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Refill_By", lblRefillBy.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    Private Sub lblRefillBy_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRefillBy.GotFocus
        PositionDatePickerControl(oDatePicker, lblRefillBy, lnRefillBy)
    End Sub


    Private Sub lblPrescriptionID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPrescriptionID.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Prescription_ID", lblPrescriptionID.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    Private Sub lblPrescriptionID_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPrescriptionID.GotFocus
        PositionEditControl(editBox, lblPrescriptionID, lnPrescriptionID)
    End Sub


    Private Sub lblOriginDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOriginDate.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Origin_Date", lblOriginDate.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    Private Sub lblOriginDate_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOriginDate.GotFocus
        PositionDatePickerControl(oDatePicker, lblOriginDate, lnOriginDate)
    End Sub


    Private Sub lblDateFilled_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDateFilled.TextChanged
        If populatingForm Then Exit Sub

        SaveAttribute(gXML, oNode, "Date_Filled", lblDateFilled.Text, gFileName)
        RefreshStatusBar()
        Exit Sub
    End Sub

    Private Sub lblDateFilled_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDateFilled.GotFocus
        PositionDatePickerControl(oDatePicker, lblDateFilled, lnDateFilled)
    End Sub

    Private Sub Notes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notes.TextChanged

        ' Requires a Statusbar refresh?
        Dim currentLength As Integer
        currentLength = Len(Notes.Text)

        ' Text has changed so start the timer for a
        ' potential Undo buffer to save the data.
        If Not (populatingForm) Then
            ' Disabling and then enabling restarts the interval, so the tick and its save happen
            ' only once typing pauses for a full interval. For example, ten quick keystrokes
            ' produce one save.
            m_Tmr.Enabled = False ' Reset
            m_Tmr.Enabled = True  ' Starts it
            ' The status bar refreshes only when the notes go between empty and non-empty. Going
            ' from 1 character to 0 refreshes it, but going from 5 to 6 does not.
            If (currentLength = 0 And (previousNotesLength <> 0)) Then
                RefreshStatusBar() ' Remove Note Flag
            ElseIf (currentLength > 0 And (previousNotesLength = 0)) Then
                RefreshStatusBar() ' Add Note Flag
            End If
        End If

        ' This is updated even while populatingForm is set, so the first user edit is compared
        ' against the loaded length.
        previousNotesLength = currentLength

    End Sub

    Private Sub Notes_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notes.GotFocus
        ' Points the undo helper at the notes box each time it gains focus.
        oUndo.Control = Me.Notes
    End Sub

    Private Sub oCmbInput2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oCmbInput2.SelectedIndexChanged

        ' Choosing the OTHER_STRING entry overlays editBox on the combo for a free-text value.
        ' Other entries do nothing here.
        If (oCmbInput2.Text = OTHER_STRING) Then
            PositionEditControl(editBox, oCmbInput2, "")
        End If

    End Sub

    Private Sub Frame1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseUp
        ' Closes any open editor, then focuses the first child whose Bounds contain the click. e.X
        ' and e.Y are in Frame1's client coordinates, the same space as its children's Bounds.
        ' Focus moves whatever HideControl returns.
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        Dim oControl As Control

        For Each oControl In Frame1.Controls
            With oControl.Bounds
                If .Contains(e.X, e.Y) Then
                    oControl.Focus()
                    Exit Sub
                End If
            End With
        Next oControl

    End Sub

    Private Sub Frame2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame2.MouseUp
        Dim oControl As Control

        ' Unlike Frame1 and Frame3, this focuses a child only when HideControl returns True.
        If HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue) = True Then
            For Each oControl In Frame2.Controls
                With oControl.Bounds
                    If .Contains(e.X, e.Y) Then
                        oControl.Focus()
                        Exit Sub
                    End If
                End With
            Next oControl
        End If

    End Sub

    Private Sub Frame3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame3.MouseUp
        HideControl(editBox, multiLineEditBox, oCmbInput, oDatePicker, oldValue)
        Dim oControl As Control

        For Each oControl In Frame3.Controls
            With oControl.Bounds
                If .Contains(e.X, e.Y) Then
                    oControl.Focus()
                    Exit Sub
                End If
            End With
        Next oControl

    End Sub

    Private Sub m_Tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_Tmr.Tick
        ' Notes are saved as an element, while the other fields are saved as attributes.
        SaveElement(gXML, oNode, "Notes", Notes.Text, gFileName)

        ' Save out to the those reminders in the calendar
        If (InCalendar(appPO, oidList)) Then
            UpdateAppointmentNotes(appPO, Notes.Text, oidList)
        End If

        ' Restart
        m_Tmr.Enabled = False
    End Sub


    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' Marks the request handled and starts peghelp.exe at this form's help anchor.
        e.bHandled = True
        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#prescriptioninfo")
    End Sub

    Public Function MyResizeAvoidingMsgBox(ByRef Prompt As Object, ByVal Buttons As MsgBoxStyle, ByVal Title As Object) As MsgBoxResult
        ' bShowingMsgBox is set before the modal MsgBox and is not cleared here. The button result
        ' is returned unchanged.
        bShowingMsgBox = True
        Return MsgBox(Prompt, Buttons, Title)
    End Function
End Class
