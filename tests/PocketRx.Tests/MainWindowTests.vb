Imports System.Xml

''' <summary>
''' Works the main window, frmDisplayXML, through its menus and context menu, and checks the saved
''' data file, settings.prx, the tree and which forms are shown. Program.Answer is called before an
''' action that asks a question, and Messages holds the texts asked, as the asserts read them.
''' </summary>
Public Class MainWindowTests
    Inherits ProgramTest
    <Fact>
    Public Sub NewMenuWritesRecordAndOpensItsForm()
        Dim form As frmDisplayXML = Program.Start()
        Dim items() As MenuItem = {form.mnuPatient, form.mnuInsurance, form.mnuDoctor, form.mnuPharmacy, form.mnuPrescription}
        Dim elements() As String = {"Patient", "Policy", "Doctor", "Pharmacy", "Prescription"}
        Dim forms() As Type = {GetType(PatientInfo), GetType(InsuranceInfo), GetType(DoctorInfo), GetType(PharmacyInfo), GetType(PrescriptionInfo)}
        ' Each New item writes its record at once: the shared counter gives Ids 1 to 5 in turn,
        ' and the new tree node is selected with that Id as its Tag and "Untitled" as its text.
        For i As Integer = 0 To 4
            items(i).PerformClick()
            ' DoEvents lets queued window messages run, so the form opened by the click is shown
            ' before it is looked up.
            Application.DoEvents()
            Dim record As XmlNode = Saved().GetElementsByTagName(elements(i))(0)
            Assert.Equal(CStr(i + 1), record.Attributes("Id").Value)
            Assert.Equal(CStr(i + 1), form.TreeViewCtl1.SelectedNode.Tag)
            Assert.Equal("Untitled", form.TreeViewCtl1.SelectedNode.Text)
            ' Last picks the newest open form of the expected type; the main window is hidden
            ' while that form is open and is shown again once it closes.
            Dim opened As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType() Is forms(i))
            Assert.True(opened.Visible)
            Assert.False(form.Visible)
            opened.Close()
            Application.DoEvents()
            Assert.True(form.Visible)
        Next
        Assert.Equal("5", Saved().DocumentElement.GetAttribute("Count"))
    End Sub

    <Fact>
    Public Sub ContextMenuNewAddsToTheSelectedCategory()
        Dim form As frmDisplayXML = Program.Start()
        ' With the Pharmacies category selected, the context menu's New adds the pharmacy under
        ' that category.
        form.TreeViewCtl1.SelectedNode = Category("Pharmacies")
        form.mnuContextNew.PerformClick()
        Application.DoEvents()
        Assert.Same(Category("Pharmacies"), form.TreeViewCtl1.SelectedNode.Parent)
        Assert.Equal(1, Saved().GetElementsByTagName("Pharmacy").Count)
        ' Closes the pharmacy form that the command opened.
        OpenForm(Of PharmacyInfo)().Close()
    End Sub

    <Fact>
    Public Sub RightClickSelectsTheNodeAndNamesTheItems()
        Dim form As frmDisplayXML = Program.Start()
        XMLSchemaSupport.addDoctor(gXML, "Dr. Strangelove", "", "", "", "", "", "", gFileName)
        form.DisplayXML(gXML)
        Application.DoEvents()
        Dim node As TreeNode = Category("Physicians").Nodes(0)
        node.EnsureVisible()
        ' The cursor is put over the node's left end, half-way down, while the selection moves to
        ' the root, so the popup has to select the node under the cursor rather than keep the
        ' current one.
        Cursor.Position = form.TreeViewCtl1.PointToScreen(New Point(node.Bounds.Left + 5, node.Bounds.Top + node.Bounds.Height \ 2))
        form.TreeViewCtl1.SelectedNode = form.TreeViewCtl1.Nodes(0)
        Raise(form, "ContextMenu1_Popup", form.ContextMenu1, EventArgs.Empty)
        Assert.Same(node, form.TreeViewCtl1.SelectedNode)
        ' Item texts cut the name to its first 10 characters, "Dr. Strang", plus "..."; New is
        ' named after the category, Physician.
        Assert.Equal({"Edit Dr. Strang...", "Delete Dr. Strang...", "Duplicate Dr. Strang...", "New Physician"}, form.ContextMenu1.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
        Assert.True(form.ContextMenu1.MenuItems.Cast(Of MenuItem).All(Function(m) m.Enabled))

        ' At a point 5 pixels above the tree's bottom edge, the popup leaves the doctor node
        ' selected.
        Cursor.Position = form.TreeViewCtl1.PointToScreen(New Point(node.Bounds.Left + 5, form.TreeViewCtl1.Height - 5))
        Raise(form, "ContextMenu1_Popup", form.ContextMenu1, EventArgs.Empty)
        Assert.Same(node, form.TreeViewCtl1.SelectedNode)
    End Sub

    <Fact>
    Public Sub DeleteAsksAsTheSettingsSayAndRemovesTheRecord()
        Dim form As frmDisplayXML = Program.Start()
        XMLSchemaSupport.addPatient(gXML, "Ann", "", "", "", "", "", "", "", "", "", "", gFileName)
        XMLSchemaSupport.addPatient(gXML, "Ben", "", "", "", "", "", "", "", "", "", "", gFileName)
        form.DisplayXML(gXML)
        form.TreeViewCtl1.SelectedNode = Category("Patients").Nodes(0)
        ' The answer is set before the click; No keeps both patients, and the prompt names both
        ' the type and the record.
        Program.Answer(DialogResult.No)
        form.mnuDelete.PerformClick()
        Assert.Equal("Are you sure you want to permanently delete the Patient 'Ann'?", Messages.Single())
        Assert.Equal(2, Saved().GetElementsByTagName("Patient").Count)

        Program.Answer(DialogResult.Yes)
        form.mnuDelete.PerformClick()
        Assert.Equal({"Ben"}, Saved().GetElementsByTagName("Patient").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("Name")).ToArray())
        Assert.Equal({"Ben"}, Category("Patients").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())

        ' With the Delete_Item warning set to 0, the context menu's Delete removes Ben without
        ' asking, so the message count stays at 2.
        AppSupport.SavePromptWarnSetting("Delete_Item", 0)
        form.TreeViewCtl1.SelectedNode = Category("Patients").Nodes(0)
        form.mnuContextDelete.PerformClick()
        Assert.Equal(0, Saved().GetElementsByTagName("Patient").Count)
        Assert.Equal(2, Messages.Count)
    End Sub

    <Fact>
    Public Sub DuplicateCopiesWithNewIdAndNoReminders()
        Dim form As frmDisplayXML = Program.Start()
        ' After it is added, the prescription is given the appointment Oids "7,8" and Image "10",
        ' so the copy can be checked against both.
        XMLSchemaSupport.addPrescription(gXML, "Amoxicillin", "", "", "", "Ann", Today, Today, "", "Active", "", "1", "tablet(s)", "", "", "", Today, "8:00 AM", "", "8:00 PM", "For", "", "", "", "TimesPer", "1", "1", "", gFileName, "9:00 AM", "1", "1", "week(s)")
        XMLSupport.SaveElement(gXML, gXML.GetElementsByTagName("Prescription")(0), "Oid_List", "7,8", gFileName)
        XMLSupport.SaveAttribute(gXML, gXML.GetElementsByTagName("Prescription")(0), "Image", "10", gFileName)
        form.DisplayXML(gXML)
        form.TreeViewCtl1.SelectedNode = Category("Prescriptions").Nodes(0)
        form.mnuDuplicate.PerformClick()
        ' The copy is prefixed "Copy of ", takes the next Id, 2, keeps the patient and drops the
        ' Oid list; its Image is whatever index its new tree node has, not the 10 that was set.
        Dim copy As XmlElement = Saved().GetElementsByTagName("Prescription")(1)
        Assert.Equal("Copy of Amoxicillin", copy.GetAttribute("Name"))
        Assert.Equal("2", copy.GetAttribute("Id"))
        Assert.Equal("Ann", copy.GetAttribute("Patient"))
        Assert.Equal("", XMLSupport.GetElementText(copy, "Oid_List"))
        Assert.Equal("2", form.TreeViewCtl1.SelectedNode.Tag)
        Assert.Equal(CStr(form.TreeViewCtl1.SelectedNode.ImageIndex), copy.GetAttribute("Image"))
    End Sub

    <Fact>
    Public Sub OptionsAreShownAndSavedAndTheMainWindowFollows()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuOptions.PerformClick()
        Dim options As appOptions = OpenForm(Of appOptions)()
        Assert.True(options.ckShowLogo.Checked)
        Assert.Equal("My Family Medical File", options.lblRootText.Text)
        ' Raising OnClick toggles each checkbox, so both the logo and the Delete_Take_Reminder
        ' prompt go off and are saved as "0".
        Raise(options.ckShowLogo, "OnClick", EventArgs.Empty)
        Raise(options.ckDeletePOOMPrompt, "OnClick", EventArgs.Empty)
        options.lblRootText.Text = "The Smiths"
        ' The root text is passed through its Validated handler after the new text is set.
        Raise(options, "lblRootText_Validated", options.lblRootText, EventArgs.Empty)
        options.Close()
        Application.DoEvents()
        ' Once the options form has closed, settings.prx holds all three changes, and the main
        ' window shows the new root text, hides its logo and is visible again.
        Dim settings As XmlDocument = Saved("settings.prx")
        Assert.Equal("0", XMLSupport.GetNodeByTagAttribValue(settings, "Setting", "Name", "Logo").Attributes("Show").Value)
        Assert.Equal("0", XMLSupport.GetNodeByTagAttribValue(settings, "Prompt", "Name", "Delete_Take_Reminder").Attributes("Warn").Value)
        Assert.Equal("The Smiths", XMLSupport.GetNodeByTagAttribValue(settings, "Setting", "Name", "RootText").Attributes("Text").Value)
        Assert.Equal("The Smiths", form.TreeViewCtl1.Nodes(0).Text)
        Assert.False(form.ImageCtl1.Visible)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub ListsAddAndDeleteEntriesThatThePolicyFormOffers()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuPolicyTypes.PerformClick()
        Dim list As appAddDelList = OpenForm(Of appAddDelList)()
        list.editBox.Text = "Long-term Care"
        list.cmdAdd.PerformClick()
        ' Deleting the first entry and adding Long-term Care leaves Medical, Prescription and
        ' Vision in file order, with the new entry last.
        list.TreeViewCtl1.SelectedNode = list.TreeViewCtl1.Nodes(0)
        list.cmdDelete.PerformClick()
        list.Close()
        Dim types = Saved("settings.prx").GetElementsByTagName("Policy_Type").Cast(Of XmlElement).Select(Function(t) t.GetAttribute("Name")).ToArray()
        Assert.Equal({"Medical", "Prescription", "Vision", "Long-term Care"}, types)

        form.mnuInsurance.PerformClick()
        Dim policy As InsuranceInfo = OpenForm(Of InsuranceInfo)()
        Click(policy.lblPolicyType)
        ' The policy form offers the same entries, sorted alphabetically.
        Assert.Equal({"Long-term Care", "Medical", "Prescription", "Vision"}, policy.oCmbInput1.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        policy.Close()

        form.mnuPolicyTypes.PerformClick()
        list = OpenForm(Of appAddDelList)()
        For Each entry As TreeNode In list.TreeViewCtl1.Nodes.Cast(Of TreeNode).ToArray()
            list.TreeViewCtl1.SelectedNode = entry
            list.cmdDelete.PerformClick()
        Next
        ' One more Delete with the list already empty must not throw, and the file is left with no
        ' Policy_Type.
        list.cmdDelete.PerformClick()
        Assert.Equal(0, Saved("settings.prx").GetElementsByTagName("Policy_Type").Count)
        list.Close()

        ' Pointing the settings at a folder that doesn't exist makes the add fail: one message,
        ' answered OK, no new entry, and the typed text kept in the box.
        gAppSettingsFileName = IO.Path.Combine(Folder, "missing", "settings.prx")
        form.mnuPolicyTypes.PerformClick()
        list = OpenForm(Of appAddDelList)()
        list.editBox.Text = "Dental"
        Program.Answer(DialogResult.OK)
        list.cmdAdd.PerformClick()
        Assert.Equal(1, Messages.Count)
        Assert.Equal(0, list.TreeViewCtl1.Nodes.Count)
        Assert.Equal("Dental", list.editBox.Text)
    End Sub
End Class
