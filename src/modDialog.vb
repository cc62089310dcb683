' Manages in-place editing on forms where each field is a label with a Line under it. The Position
' routines lay an editor over a label, hide the label and line, and record in module state which
' kind of editor is open and for which label. HideControl must follow; it copies the editor's
' value back, moves the editor off-screen and shows the label again. PositionField places fields
' on a grid of 19-pixel rows, and the remaining routines hook layout events, drive option-button
' images, fill time lists and shorten text to fit a label. Option Strict Off allows the late-bound
' combo item comparison and untyped conversions.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Module modDialog
    'Position input control in the dialog box
    Const ED_TEXTBOX As Integer = 1
    Const ED_COMBOBOX As Integer = 2
    Const ED_DATEPICKER As Integer = 3
    Const ED_TEXTBOX_MULTILINE As Integer = 4
    Const ED_SPECIAL As Integer = 5 'Specified special control "Dialog Special"
    Const ED_NONE As Integer = 0
    ''' <summary>
    ''' Shared editing state: nControlType starts at ED_NONE, and labelControl and lineControl name
    ''' the label and line that the open editor replaced. Only one field can be edited at a time.
    ''' </summary>
    Dim labelControl As Label, lineControl As Line, nControlType As Integer

    Sub PositionNoneControl()
        nControlType = ED_NONE
    End Sub

    ''' <summary>
    ''' Only records the special mode. HideControl then returns True without touching any control
    ''' and leaves the mode set.
    ''' </summary>
    Sub PositionSpecialControl(ByRef aControl As Control)
        nControlType = ED_SPECIAL
    End Sub

    Sub PositionEditControl(ByRef aTextBox As TextBox, ByRef aLabel As Label, ByRef aLine As Line)
        'Position TextBox instead of label
        aTextBox.Top = aLabel.Top
        ' The editor sits 2 pixels left of the label, is 2 pixels wider and 1 pixel taller, so it
        ' covers the label's edges. The routines below use the same offsets.
        aTextBox.Left = aLabel.Left - 2
        aTextBox.Width = aLabel.Width + 2
        aTextBox.Height = aLabel.Height + 1
        aTextBox.BringToFront()
        aLabel.Visible = False
        aTextBox.Text = aLabel.Text
        aTextBox.Visible = True
        aLine.Visible = False
        aTextBox.Focus()
        aTextBox.SelectAll()
        labelControl = aLabel
        lineControl = aLine
        nControlType = ED_TEXTBOX
        gClipBoard.Control = aTextBox
    End Sub

    ''' <summary>
    ''' This overload swaps a text box in for a combo box and records no label or line. HideControl
    ''' therefore writes the text into whichever label an earlier Position call recorded.
    ''' </summary>
    Sub PositionEditControl(ByRef aTextBox As TextBox, ByRef aCboBox As ComboBox, ByVal newVal As String)
        aTextBox.Top = aCboBox.Top
        aTextBox.Left = aCboBox.Left
        aTextBox.Width = aCboBox.Width
        aTextBox.Height = aCboBox.Height
        aTextBox.BringToFront()
        aCboBox.Visible = False
        aCboBox.Location = New Point(-100, -100)
        aTextBox.Text = newVal
        aTextBox.Visible = True
        aTextBox.Focus()
        aTextBox.SelectAll()
        nControlType = ED_TEXTBOX
        gClipBoard.Control = aTextBox
    End Sub

    Sub PositionMultiLineEditControl(ByRef aTextBox As TextBox, ByRef aLabel As Label, ByRef aLine As Line)
        'Position TextBox instead of label
        aTextBox.Top = aLabel.Top
        aTextBox.Left = aLabel.Left - 2
        aTextBox.Width = aLabel.Width + 2
        aTextBox.Height = aLabel.Height + 1
        aTextBox.BringToFront()
        aLabel.Visible = False
        aTextBox.Text = aLabel.Text
        aTextBox.Visible = True
        aLine.Visible = False
        aTextBox.Focus()
        aTextBox.SelectAll()
        labelControl = aLabel
        lineControl = aLine
        nControlType = ED_TEXTBOX_MULTILINE
        gClipBoard.Control = aTextBox
    End Sub

    Sub PositionCboControl(ByRef aCboBox As ComboBox, ByRef aLabel As Label, ByRef aLine As Line)
        Dim i As Integer
        Dim pos As Integer = -1
        'Position TextBox instead of label
        aCboBox.Top = aLabel.Top
        aCboBox.Left = aLabel.Left - 2
        aCboBox.Width = aLabel.Width + 2
        aCboBox.Height = aLabel.Height + 1
        aCboBox.BringToFront()
        aLabel.Visible = False
        aCboBox.Visible = True
        aLine.Visible = False
        If aLabel.Text <> "" Then
            For i = 0 To aCboBox.Items.Count - 1
                ' Looks for the label's text among the items and inserts it at the top if it is
                ' missing, so it can be selected. An empty label leaves pos at -1, which clears
                ' the selection.
                If aCboBox.Items(i) = aLabel.Text Then
                    pos = i
                    Exit For
                End If
            Next i

            If pos = -1 Then
                aCboBox.Items.Insert(0, aLabel.Text)
                pos = 0
            End If
        End If

        aCboBox.Text = aLabel.Text

        aCboBox.Focus()
        aCboBox.SelectedIndex = pos
        labelControl = aLabel
        lineControl = aLine
        nControlType = ED_COMBOBOX
        gClipBoard.Control = Nothing
    End Sub

    Sub PositionDatePickerControl(ByRef aDatePicker As DateTimePickerControl.DateTimePicker, _
                                  ByRef aLabel As Label, ByRef aLine As Line)
        'Position TextBox instead of label
        aDatePicker.Top = aLabel.Top
        aDatePicker.Left = aLabel.Left - 2
        aDatePicker.Width = aLabel.Width + 2
        aDatePicker.Height = aLabel.Height + 1
        aDatePicker.BringToFront()
        aLabel.Visible = False
        ' An empty label leaves the picker showing whatever date it already held.
        If Len(aLabel.Text) > 0 Then
            aDatePicker.Text = aLabel.Text
        End If
        aDatePicker.Visible = True
        aLine.Visible = False
        aDatePicker.Focus()
        aDatePicker.Drop()
        labelControl = aLabel
        lineControl = aLine
        nControlType = ED_DATEPICKER
        gClipBoard.Control = Nothing
    End Sub

    Function HideControl(ByRef aTextBox As TextBox, ByRef bTextBox As TextBox, _
                         ByRef aCboBox As ComboBox, ByRef aDatePicker As DateTimePickerControl.DateTimePicker, _
                         ByRef oldValue As String) As Boolean

        Dim bEditDone As Boolean
        Dim bSpecialControl As Boolean
        Dim bResult As Boolean

        'Hide input control and set value - return TRUE if an edit is completed - FALSE if not
        bEditDone = False
        bSpecialControl = False
        If nControlType = ED_NONE Then
            bEditDone = True
        ElseIf nControlType = ED_TEXTBOX Then
            labelControl.Text = aTextBox.Text
            ' If the label does not hold the copied text afterwards, the box is emptied and keeps
            ' focus, and the function returns False.
            If labelControl.Text = aTextBox.Text Then 'Valid entry
                nControlType = ED_NONE
                aTextBox.Visible = False
                aTextBox.Location = New Point(-100, -100)
                ' oldValue is read after the copy here, so it receives the new text, unlike the
                ' branches below.
                oldValue = labelControl.Text
                bEditDone = True
            Else
                aTextBox.Text = ""
                aTextBox.Focus()
                bEditDone = False
            End If
        ElseIf nControlType = ED_TEXTBOX_MULTILINE Then
            nControlType = ED_NONE
            bTextBox.Visible = False
            bTextBox.Location = New Point(-100, -100)
            oldValue = labelControl.Text
            labelControl.Text = bTextBox.Text
            bEditDone = True
        ElseIf nControlType = ED_COMBOBOX Then
            nControlType = ED_NONE
            aCboBox.Visible = False
            aCboBox.Location = New Point(-100, -100)
            oldValue = labelControl.Text
            labelControl.Text = aCboBox.Text
            bEditDone = True
        ElseIf nControlType = ED_SPECIAL Then
            bSpecialControl = True
        Else
            nControlType = ED_NONE
            aDatePicker.Visible = False
            aDatePicker.Location = New Point(-100, -100)
            oldValue = labelControl.Text
            labelControl.Text = aDatePicker.Text
            bEditDone = True
        End If
        ' Before the first edit there is no label to show again.
        If bEditDone And Not labelControl Is Nothing Then
            labelControl.Visible = True
            lineControl.Visible = True
        End If
        ' Returns True when an edit finished or a special editor is open. The clipboard target is
        ' cleared either way.
        bResult = bEditDone Or bSpecialControl
        gClipBoard.Control = Nothing
        Return bResult
    End Function

    Sub PositionField(ByRef field As Control, ByVal fieldType As String, _
    ByVal fieldVerticalPosition As Integer, ByVal verticalAdder As Integer, ByVal fieldHorizontalPosition As _
    Integer, ByVal fieldLeftAdder As Integer, ByVal fieldWidthPercent As Integer)

        ' Removing the handler before adding it keeps repeated calls from attaching ForwardMouseUp
        ' to a label more than once. Removing a handler that is not attached does nothing.
        If TypeOf field Is Label Then
            RemoveHandler field.MouseUp, AddressOf ForwardMouseUp
            AddHandler field.MouseUp, AddressOf ForwardMouseUp
        End If
        ' Fields sit on 19-pixel rows: row 3 with verticalAdder 5 has Top 43. For column n, the
        ' left edge moves right by n-1 times the width left unused by fieldWidthPercent, plus n-1
        ' spacings, and the width shrinks by n-1 spacings.
        If fieldType = "d" Then
            'the dropdowns, textboxes, and appointment burst buttons
            field.Bounds = New Rectangle(FIELD_LEFT + (fieldHorizontalPosition - 1) _
            * CInt((FIELD_WIDTH * (100 - fieldWidthPercent)) / 100) + fieldLeftAdder _
                + ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING), _
                    (19 * (fieldVerticalPosition - 1)) + verticalAdder, _
                        CInt(FIELD_WIDTH * fieldWidthPercent / 100) - ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING), _
                            FIELD_HEIGHT)
        ElseIf fieldType = "n" Then 'patient name only
            field.Bounds = New Rectangle(FIELD_NAME_LEFT + fieldLeftAdder, (19 * _
            (fieldVerticalPosition - 1)) + verticalAdder, CInt(FIELD_LEFT * fieldWidthPercent / 100) - FIELD_NAME_LEFT - HORIZONTAL_SPACING, FIELD_HEIGHT)
        ElseIf fieldType = "l" Then 'the line above the dropdowns, textboxes, and appointment burst buttons
            ' The line shares the field's left edge and width but sits FIELD_HEIGHT plus
            ' LINE_SPACING below the row top, and is 1 pixel high.
            field.Left = FIELD_LEFT + (fieldHorizontalPosition - 1) * CInt((FIELD_WIDTH * (100 - fieldWidthPercent)) _
                / 100) + fieldLeftAdder + ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING)
            field.Width = CInt(FIELD_WIDTH * fieldWidthPercent / 100) - ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING)
            field.Top = 19 * (fieldVerticalPosition - 1) + FIELD_HEIGHT + LINE_SPACING + verticalAdder
            field.Height = 1
        ElseIf fieldType = "ob" Or fieldType = "ck" Then

            ' Option buttons and check boxes use the same column arithmetic from a fixed left
            ' origin of 43 instead of FIELD_LEFT. Any other fieldType leaves the control where it
            ' was.
            field.Top = 19 * (fieldVerticalPosition - 1) + verticalAdder
            field.Left = 43 + (fieldHorizontalPosition - 1) * CInt((FIELD_WIDTH * (100 - fieldWidthPercent)) _
                / 100) + fieldLeftAdder + ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING)
            field.Height = FIELD_HEIGHT
            field.Width = CInt(FIELD_WIDTH * fieldWidthPercent / 100) - ((fieldHorizontalPosition - 1) * HORIZONTAL_SPACING)
        End If

    End Sub

    ''' <summary>
    ''' On the device the tabs sit at the foot of the screen with the toolbar in the menu bar below
    ''' them; on the desktop the toolbar is docked at the foot of the form and the tabs fill the rest.
    ''' The device also raises SelectedIndexChanged when a form first selects its tab, even the tab
    ''' already selected, and Resize when it lays the shown form over the screen; here both are
    ''' raised once the form has loaded.
    ''' </summary>
    Sub DockTabsAndToolBar(ByVal tabs As TabControl, ByVal bar As ToolBar)
        ' tabs must already be on a form, since the handler is attached to that form's Load event.
        Dim form As Form = tabs.FindForm()
        bar.Dock = DockStyle.Bottom
        tabs.Alignment = TabAlignment.Bottom
        tabs.Dock = DockStyle.Fill
        AddHandler form.Load, Sub()
                                  CallProtected(tabs, "OnSelectedIndexChanged", EventArgs.Empty)
                                  CallProtected(form, "OnResize", EventArgs.Empty)
                              End Sub
    End Sub

    Private Sub CallProtected(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' GetMethod finds the inherited protected method by name. A name that matches no method
        ' returns Nothing, and the Invoke call then throws.
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>
    ''' A tap on a field's label reaches its frame's MouseUp on the device; on the desktop the label
    ''' gets it, so it is handed on to the frame, in the frame's coordinates.
    ''' </summary>
    Private Sub ForwardMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim field As Control = sender
        ' A label's Left and Top are relative to its parent, so adding them converts the point: a
        ' release at (5,3) on a label at (40,60) reaches the frame as (45,63).
        CallProtected(field.Parent, "OnMouseUp", New MouseEventArgs(e.Button, e.Clicks, e.X + field.Left, e.Y + field.Top, e.Delta))
    End Sub

    ''' <summary>
    ''' The state is kept in Text as "True" or "False" so OptionButtonSelected can read it back;
    ''' the option on and off icons show it.
    ''' </summary>
    Sub SetOptionButton(ByRef ob As PictureBox, ByVal value As Boolean)
        If value = True Then
            ob.Image = Globals.MainForm.iconList.Images.Item(ICON_INDEX_OPTION_ON)
            ob.Text = "True"
        Else
            ob.Image = Globals.MainForm.iconList.Images.Item(ICON_INDEX_OPTION_OFF)
            ob.Text = "False"
        End If
    End Sub

    Function OptionButtonSelected(ByRef ob As PictureBox) As Boolean
        ' CBool accepts only text it can convert, so a PictureBox whose Text was never set by
        ' SetOptionButton makes this throw.
        OptionButtonSelected = CBool(ob.Text)
    End Function

    ''' <summary>
    ''' Clears the list first, so calling it again replaces the times instead of adding to them.
    ''' </summary>
    Function PopulateCboWithTimes(ByRef cbo As ComboBox, ByVal bStartWithNow As Boolean)
        Dim i As Integer
        Dim x As Date

        cbo.Items.Clear()
        ' The date only anchors the times. Starting at midnight, or at the current hour when
        ' bStartWithNow is set, 48 half-hour steps cover a full day and wrap past midnight: at
        ' 14:20 the list runs from 14:00 to 13:30.
        x = #1/1/2002#

        If bStartWithNow = True Then
            x = x.AddHours(Date.Now.Hour)
        End If

        For i = 0 To 47
            cbo.Items.Add(x.ToShortTimeString())
            x = x.AddMinutes(30)
        Next
    End Function

    Public Function TruncateStringWithEllipsis(ByRef str As String, _
        ByRef lbl As Label, ByRef g As Graphics) As String

        TruncateStringWithEllipsis = str
        ' Four pixels of the label width are kept as margin. When the text is too wide, three
        ' characters are dropped at once to make room for the ellipsis, then one at a time until
        ' the text plus "..." fits or nothing is left. The ellipsis is appended even to an empty
        ' result.
        Dim iWidth As Integer = g.MeasureString(str, lbl.Font).Width

        If iWidth > lbl.Width - 4 Then
            TruncateStringWithEllipsis = TruncateStringWithEllipsis.Remove( _
                TruncateStringWithEllipsis.Length - 3, 3)
            iWidth = g.MeasureString(TruncateStringWithEllipsis + "...", _
                lbl.Font).Width
            While (iWidth > lbl.Width - 4) And TruncateStringWithEllipsis.Length > 0
                TruncateStringWithEllipsis = TruncateStringWithEllipsis.Remove( _
                    TruncateStringWithEllipsis.Length - 1, 1)
                iWidth = g.MeasureString(TruncateStringWithEllipsis + "...", _
                    lbl.Font).Width

            End While

            TruncateStringWithEllipsis += "..."
        End If

    End Function
End Module
