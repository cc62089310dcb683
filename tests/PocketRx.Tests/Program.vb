Imports System.IO
Imports System.Reflection

''' <summary>
''' Starts the program as Startup.Main does, on a fresh copy of the shipped settings and data, a
''' fresh registry (a first start) and an empty calendar, in the program's folder.
''' </summary>
Module Program
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Shipped As String = Path.Combine(Folder, "shipped")

    Public Function Start() As frmDisplayXML
        If MainForm IsNot Nothing Then MainForm.Dispose()
        File.Copy(Path.Combine(Shipped, "settings.prx"), Path.Combine(Folder, "settings.prx"), True)
        File.Copy(Path.Combine(Shipped, "data.prx"), Path.Combine(Folder, "data.prx"), True)
        File.Delete(Path.Combine(Folder, "registry.xml"))
        File.Delete(Path.Combine(Folder, "calendar.xml"))
        MainForm = New frmDisplayXML
        gClipBoard = New ClipBoard
        MainForm.Show()
        Application.DoEvents()
        Return MainForm
    End Function

    ''' <summary>Calls a form's own (private) event handler.</summary>
    Public Sub Raise(ByVal target As Object, ByVal handler As String, ParamArray args() As Object)
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    ''' <summary>The saved data file, read back from disk.</summary>
    Public Function SavedData() As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        doc.Load(Path.Combine(Folder, "data.prx"))
        Return doc
    End Function
End Module
