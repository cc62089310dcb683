Imports System.IO
Imports System.Xml

''' <summary>
''' Checks the main form after a start: the tree of categories and records, the trial and
''' registration state kept in the registry file, and the help command.
''' </summary>
Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub FirstStartShowsTreeAndTrial()
        Dim form As frmDisplayXML = Program.Start()
        Dim root As TreeNode = form.TreeViewCtl1.Nodes(0)
        Assert.Equal("My Family Medical File", root.Text)
        Assert.Equal({"Patients", "Insurance", "Prescriptions", "Physicians", "Pharmacies"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.True(form.lblTrialInfo.Visible)
        Assert.True(form.ImageCtl1.Visible)
        ' A first start, with the registry file deleted, begins a trial with 14 days left. It
        ' shows the trial label and image instead of the registration form.
        Assert.Equal("Trial Version:  14 days remaining", form.lblTrialInfo.Text)
        Assert.Equal({"New", "Edit", "Tools"}, form.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
        Assert.False(form.frmRegistration.Visible)
    End Sub

    <Fact>
    Public Sub RecordsAreSortedWithoutRegardToCase()
        Dim form As frmDisplayXML = Program.Start()
        ' The names differ only in case and one repeats, and DisplayXML rebuilds the tree so the
        ' sort can be seen.
        For Each name As String In {"carl", "Bob", "alice", "Bob"}
            XMLSchemaSupport.addPatient(gXML, name, "", "", "", "", "", "", "", "", "", "", gFileName)
        Next
        form.DisplayXML(gXML)
        Dim patients As TreeNodeCollection = Category("Patients").Nodes
        ' The sort ignores case and keeps duplicates. The tags are the Ids in order of adding, and
        ' the two equal names keep that order, 2 before 4.
        Assert.Equal({"alice", "Bob", "Bob", "carl"}, patients.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal({"3", "2", "4", "1"}, patients.Cast(Of TreeNode).Select(Function(n) CStr(n.Tag)).ToArray())
    End Sub

    <Fact>
    Public Sub TheTrialIsReadBackAndATamperedTrialHasExpired()
        Program.Start()
        Dim isTrial, isExpired, licenseError As Boolean, expires As Date
        LicenseSupport.CheckLicense(isTrial, isExpired, licenseError, expires)
        Assert.True(isTrial)
        Assert.False(licenseError)

        ' Removing this key from the saved registry file must make the next check report the trial
        ' as expired.
        Dim registry As New XmlDocument
        registry.Load(Path.Combine(Folder, "registry.xml"))
        Dim key As XmlNode = registry.SelectSingleNode("//Key[contains(@Path, '{708B0ECA-266F-4aec-962B-B337FEC2FC3B}')]")
        key.ParentNode.RemoveChild(key)
        registry.Save(Path.Combine(Folder, "registry.xml"))
        LicenseSupport.CheckLicense(isTrial, isExpired, licenseError, expires)
        Assert.True(isTrial)
        Assert.True(isExpired)

        ' A later start that keeps the registry file hides the main form and opens the
        ' registration form with the trial-ended text.
        Dim form As frmDisplayXML = Program.Start(firstStart:=False)
        Assert.False(form.Visible)
        Assert.True(form.frmRegistration.Visible)
        Assert.Equal("The trial has ended! To purchase, please visit", form.frmRegistration.Label5.Text)
    End Sub

    <Fact>
    Public Sub RegistrationRefusesABadEmailOrKey()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuRegistration.PerformClick()
        Dim registration As Registration = form.frmRegistration
        Assert.True(registration.pnlPleaseRegister.Visible)
        ' Each pair is an email and the text put in all four key boxes. The four tries are an
        ' email without an at sign, a key of ZZZZ, a well-formed key that does not match, and a
        ' three-character key.
        Dim tries(,) As String = {{"bob", "1A2B"}, {"bob@example.com", "ZZZZ"}, {"bob@example.com", "1A2B"}, {"bob@example.com", "1A2"}}
        For i As Integer = 0 To 3
            registration.editEmail.Text = tries(i, 0)
            For Each box As TextBox In {registration.key1, registration.key2, registration.key3, registration.key4}
                box.Text = tries(i, 1)
            Next
            ' The answer is set up before each click, since each refusal shows a modal message
            ' box.
            Program.Answer(DialogResult.OK)
            registration.cmdContinue.PerformClick()
        Next
        Assert.Equal(4, Messages.Count)
        Assert.All(Messages, Sub(m) Assert.StartsWith("The Key or Email you have entered is invalid.", m))
        ' After the refusals the program stays in trial, and no owner email is written to the
        ' settings file.
        Assert.True(LicenseSupport.gIsTrial)
        Assert.Null(XMLSupport.GetNodeByTag(Saved("settings.prx"), "Settings").Attributes("Owner_Email"))
        registration.Close()
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub HelpOpensTheViewerAtTheContents()
        Dim form As frmDisplayXML = Program.Start()
        form.mnuHelp.PerformClick()
        ' The help viewer starts as a separate process, so the process list is polled for up to 10
        ' seconds until one shows the viewer in its command line.
        Dim viewer As Process = Nothing
        Dim until As Date = Now.AddSeconds(10)
        While viewer Is Nothing And Now < until
            viewer = Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p).Contains("peghelp.exe"))
        End While
        Assert.NotNull(viewer)
        Assert.Contains("file:pocketrx.htm#Main_Contents", CommandLine(viewer))
        ' The viewer is killed so it does not outlive the test, and the help page must carry the
        ' anchor the command line points at.
        viewer.Kill()
        Assert.Contains("id=""Main_Contents""", File.ReadAllText(Path.Combine(Folder, "pocketrx.htm")))
    End Sub

    ''' <summary>
    ''' Reads a process's command line from the proc file system. A process whose file is missing or
    ''' gives an I/O error yields an empty string.
    ''' </summary>
    Private Function CommandLine(ByVal p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline")
        Catch ex As IOException
            Return ""
        End Try
    End Function
End Class
