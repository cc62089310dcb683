''' <summary>
''' Drives single controls and editor helpers of the program directly: the patient form's toolbar
''' cut, paste and undo on a text box, the NUpDownControl spinner's range and clicks, and the
''' modDialog helpers that swap a label for a text box, combo box or date picker and then commit or
''' refuse the edit. Each event is fired through Raise, given the handler's or On method's name and
''' its arguments, rather than by real input. The assertions trace text, selection, value and change
''' counts step by step, so each step depends on the state the previous one left.
''' </summary>
Public Class ControlTests
    Inherits ProgramTest

    <Fact>
    Public Sub ToolbarCutPasteAndUndoActOnTheTextBeingEdited()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPatient.PerformClick()
        Dim patient As PatientInfo = OpenForm(Of PatientInfo)()
        patient.TabControl1.SelectedIndex = 1
        ' gClipBoard.Control is pointed at the allergies box before any button is clicked; the
        ' asserts below expect the buttons to act on that box.
        gClipBoard.Control = patient.Allergies
        patient.Allergies.Text = "Penicillin, Aspirin"
        ' Index 12 is just past "Penicillin, " (12 characters), so the 7-character selection is
        ' exactly "Aspirin"; the cut keeps the first 12 characters and puts the rest on the system
        ' clipboard.
        patient.Allergies.Select(12, 7)
        Raise(patient, "ToolBar1_ButtonClick", patient.ToolBar1, New ToolBarButtonClickEventArgs(patient.btnCut))
        Assert.Equal("Penicillin, ", patient.Allergies.Text)
        Assert.Equal("Aspirin", System.Windows.Forms.Clipboard.GetText())
        Assert.True(patient.btnUndo.Enabled)
        patient.Allergies.Select(0, 0)
        ' With the caret at 0 the paste puts "Aspirin" in front and leaves the caret after it, at
        ' 7.
        Raise(patient, "ToolBar1_ButtonClick", patient.ToolBar1, New ToolBarButtonClickEventArgs(patient.btnPaste))
        Assert.Equal("AspirinPenicillin, ", patient.Allergies.Text)
        Assert.Equal(7, patient.Allergies.SelectionStart)
        ' Undo goes back to the text before the paste, not before the cut, and then turns itself
        ' off: one level of undo.
        Raise(patient, "ToolBar1_ButtonClick", patient.ToolBar1, New ToolBarButtonClickEventArgs(patient.btnUndo))
        Assert.Equal("Penicillin, ", patient.Allergies.Text)
        Assert.False(patient.btnUndo.Enabled)
    End Sub

    <Fact>
    Public Sub SpinnerKeepsItsValueInRangeAndStepsByHalves()
        Dim spinner As New NUpDownControl With {.Width = 60, .Height = 20, .Minimum = 1, .Maximum = 3}
        Dim changes As Integer = 0
        AddHandler spinner.ValueChanged, Sub() changes += 1
        ' 5 is outside 1 to 3; the value ends at 1, the minimum, rather than at 3, and no
        ' ValueChanged is raised.
        spinner.Value = 5
        Assert.Equal(1, spinner.Value)
        Assert.Equal(0, changes)
        ' On a 60 by 20 spinner, x = 55 is at the right-hand end and y = 5 in the upper half,
        ' which steps up by 1: 1 to 2 to 3, and the third click, at the maximum, changes nothing.
        Raise(spinner, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 55, 5, 0))
        Raise(spinner, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 55, 5, 0))
        Raise(spinner, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 55, 5, 0))
        Assert.Equal(3, spinner.Value)
        ' y = 15 is the lower half and steps 3 down to 2; the click at x = 20 changes nothing, so
        ' there are three changes in all.
        Raise(spinner, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 55, 15, 0))
        Raise(spinner, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 20, 15, 0))
        Assert.Equal(2, spinner.Value)
        Assert.Equal(3, changes)
        ' Going by the counts, setting Text to "1" moves the value to 1 (fourth change), and
        ' raising Minimum to 2 pulls it up to 2 (fifth).
        spinner.Text = "1"
        Assert.Equal("1", spinner.Text)
        spinner.Minimum = 2
        Assert.Equal(2, spinner.Value)
        Assert.Equal(5, changes)
    End Sub

    <Fact>
    Public Sub EditorsCommitAndRejectAndOfferTheCurrentValue()
        Program.Start()
        Dim box As New TextBox, combo As New ComboBox, line As New Line, oldValue As String = ""
        Dim picker As New DateTimePickerControl.DateTimePicker With {.Format = DateTimePickerControl.DateTimePickerFormat.Short}
        Dim label As New Label With {.Text = "Ann"}
        ' An emptied label is put back to "Ann" at once, so the label still has a known text after
        ' an edit is refused.
        AddHandler label.TextChanged, Sub() If label.Text = "" Then label.Text = "Ann"
        ' With no editor open, HideControl has nothing to commit and returns True.
        Assert.True(modDialog.HideControl(box, box, combo, picker, oldValue))

        modDialog.PositionEditControl(box, label, line)
        Assert.False(label.Visible)
        box.Text = "Bob"
        ' Committing copies the box's text to the label, shows the label again and leaves oldValue
        ' at "Bob".
        Assert.True(modDialog.HideControl(box, box, combo, picker, oldValue))
        Assert.Equal("Bob", label.Text)
        Assert.Equal("Bob", oldValue)
        Assert.True(label.Visible)

        modDialog.PositionEditControl(box, label, line)
        box.Text = ""
        ' Blank text is refused: HideControl returns False, the box stays visible, and the label,
        ' which had shown "Bob", now reads "Ann", the text the handler above gives an emptied
        ' label.
        Assert.False(modDialog.HideControl(box, box, combo, picker, oldValue))
        Assert.Equal("Ann", label.Text)
        Assert.True(box.Visible)
        box.Text = "Cy"
        Assert.True(modDialog.HideControl(box, box, combo, picker, oldValue))

        combo.Items.AddRange({"Ann", "Bob"})
        modDialog.PositionCboControl(combo, label, line)
        ' PositionCboControl puts the label's current text ahead of the listed items and selects
        ' it, at index 0.
        Assert.Equal({"Cy", "Ann", "Bob"}, combo.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        Assert.Equal(0, combo.SelectedIndex)
        combo.SelectedIndex = 2
        Assert.True(modDialog.HideControl(box, box, combo, picker, oldValue))
        Assert.Equal("Bob", label.Text)
        ' Picking item 2 commits "Bob"; oldValue now holds "Cy", the text the label showed before.
        Assert.Equal("Cy", oldValue)

        Dim dateLabel As New Label
        picker.Value = #3/4/2026#
        modDialog.PositionDatePickerControl(picker, dateLabel, line)
        Assert.True(modDialog.HideControl(box, box, combo, picker, oldValue))
        ' With the Short format, the date label reads the date's short form in the current
        ' culture.
        Assert.Equal(#3/4/2026#.ToShortDateString(), dateLabel.Text)
    End Sub
End Class
