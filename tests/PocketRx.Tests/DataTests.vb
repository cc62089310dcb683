Imports System.Xml

''' <summary>
''' Calls the data helpers of XMLSchemaSupport, XMLSupport, AppSupport and LicenseSupport directly
''' on gXML and gAppSettingsXML, and checks both the document in memory and the file saved from it.
''' </summary>
Public Class DataTests
    Inherits ProgramTest

    <Fact>
    Public Sub RecordsShareOneIdCounter()
        Program.Start()
        ' addPatient returns a Long and the other adders an Integer, but all three draw on one
        ' counter: 1, 2, 3 across Patient, Doctor and Pharmacy, leaving the root's Count at 3.
        Assert.Equal(1L, XMLSchemaSupport.addPatient(gXML, "Ann", "", "", "", "", "", "", "", "", "", "Female", gFileName))
        Assert.Equal(2, XMLSchemaSupport.addDoctor(gXML, "Dr. Who", "", "", "", "", "", "", gFileName))
        Assert.Equal(3, XMLSchemaSupport.addPharmacy(gXML, "Corner Drugs", "", "", "", "", "", "", "", gFileName))
        ' The patient added with "Female" is saved with Image "2".
        Assert.Equal("2", CType(saved.GetElementsByTagName("Patient").Item(0), XmlElement).GetAttribute("Image"))
        Assert.Equal("3", saved.DocumentElement.GetAttribute("Count"))
        Assert.Equal("2", CType(saved.GetElementsByTagName("Patient")(0), XmlElement).GetAttribute("Image"))
        ' A child element that was never written reads back as an empty string.
        Assert.Equal("", XMLSupport.GetElementText(saved.GetElementsByTagName("Doctor")(0), "Notes"))
    End Sub

    <Fact>
    Public Sub LookupsRenamesAndDeletesWithTheirMisses()
        Program.Start()
        XMLSchemaSupport.addPatient(gXML, "Ann", "", "", "", "", "", "", "", "", "", "", gFileName)
        XMLSchemaSupport.addPatient(gXML, "Bob", "", "", "", "", "", "", "", "", "", "", gFileName)
        ' Bob's Name attribute is removed in memory only, so getListOfNames must skip a record
        ' without it: 2 names, Ann and Cy.
        gXML.GetElementsByTagName("Patient")(1).Attributes.RemoveNamedItem("Name")
        XMLSchemaSupport.addPatient(gXML, "Cy", "", "", "", "", "", "", "", "", "", "", gFileName)

        Dim names() As String = Nothing
        Assert.Equal(2, XMLSupport.getListOfNames(gXML, "Patient", "Name", names))
        Assert.Equal({"Ann", "Cy"}, names)
        Assert.Null(XMLSupport.GetNodeByTagAttribValue(gXML, "Patient", "Id", "9"))
        Assert.Null(XMLSupport.GetNodeByTag(gXML, "Nurse"))

        ' Renaming Cy, the third patient with Id 3, is expected to return 2.
        Assert.Equal(2, XMLSupport.UpdateNameValue(gXML, gFileName, "Patient", "Name", "Cy", "Cyrus"))
        XMLSupport.DeleteElement(gXML, gFileName, "Patient", "Id", "1")
        ' Deleting an Id that no patient has leaves the file as it was and throws nothing.
        XMLSupport.DeleteElement(gXML, gFileName, "Patient", "Id", "9")
        Assert.Equal({"2", "3"}, Saved().GetElementsByTagName("Patient").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("Id")).ToArray())
        Assert.Equal("Cyrus", CType(Saved().GetElementsByTagName("Patient").Item(1), XmlElement).GetAttribute("Name"))
        ' A save path inside a folder that doesn't exist makes the save throw;
        ' DirectoryNotFoundException is an IOException, which ThrowsAny accepts.
        Assert.ThrowsAny(Of IO.IOException)(Sub() XMLSupport.SaveAttribute(gXML, gXML.GetElementsByTagName("Patient")(0), "Image", "1", IO.Path.Combine(Folder, "missing", "data.prx")))
    End Sub

    <Fact>
    Public Sub MissingSettingsFallBackToTheirDefaults()
        Program.Start()
        ' An empty settings document leaves every lookup below to its default.
        gAppSettingsXML.LoadXml("<Settings/>")
        Assert.True(AppSupport.WarningRequiredForPrompt("Delete_Item"))
        Assert.True(AppSupport.ShowStatusBar())
        Assert.True(AppSupport.ShowLogo())
        Assert.Equal("My Family Medical File", AppSupport.GetRootText())
        Assert.Equal("", AppSupport.ReadDefaultValue("Take"))
        ' Saving root text when there is no RootText setting changes nothing: the default still
        ' comes back.
        AppSupport.SaveRootText("Ours")
        Assert.Equal("My Family Medical File", AppSupport.GetRootText())
        Assert.Equal("N/A", LicenseSupport.GetOwnerEmail())
    End Sub
End Class
