' This form lets the user add names to, and delete names from, a list kept in an XML store.
' DisplayList must be called first. It records the XML object, file, tag, parent and name that the
' Add and Delete handlers later pass to XMLSupport, and it fills the tree from getListOfNames.
' Selecting a node records its text and index for a later delete. Closing the form shows MainForm
' again and puts focus on its tree.
Imports System.IO.Path
Imports System.Reflection
''' <summary>
''' HelpHandler sets bHandled to True after it starts the help viewer.
''' </summary>
Public Class HelpEventArgs
    Public helpInfo As HelpInfo
    Public retVal As Integer
    Public bHandled As Boolean
End Class

Public Delegate Sub HelpEventHandler(ByVal sender As Object, ByVal e As HelpEventArgs)

Public Class appAddDelList

    ''' <summary>
    ''' This is set only by DisplayList. While it is Nothing, both Add and Delete do nothing.
    ''' </summary>
    Dim iXML As Object
    Dim iFile As String
    Dim iTag As String
    Dim iName As String
    Dim iParent As String
    Dim iSelectedText As String
    ''' <summary>
    ''' This is the index of the last selected root node. cmdDelete_Click removes the node at this
    ''' index.
    ''' </summary>
    Dim iSelectedIndex As Integer

    Dim hook As MessageHook

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub appAddDelList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the Form Caption
        Me.Text = "PocketRx"
        InputPanel1.Enabled = True

    End Sub

    Private Sub appAddDelList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Frame1.Top = 0
        Frame1.Left = Me.Left
        Frame1.Width = Me.Width
        Frame1.Height = Me.Height

        editBox.Top = Frame1.Top + 2
        editBox.Left = Frame1.Left + 2

        cmdAdd.Top = Frame1.Top + 2
        cmdDelete.Top = Frame1.Top + 2

        ' The tree starts 5 units below the edit box and takes the rest of Frame1's height.
        TreeViewCtl1.Width = Me.Width
        TreeViewCtl1.Left = 0
        TreeViewCtl1.Top = editBox.Top + editBox.Height + 5
        TreeViewCtl1.Height = Frame1.Height - TreeViewCtl1.Top
    End Sub


    Private Sub TreeViewCtl1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCtl1.AfterSelect
        cmdDelete.Enabled = True
        iSelectedText = TreeViewCtl1.SelectedNode.Text
        iSelectedIndex = TreeViewCtl1.SelectedNode.Index

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Resume Next lets the Err.Number check below catch a failed write instead of raising it.
        On Error Resume Next

        ' Text needs at least two characters to be added. With one character the button is
        ' enabled, but a click adds nothing.
        If Not IsNothing(iXML) And Len(editBox.Text) > 1 Then
            Dim TreeNode As TreeNode

            ' The node is added before the XML write so it can be taken off again if the write
            ' fails.
            TreeNode = TreeViewCtl1.Nodes.Add(editBox.Text)
            If Not IsNothing(TreeNode) Then
                XMLSupport.AddElement(iXML, iFile, iParent, iTag, iName, editBox.Text)
                ' An entry that could not be written is taken off the list and stays in the box.
                If Err.Number <> 0 Then
                    TreeNode.Remove()
                    MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                End If
                editBox.Text = ""
                TreeViewCtl1.SelectedNode = TreeNode
            End If
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        ' Once a delete has run, iSelectedText is empty, so further clicks do nothing until
        ' another node is selected.
        If Not IsNothing(iXML) AndAlso Len(iSelectedText) > 1 Then
            XMLSupport.DeleteElement(iXML, iFile, iTag, iName, iSelectedText)
            ' The deleted entry is no longer the selection; removing its node selects the next one,
            ' if any is left.
            iSelectedText = ""
            TreeViewCtl1.Nodes(iSelectedIndex).Remove()
        End If

    End Sub

    Private Sub editBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editBox.TextChanged
        ' The button is enabled for any non-empty text, even though cmdAdd_Click needs two
        ' characters.
        If Len(editBox.Text) > 0 Then
            cmdAdd.Enabled = True
        Else
            cmdAdd.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' This stores the context for later adds and deletes, clears the edit box, disables both
    ''' buttons, and rebuilds the tree from the store.
    ''' </summary>
    Public Sub DisplayList(ByVal aXML As Object, ByVal aFile As String, ByVal aTag As String, ByVal aParent As String, ByVal aName As String)
        Dim I As Integer
        Dim iNumOfNames As Integer
        Dim aNames() As String
        cmdAdd.Enabled = False
        cmdDelete.Enabled = False

        editBox.Text = ""

        iXML = aXML
        iFile = aFile
        iTag = aTag
        iParent = aParent
        iName = aName
        iSelectedText = ""
        ' The returned count bounds the loop below. For example, a count of 3 adds aNames(0)
        ' through aNames(2) as root nodes.
        iNumOfNames = XMLSupport.getListOfNames(iXML, iTag, iName, aNames)

        TreeViewCtl1.Nodes.Clear()
        ' The tree is hidden while nodes are added, which avoids a redraw for each node.
        TreeViewCtl1.Visible = False
        For I = 0 To iNumOfNames - 1
            TreeViewCtl1.Nodes.Add(aNames(I))
        Next
        TreeViewCtl1.Visible = True


    End Sub

    Private Sub Frame1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Frame1.GotFocus

    End Sub

    Private Sub appAddDelList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    ' This turns off the input panel that Load enabled.
    InputPanel1.Enabled = False

    End Sub

    Private Sub appAddDelList_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        MainForm.Show()
        MainForm.TreeViewCtl1.Focus()

    End Sub

    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' mark the event as handled
        e.bHandled = True

        ' CodeBase is the assembly's path. GetDirectoryName strips the file name, so the help page
        ' is opened from beside the assembly at its appadddellist anchor.
        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", GetDirectoryName(Assembly.GetExecutingAssembly.GetName.CodeBase) & "\pocketrx.htm#appadddellist")
    End Sub

End Class
