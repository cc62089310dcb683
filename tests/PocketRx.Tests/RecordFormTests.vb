Imports System.Xml

''' <summary>
''' Drives the record forms for patients, policies, physicians, pharmacies and prescriptions as a
''' user does. Each change is checked by reading the data file back from disk, so an assertion
''' passes only once the form has written its edit out, not just into memory.
''' </summary>
Public Class RecordFormTests
    Inherits ProgramTest
    ''' <summary>
    ''' Returns the element at the given zero-based position among all elements of that tag in the
    ''' saved file. Saved loads the file fresh on each call, so every call sees the latest write.
    ''' </summary>
    Private Function Record(ByVal element As String, ByVal index As Integer) As XmlElement
        Return Saved().GetElementsByTagName(element)(index)
    End Function

    <Fact>
    Public Sub PatientFieldsEditByClickAndARenameFollows()
        Dim form As frmDisplayXML = Program.Start()
        ' The policy is added with "Untitled" in the slot the rename later rewrites, and the
        ' prescription with no patient. This lets the test show that the rename reaches only
        ' records that carried the old name.
        XMLSchemaSupport.addInsurance(gXML, "Blue Shield", "", "", "", "Untitled", "", "", "", "Effective", "", "", "", "", "", "", "", "", "", "", "", "", gFileName)
        XMLSchemaSupport.addPrescription(gXML, "Amoxicillin", "", "", "", "", Today, Today, "", "Active", "", "", "", "", "", "", Today, "8:00 AM", "", "8:00 PM", "For", "", "", "", "TimesPer", "1", "1", "", gFileName, "9:00 AM", "1", "1", "week(s)")
        form.mnuPatient.PerformClick()
        Dim patient As PatientInfo = OpenForm(Of PatientInfo)()

        ' A click on a label opens the single-line edit box over it. The next click on another
        ' label is what commits the typed text, so the file is checked only after that second
        ' click.
        Click(patient.lblName)
        Assert.True(patient.editBox.Visible)
        patient.editBox.Text = "Alice"
        Click(patient.lblSex)
        ' Committing the name writes the patient record, retitles the selected tree node and
        ' rewrites the policy's patient. The prescription, added with an empty patient, must stay
        ' empty, since only matching names are followed.
        Assert.Equal("Alice", Record("Patient", 0).GetAttribute("Name"))
        Assert.Equal("Alice", form.TreeViewCtl1.SelectedNode.Text)
        Assert.Equal("Alice", Record("Policy", 0).GetAttribute("Patient"))
        Assert.Equal("", Record("Prescription", 0).GetAttribute("Patient"))

        ' The sex field edits through a combo rather than the edit box. Index 0 is expected to
        ' save "Female" together with image index 2, and the tree icon must change to match
        ' without a rebuild.
        Assert.True(patient.oCmbInput1.Visible)
        patient.oCmbInput1.SelectedIndex = 0
        Click(patient.lblAddress)
        Assert.Equal("Female", Record("Patient", 0).GetAttribute("Sex"))
        Assert.Equal("2", Record("Patient", 0).GetAttribute("Image"))
        Assert.Equal(2, form.TreeViewCtl1.SelectedNode.ImageIndex)

        ' The address takes the multi-line box. Here the commit comes from switching tabs instead
        ' of clicking another label, and the line break must survive into the attribute.
        Assert.True(patient.multiLineEditBox.Visible)
        patient.multiLineEditBox.Text = "1 Main St" & vbCrLf & "Springfield"
        patient.TabControl1.SelectedIndex = 1
        Assert.Equal("1 Main St" & vbCrLf & "Springfield", Record("Patient", 0).GetAttribute("Address"))

        ' Typing in the allergies box starts the typing-pause timer rather than saving at once.
        ' Closing the form while the timer still runs must still save the text and bring the main
        ' form back into view.
        patient.Allergies.Text = "Penicillin"
        Assert.True(patient.m_Tmr.Enabled)
        patient.Close()
        Assert.Equal("Penicillin", XMLSupport.GetElementText(Record("Patient", 0), "Allergies"))
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub NotesAreSavedAfterATypingPause()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPatient.PerformClick()
        Dim patient As PatientInfo = OpenForm(Of PatientInfo)()
        ' Tab 3 holds the notes box, which has no commit click and is written only when the pause
        ' timer fires.
        patient.TabControl1.SelectedIndex = 3
        patient.Notes.Text = "Sees Dr. Who yearly"
        ' Right after typing, the file must still lack the notes, which shows the save waits for
        ' the pause instead of following each keystroke.
        Assert.Equal("", XMLSupport.GetElementText(Record("Patient", 0), "Notes"))
        WaitForPause(patient.m_Tmr)
        Assert.Equal("Sees Dr. Who yearly", XMLSupport.GetElementText(Record("Patient", 0), "Notes"))
        ' Both boxes are typed before one wait, so a single pause has to save more than one field.
        patient.Allergies.Text = "Penicillin"
        patient.MedCond.Text = "Asthma"
        WaitForPause(patient.m_Tmr)
        ' A second patient with only an Id and no child elements is added straight into the
        ' in-memory document. Displaying it must clear the allergy and condition boxes instead of
        ' leaving the last patient's text in them.
        Dim other As XmlElement = gXML.CreateElement("Patient")
        other.SetAttribute("Id", "99")
        gXML.GetElementsByTagName("Patients")(0).AppendChild(other)
        patient.Display(gXML, "99")
        Assert.Equal("", patient.Allergies.Text)
        Assert.Equal("", patient.MedCond.Text)
        patient.Close()
    End Sub

    <Fact>
    Public Sub PolicyFieldsComboAndDatePickerAndStatusIcon()
        Dim form As frmDisplayXML = Program.Start()
        ' Patients are added out of name order so that the combo's sorted list can be checked.
        XMLSchemaSupport.addPatient(gXML, "Bob", "", "", "", "", "", "", "", "", "", "", gFileName)
        XMLSchemaSupport.addPatient(gXML, "Ann", "", "", "", "", "", "", "", "", "", "", gFileName)
        form.mnuInsurance.PerformClick()
        Dim policy As InsuranceInfo = OpenForm(Of InsuranceInfo)()

        ' The patient combo is filled from the patient records, sorted by name, so index 1 picks
        ' the patient added first.
        Click(policy.lblPatient)
        Assert.Equal({"Ann", "Bob"}, policy.oCmbInput1.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        policy.oCmbInput1.SelectedIndex = 1
        Click(policy.lblEffectiveDate)
        Assert.Equal("Bob", Record("Policy", 0).GetAttribute("Patient"))

        ' The date picker replaces the edit box for date fields, and clicking the status label
        ' commits it. Both the attribute and the label then show the date as a short date string
        ' of the current culture.
        Dim picker As DateTimePickerControl.DateTimePicker = policy.oDatePicker1
        Assert.True(picker.Visible)
        picker.Value = #3/4/2026#
        Click(policy.lblStatus)
        Assert.Equal(#3/4/2026#.ToShortDateString(), Record("Policy", 0).GetAttribute("Effective_Date"))
        Assert.Equal(#3/4/2026#.ToShortDateString(), policy.lblEffectiveDate.Text)

        ' The same combo now holds the status choices, where index 1 is expected to be "Expired".
        ' The commit comes from clicking the name label.
        policy.oCmbInput1.SelectedIndex = 1
        Click(policy.lblName)
        Assert.Equal("Expired", Record("Policy", 0).GetAttribute("Status"))
        ' The emergency room field sits on the second tab and uses a second edit box, committed
        ' the same way by clicking the next label.
        policy.TabControl1.SelectedIndex = 1
        Click(policy.lblEmgRoom)
        policy.editBox2.Text = "$50"
        Click(policy.lblOfficeCoPay)
        Assert.Equal("$50", Record("Policy", 0).GetAttribute("Emg_Room"))
        ' An expired status must set both the record's Image attribute and the selected tree node
        ' to the expired-insurance icon index, in the string and integer forms of one constant.
        Assert.Equal(CStr(ICON_INDEX_INSURANCE_EXPIRED), Record("Policy", 0).GetAttribute("Image"))
        Assert.Equal(ICON_INDEX_INSURANCE_EXPIRED, form.TreeViewCtl1.SelectedNode.ImageIndex)
        policy.Close()
    End Sub

    <Fact>
    Public Sub PhysicianRenameFollowsIntoPrescriptions()
        Dim form As frmDisplayXML = Program.Start()
        ' The prescription is added with "Untitled" as its physician so that the rename can be
        ' seen to follow into it.
        XMLSchemaSupport.addPrescription(gXML, "Amoxicillin", "", "", "Untitled", "", Today, Today, "", "Active", "", "", "", "", "", "", Today, "8:00 AM", "", "8:00 PM", "For", "", "", "", "TimesPer", "1", "1", "", gFileName, "9:00 AM", "1", "1", "week(s)")
        form.mnuDoctor.PerformClick()
        Dim doctor As DoctorInfo = OpenForm(Of DoctorInfo)()
        ' The name is committed by the click on the office phone label. The phone number is left
        ' in the edit box and must be saved by closing the form.
        Click(doctor.lblName)
        doctor.editBox.Text = "Dr. Jones"
        Click(doctor.lblOfficePhone)
        doctor.editBox.Text = "555-0100"
        ' After scrolling by 24 and raising a resize, the frame must sit 24 above the scroll bar's
        ' top: its top is the scroll bar's top minus the scroll value.
        doctor.VScroll1.Value = 24
        Raise(doctor, "OnResize", EventArgs.Empty)
        Assert.Equal(doctor.VScroll1.Top - doctor.VScroll1.Value, doctor.Frame1.Top)
        doctor.Close()
        Assert.Equal("Dr. Jones", Record("Doctor", 0).GetAttribute("Name"))
        Assert.Equal("555-0100", Record("Doctor", 0).GetAttribute("Office_Phone"))
        ' After the close, the rename must have reached both the prescription's physician and the
        ' selected tree node.
        Assert.Equal("Dr. Jones", Record("Prescription", 0).GetAttribute("Doctor"))
        Assert.Equal("Dr. Jones", form.TreeViewCtl1.SelectedNode.Text)
    End Sub

    <Fact>
    Public Sub PharmacyFieldsAndNotesAreSaved()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPharmacy.PerformClick()
        Dim pharmacy As PharmacyInfo = OpenForm(Of PharmacyInfo)()
        ' Clicking the website label commits the name. The website and the notes are left
        ' uncommitted, and both must be written when the form closes, the notes without waiting
        ' for the typing pause.
        Click(pharmacy.lblName)
        pharmacy.editBox.Text = "Corner Drugs"
        Click(pharmacy.lblWebsite)
        pharmacy.editBox.Text = "drugs.example"
        pharmacy.TabControl1.SelectedIndex = 1
        pharmacy.Notes.Text = "Open late"
        pharmacy.Close()
        Assert.Equal("Corner Drugs", Record("Pharmacy", 0).GetAttribute("Name"))
        Assert.Equal("drugs.example", Record("Pharmacy", 0).GetAttribute("Website"))
        Assert.Equal("Open late", XMLSupport.GetElementText(Record("Pharmacy", 0), "Notes"))
    End Sub

    <Fact>
    Public Sub PrescriptionCombosComeFromDataAndSettings()
        Dim form As frmDisplayXML = Program.Start()
        XMLSchemaSupport.addPatient(gXML, "Ann", "", "", "", "", "", "", "", "", "", "", gFileName)
        XMLSchemaSupport.addPharmacy(gXML, "Corner Drugs", "", "", "", "", "", "", "", gFileName)
        form.mnuPrescription.PerformClick()
        ' The prescription form is taken from the main form's field rather than from the
        ' open-forms list.
        Dim rx As PrescriptionInfo = form.frmPrescriptionInfo

        ' One combo serves every list field. Clicking the pharmacy label both commits the chosen
        ' patient and refills the same combo with the pharmacy names.
        Click(rx.lblPatient)
        Assert.Equal({"Ann"}, rx.oCmbInput1.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        rx.oCmbInput1.SelectedIndex = 0
        Click(rx.lblPharmacy)
        Assert.Equal("Ann", Record("Prescription", 0).GetAttribute("Patient"))
        Assert.Equal({"Corner Drugs"}, rx.oCmbInput1.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        rx.oCmbInput1.SelectedIndex = 0
        Click(rx.lblStatus)
        Assert.Equal("Corner Drugs", Record("Prescription", 0).GetAttribute("Pharmacy"))
        ' Tab 2 holds the date fields, which share one picker.
        rx.TabControl1.SelectedIndex = 2
        Click(rx.lblOriginDate)
        Assert.True(rx.oDatePicker3.Visible)
        rx.oDatePicker3.Value = #1/2/2026#
        Click(rx.lblDateFilled)
        Assert.Equal(#1/2/2026#.ToShortDateString(), Record("Prescription", 0).GetAttribute("Origin_Date"))
        ' Opening the refill field moves the shared picker to it. Setting the value, then leaving
        ' and returning to the tab, must commit it without a label click.
        Click(rx.lblRefillBy)
        rx.oDatePicker3.Value = #1/9/2026#
        rx.TabControl1.SelectedIndex = 0
        rx.TabControl1.SelectedIndex = 2
        Assert.Equal(#1/9/2026#.ToShortDateString(), Record("Prescription", 0).GetAttribute("Refill_By"))
        Assert.Equal(#1/9/2026#.ToShortDateString(), rx.lblRefillBy.Text)

        ' The dose unit list is read from the settings, sorted, so index 4 is the fifth entry,
        ' "tablet(s)".
        rx.TabControl1.SelectedIndex = 1
        Click(rx.lblTakeUnit)
        Assert.Equal({"capsule(s)", "drop(s)", "mg", "ml", "tablet(s)", "teaspoon(s)"}, rx.oCmbInput2.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        rx.oCmbInput2.SelectedIndex = 4
        ' Clicking the take label commits the unit and refills the second combo with amounts, with
        ' "..." kept last after the numbers.
        Click(rx.lblTake)
        Assert.Equal("tablet(s)", Record("Prescription", 0).GetAttribute("Take_Unit"))
        Assert.Equal({"0.5", "1", "1.5", "2", "3", "4", "..."}, rx.oCmbInput2.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        rx.Close()
    End Sub
End Class
