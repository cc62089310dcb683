Imports System.IO
Imports System.Reflection

''' <summary>
''' Starts the program as Startup.Main does, on a fresh copy of the shipped settings and data, a
''' fresh registry (a first start) and an empty calendar, in the program's folder; and works its
''' forms as a user does.
''' </summary>
Module Program
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Messages As New List(Of String)

    Public Function Start(Optional ByVal firstStart As Boolean = True) As frmDisplayXML
        CloseAll()
        File.Copy(Path.Combine(Folder, "shipped", "settings.prx"), Path.Combine(Folder, "settings.prx"), True)
        File.Copy(Path.Combine(Folder, "shipped", "data.prx"), Path.Combine(Folder, "data.prx"), True)
        If firstStart Then File.Delete(Path.Combine(Folder, "registry.xml"))
        File.Delete(Path.Combine(Folder, "calendar.xml"))
        Messages.Clear()
        MainForm = New frmDisplayXML
        gClipBoard = New ClipBoard
        MainForm.Show()
        Application.DoEvents()
        Return MainForm
    End Function

    ''' <summary>Closes every form the last start left open, the main form last.</summary>
    Public Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f Is MainForm Then f.Close() : f.Dispose()
        Next
        If MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed Then MainForm.Dispose()
    End Sub

    ''' <summary>Calls a form's own (private) member.</summary>
    Public Function Raise(ByVal target As Object, ByVal member As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(member, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>A click in the middle of a control.</summary>
    Public Sub Click(ByVal target As Control)
        Raise(target, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, target.Width \ 2, target.Height \ 2, 0))
        Application.DoEvents()
    End Sub

    ''' <summary>Answers the next message box with this button and keeps its text in Messages.</summary>
    Public Sub Answer(ByVal button As DialogResult)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       t.Stop()
                                       Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                       f.DialogResult = button
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Lets a form's typing-pause timer run until it has stopped (3 seconds at most).</summary>
    Public Sub WaitForPause(ByVal timer As Timer)
        Dim until As Date = Now.AddSeconds(3)
        While timer.Enabled And Now < until
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>The saved data file, read back from disk.</summary>
    Public Function Saved(Optional ByVal name As String = "data.prx") As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        doc.Load(Path.Combine(Folder, name))
        Return doc
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Dim f As T = Application.OpenForms.OfType(Of T).Last()
        f.Activate()
        Application.DoEvents()
        Return f
    End Function

    Public Function Category(ByVal name As String) As TreeNode
        Return MainForm.TreeViewCtl1.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name)
    End Function
End Module

''' <summary>Each test closes the program's forms when it ends.</summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Program.CloseAll()
    End Sub
End Class
