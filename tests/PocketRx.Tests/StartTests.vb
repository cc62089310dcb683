Public Class StartTests
    Inherits ProgramTest
    <Fact>
    Public Sub FirstStartShowsTreeAndTrial()
        Dim form As frmDisplayXML = Program.Start()
        Dim root As TreeNode = form.TreeViewCtl1.Nodes(0)
        Assert.Equal("My Family Medical File", root.Text)
        Assert.Equal({"Patients", "Insurance", "Prescriptions", "Physicians", "Pharmacies"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.True(form.lblTrialInfo.Visible)
        Assert.Equal("Trial Version:  14 days remaining", form.lblTrialInfo.Text)
        Assert.Equal({"New", "Edit", "Tools"}, form.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
    End Sub
End Class
