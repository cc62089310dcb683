' Shows the PocketRx data file as a tree and lets the user create, edit, copy and delete its
' records from it. DisplayXML rebuilds the tree from gXML through the recursive AddXMLNode.
' Category nodes carry their category name (for example "Patients") as Tag, while record nodes
' carry their numeric Id, so the menus use IsNumeric on a Tag to tell a record from a category.
' The Do* methods map the selected node's parent category to an XML element name, then call
' tvDuplicateNode or tvDeleteNode, or open an editor form and hide this one. Load also checks the
' licence; for a valid trial, a timer re-checks it and refreshes the banner that RefreshLogo lays
' out above the optional logo.
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports Microsoft.WindowsCE.Forms

Public Class frmDisplayXML

    Const MNU_EDIT = 1
    Const MNU_DELETE = 2
    Const MNU_DUPLICATE = 3
    Const MNU_TEST = 4
    Const MNU_OPTIONS = 1
    Const MNU_POLICY_TYPE = 2
    Const MNU_TAKE_UNIT = 3

    Dim mPatientNode As TreeNode
    Dim mPrescriptionNode As TreeNode
    Dim mInsuranceNode As TreeNode
    Dim mDoctorNode As TreeNode
    Dim mPharmacyNode As TreeNode
    ''' <summary>
    ''' Single registration form, shown from Load, from the menu and from the timer once the trial
    ''' has lapsed.
    ''' </summary>
    Public frmRegistration As New Registration
    ''' <summary>
    ''' Single prescription editor, created at the end of Load and reused by DoEdit and
    ''' DoNewPrescription.
    ''' </summary>
    Public frmPrescriptionInfo As PrescriptionInfo
    Dim hook As MessageHook
    ''' <summary>
    ''' Licence expiry date, compared against the current UTC time to build the trial banner text.
    ''' </summary>
    Dim expDate As Date
    ''' <summary>
    ''' Separator line drawn just above the logo when both the trial banner and the logo are shown.
    ''' </summary>
    Friend lnBtm As Line

    ''' <summary>
    ''' Created in Load whether or not it is ever enabled, so the Closing handler can always switch
    ''' it off.
    ''' </summary>
    Private WithEvents tmr As System.Windows.Forms.Timer
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeLines()

        'Add any initialization after the InitializeComponent() call
        mnuHelp = New MenuItem
        mnuHelp.Text = "Help"

    End Sub

    Private Sub InitializeLines()
        lnBtm = New Line
        lnBtm.Parent = Me
    End Sub

    ''' <summary>
    ''' Startup order matters here. Globals must be initialised before the settings and data files
    ''' load. The licence must be checked before RefreshLogo, which displays gTrialInfo. The tree
    ''' must be built before the prescription editor and Help menu are set up.
    ''' </summary>
    Private Sub frmDisplayXML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Globals.InitializeGlobals()

        gAppSettingsXML.Load(gAppSettingsFileName)
        gXML.Load(gFileName)

        'check the license key
        CheckLicense(gIsTrial, gIsExpired, gLicenseError, expDate)

        tmr = New Timer

        ' The banner text and the timer apply only to a trial licence that is still valid. An
        ' expired or invalid trial is handled after the tree is built.
        If gIsTrial And Not (gIsExpired Or gLicenseError) Then

            ' 90000 ms is a 90-second tick. tmr_Tick still re-checks the licence only once more
            ' than an hour has passed.
            tmr.Interval = 90000
            tmr.Enabled = True
            ' DateDiff in days against expiry: 0 and 1 get the hour wording. Otherwise the count
            ' is one more than the difference, capped at 14; for example, 5 gives "6 days
            ' remaining" and 20 gives "14 days remaining".
            If DateDiff("d", Now.ToUniversalTime, expDate) = 0 Then
                gTrialInfo = "Trial Version:  Less than 24 hours remaining"
            ElseIf DateDiff("d", Now.ToUniversalTime, expDate) = 1 Then
                gTrialInfo = "Trial Version:  Less than 48 hours remaining"
            Else
                gTrialInfo = "Trial Version:  " & CStr(Math.Min(DateDiff("d", Now.ToUniversalTime(), expDate) + 1, 14)) & " days remaining"
            End If
        End If

        RefreshLogo()

        ' The tree spans the form's width from the top-left corner; RefreshLogo has already set
        ' its height.
        With TreeViewCtl1
            .Width = Me.Width
            .Left = 0
            .Top = 0
        End With
        Me.Text = "PocketRx"
        DisplayXML(gXML)

        ' A licence error is treated the same as expiry: gIsExpired is forced on and the
        ' registration form is shown in place of the tree, once this form is shown, so that its
        ' Load can hide this form.
        If gIsTrial And (gIsExpired Or gLicenseError) Then
            'license expired or not valid
            gIsExpired = True
            frmRegistration.MinimizeBox = True
            BeginInvoke(New MethodInvoker(AddressOf frmRegistration.Show))
        End If

        frmPrescriptionInfo = New PrescriptionInfo

        mnuToolsDrop.MenuItems.Add(mnuHelp)
        AddHandler mnuHelp.Click, AddressOf Me.HelpHandlerOpt

    End Sub

    ''' <summary>
    ''' Stacks the bottom area upward from the client area's bottom edge: the logo if ShowLogo
    ''' allows it, then the trial label with 4 pixels of padding above and below. The tree gets
    ''' whatever height remains. For example, with a client height of 268, LOGO_HEIGHT 40 and a
    ''' 16-pixel label, the total is 40 + 16 + 8 = 64. The label's top is then 268 - 64 + 4 = 208,
    ''' and the tree is 204 high.
    ''' </summary>
    Public Sub RefreshLogo()

        Dim logoHeight As Int32
        ' The logo is hidden first and only shown again when ShowLogo returns true, so a repeated
        ' call can remove it.
        ImageCtl1.Visible = False

        If ShowLogo() Then
            logoHeight = LOGO_HEIGHT
            ImageCtl1.Top = Me.ClientSize.Height - logoHeight
            ImageCtl1.Left = 0
            ImageCtl1.Visible = True
        Else
            logoHeight = 0
        End If

        If gIsTrial Then
            Dim padding As Integer = 4

            logoHeight = logoHeight + lblTrialInfo.Height + (2 * padding)

            lblTrialInfo.Text = gTrialInfo
            lblTrialInfo.Top = Me.ClientSize.Height - logoHeight + padding
            lblTrialInfo.Left = 2
            lblTrialInfo.Width = Me.Width - 2

            lblTrialInfo.Visible = True

            If ShowLogo() Then
                ' The line is hidden while its coordinates change, then shown once it sits 3
                ' pixels above the logo's top.
                lnBtm.Visible = False

                lnBtm.X1 = 0
                lnBtm.X2 = Me.Width
                lnBtm.Y1 = ImageCtl1.Top - 3
                lnBtm.Y2 = lnBtm.Y1
                lnBtm.Visible = True
            Else
                lnBtm.Visible = False
            End If
        Else
            lblTrialInfo.Visible = False
            lnBtm.Visible = False
        End If

        ' Runs on every path, so the tree shrinks or grows whenever the banner or logo appears or
        ' disappears.
        Me.TreeViewCtl1.Height = Me.ClientSize.Height - logoHeight
    End Sub

    ''' <summary>
    ''' Copies a record both in the tree and in the XML. The new Id comes from the counter that
    ''' incrementElementCount keeps on the PocketRx root. The tree node is added beside the original
    ''' under the same category. The XML element is deep-cloned, appended next to the original under
    ''' the same parent, and then given the new Id, name and icon.
    ''' </summary>
    Private Sub tvDuplicateNode(ByVal NodeParentType As String, ByVal NodeType As String, ByVal NodeIcon As Integer, _
                                    ByVal fileName As String, ByRef oXML As XmlDocument, ByVal oTreeNode As TreeNode)
        Dim newNode As New TreeNode
        Dim lIndex As String, tvText As String

        lIndex = XMLSupport.incrementElementCount(gXML, "PocketRx", 1)
        ' A copy of "Amoxicillin" appears as "Copy of Amoxicillin" in both the tree and the Name
        ' attribute.
        tvText = "Copy of " & oTreeNode.Text

        newNode.Text = tvText
        newNode.Tag = lIndex
        newNode.ImageIndex = NodeIcon
        newNode.SelectedImageIndex = NodeIcon

        oTreeNode.Parent.Nodes.Add(newNode)

        Dim oXMLNode As XmlNode
        oXMLNode = XMLSupport.GetNodeByTagAttribValue(oXML, NodeType, "Id", oTreeNode.Tag)

        Dim oNewXMLNode As XmlNode
        oNewXMLNode = oXMLNode.CloneNode(True)
        oXMLNode.ParentNode.AppendChild(oNewXMLNode)

        ' Id, Name and the icon are overwritten on the clone. Without this the copy would carry the
        ' original's Id, and lookups by Id would hit either record.
        XMLSupport.SaveAttribute(oXML, oNewXMLNode, "Id", lIndex, fileName)
        XMLSupport.SaveAttribute(oXML, oNewXMLNode, "Name", tvText, fileName)
        XMLSupport.SaveAttribute(oXML, oNewXMLNode, "Image", NodeIcon, fileName)

        ' Oid_List holds the calendar appointment ids that tvDeleteNode removes. Emptying it on
        ' the copy keeps a later delete of the copy from removing the original's appointments.
        If NodeType = "Prescription" Then
            XMLSupport.SaveElement(oXML, oNewXMLNode, "Oid_List", "", fileName)
        End If

        Me.TreeViewCtl1.SelectedNode = newNode

    End Sub
    ''' <summary>
    ''' Looks up the record's XML element by the node's Tag, and asks for confirmation only when the
    ''' prompt settings require it. It then deletes any calendar appointments listed in a
    ''' prescription's Oid_List, removes the element, saves the whole document to fileName, and
    ''' finally removes the tree node with its children.
    ''' </summary>
    Private Sub tvDeleteNode(ByVal NodeType As String, ByRef theNode As TreeNode, ByVal fileName As String, ByRef oXML As XmlDocument)

        Dim i As Integer, Msg As String
        Dim lOid_List As String = ""
        Dim lOid As Long = 0
        Dim bExceptionThrown As Boolean = False

        Dim oXMLNode As XmlNode
        oXMLNode = XMLSupport.GetNodeByTagAttribValue(gXML, NodeType, "Id", theNode.Tag)

        If NodeType = "Prescription" Then
            ' Only prescriptions keep an Oid_List; for any other type, lOid_List stays empty and
            ' no appointment is touched.
            lOid_List = Trim(XMLSupport.GetElementText(oXMLNode, "Oid_List"))
        End If

        'only display wanring if needed
        Dim result As MsgBoxResult
        ' The reminder warning counts only when there are appointments to remove. With both
        ' settings off, the delete goes ahead as if Yes had been answered.
        If WarningRequiredForPrompt("Delete_Item") Or (lOid_List <> "" And WarningRequiredForPrompt("Delete_Take_Reminder")) Then
            If lOid_List <> "" Then
                Msg = "Deleting this item will remove it from your Calendar.  "
            End If
            Msg = Msg & "Are you sure you want to permanently delete the " & NodeType & " '" & theNode.Text & "'?"
            result = MsgBox(Msg, MsgBoxStyle.YesNo, "Confirm Delete")
        Else
            result = MsgBoxResult.Yes
        End If

        If result = MsgBoxResult.Yes Then

            If lOid_List <> "" Then
                Dim lOid_List_Array() As String
                'begin with the prescription information we're stored in XML 
                lOid_List_Array = Split(lOid_List, ",")
                For i = 0 To UBound(lOid_List_Array)

                    Try
                        lOid = lOid_List_Array(i)
                    Catch ex As Exception
                        bExceptionThrown = True
                    End Try

                    If Not bExceptionThrown Then
                        'delete the current appointment based in the info in the XML File
                        PoomSupport.DeleteAppointment(appPO, lOid)
                    End If

                    'So if we pick up other exceptions in other spots we don't skip it here...
                    bExceptionThrown = False
                Next
            End If

            ' Appointments are removed before the record itself, while its Oid_List can still be
            ' read.
            oXMLNode.ParentNode.RemoveChild(oXMLNode)

            'delete from gXMl
            oXML.Save(fileName)
            'delete the node and its children as well
            theNode.Remove()
        End If

    End Sub
    ''' <summary>
    ''' Changes only the selected node's caption. The XML record is not written here.
    ''' </summary>
    Public Sub tvSelectedItemUpdate(ByVal newValue As String)
        Dim oNode As TreeNode
        oNode = Me.TreeViewCtl1.SelectedNode
        oNode.Text = newValue
    End Sub

    ''' <summary>
    ''' Changes only the selected node's icons. The XML Image attribute is not written here.
    ''' </summary>
    Public Sub tvSelectedItemUpdateImage(ByVal newImage As Integer, ByVal newSelectedImage As Integer)
        Dim oNode As TreeNode
        oNode = Me.TreeViewCtl1.SelectedNode
        oNode.ImageIndex = newImage
        oNode.SelectedImageIndex = newSelectedImage
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the document element. The tree is hidden and updates are
    ''' suspended while nodes are added, so it is not redrawn once per node.
    ''' </summary>
    Public Sub DisplayXML(ByRef oXML As XmlDocument)

        Dim oRoot As New TreeNode
        Dim oXMLNode As XmlNode
        Dim i As Integer

        oXMLNode = oXML.DocumentElement

        Me.TreeViewCtl1.Nodes.Clear()
        Me.TreeViewCtl1.Visible = False
        Me.TreeViewCtl1.BeginUpdate()

        oRoot.SelectedImageIndex = ICON_INDEX_POCKETRX
        oRoot.ImageIndex = ICON_INDEX_POCKETRX
        oRoot.Text = GetRootText()
        Me.TreeViewCtl1.Nodes.Add(oRoot)

        ' The document element itself gets no tree node; its children hang under this root node.
        AddXMLNode(oXMLNode, oRoot)
        oRoot.Expand()

        ' Only the records inside each category are sorted. The categories keep the order they
        ' have in the file.
        For i = 0 To oRoot.Nodes.Count - 1
            SortTreeNodes(oRoot.Nodes(i).Nodes)
        Next

        Me.TreeViewCtl1.EndUpdate()
        Me.TreeViewCtl1.Visible = True
    End Sub

    ''' <summary>
    ''' Adds one tree node for each child of oXMLNode, then recurses into that child's own children.
    ''' Allergies, Med_Condition, Notes, Warnings and Oid_List are skipped along with everything
    ''' under them. A category element starts with its name as both text and Tag. On elements, a
    ''' Name attribute replaces the text, Image sets both icons, and Id replaces the Tag with the
    ''' record's number.
    ''' </summary>
    Private Sub AddXMLNode(ByRef oXMLNode As XmlNode, ByRef tvItem As TreeNode)
        Dim oXMLAttr As XmlAttribute
        Dim oChildNode As XmlNode
        Dim NodeText As String, NewNodeType As String
        Dim oNewItem As TreeNode
        Dim lAttr As String
        Dim i As Integer

        For Each oChildNode In oXMLNode.ChildNodes
            ' These five names are the categories that FindTreeNode later finds by path, and that
            ' the menus read back from a parent's Tag.
            If oChildNode.Name = "Patients" Or oChildNode.Name = "Insurance" Or oChildNode.Name = "Prescriptions" _
                Or oChildNode.Name = "Physicians" Or oChildNode.Name = "Pharmacies" Then
                NewNodeType = oChildNode.Name
            Else
                NewNodeType = ""
            End If

            If oChildNode.Name = "Allergies" Or oChildNode.Name = "Med_Condition" Or oChildNode.Name = "Notes" Or oChildNode.Name = "Warnings" Or oChildNode.Name = "Oid_List" Then
            Else
                'add any child nodes
                oNewItem = tvItem.Nodes.Add(NewNodeType)
                'If there's a non-blank NewNodeType, set the Tag Equal to it

                If Len(NewNodeType) > 0 Then
                    ' A category Tag is a non-numeric name. This is what keeps category nodes from
                    ' being edited, copied or deleted.
                    oNewItem.Tag = NewNodeType
                End If
                If oChildNode.ChildNodes.Count > 0 Then
                    'Recursively call this function to build up the tree
                    AddXMLNode(oChildNode, oNewItem)
                End If

                ' Attributes are read after the recursion, so a node's children already exist when
                ' its own caption and Tag are set.
                If oChildNode.NodeType = XmlNodeType.Element Then
                    'node type = 1 is an element node and we look for any special attributes
                    NodeText = ""
                    For i = 0 To oChildNode.Attributes.Count - 1
                        oXMLAttr = oChildNode.Attributes(i)
                        lAttr = oXMLAttr.Name
                        If lAttr = "Name" Then
                            NodeText = oXMLAttr.Value
                        ElseIf lAttr = "Image" Then
                            oNewItem.ImageIndex = oXMLAttr.Value
                            oNewItem.SelectedImageIndex = oXMLAttr.Value
                        ElseIf lAttr = "Id" Then
                            oNewItem.Tag = oXMLAttr.Value
                        End If
                    Next
                    If Len(NodeText) > 0 Then
                        oNewItem.Text = NodeText
                    End If
                End If

                If oChildNode.NodeType = XmlNodeType.ProcessingInstruction Then
                    'NodeType=7 is a processing Instruction
                    oNewItem.Text = " " & oChildNode.Value & " " & NodeText
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Edit, Duplicate and Delete apply only to record nodes, which are the ones with a numeric Id
    ''' in their Tag.
    ''' </summary>
    Private Sub TreeViewCtl1_NodeClick(ByVal Index As Long)
        If IsNumeric(TreeViewCtl1.SelectedNode.Tag) Then
            mnuEdit.Enabled = True
            mnuDuplicate.Enabled = True
            mnuDelete.Enabled = True
        Else
            mnuEdit.Enabled = False
            mnuDuplicate.Enabled = False
            mnuDelete.Enabled = False
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        DoEdit()
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click

        ' Each time, a new options form is created and shown, and this form is hidden behind it.
        Dim frmOptions As New appOptions
        frmOptions.DisplayOptions()
        'Call Options form to set password and date formatting options
        frmOptions.Show()
        Me.Hide()

    End Sub

    Private Sub mnuPolicyTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPolicyTypes.Click

        Dim frmAddDel As New appAddDelList
        ' Opens the shared list editor on the settings file, over Policy_Type elements inside
        ' Policy_Types, using each one's Name attribute.
        frmAddDel.DisplayList(gAppSettingsXML, gAppSettingsFileName, "Policy_Type", "Policy_Types", "Name")
        frmAddDel.Show()
        Me.Hide()

    End Sub

    Private Sub mnuUnitNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnitNames.Click

        Dim frmAddDel As New appAddDelList
        ' Same editor as policy types, this time over the Take_Unit elements in Take_Units.
        frmAddDel.DisplayList(gAppSettingsXML, gAppSettingsFileName, "Take_Unit", "Take_Units", "Name")
        frmAddDel.Show()
        Me.Hide()

    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        DoDelete()

    End Sub

    Private Sub mnuDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDuplicate.Click

        DoDuplicate()

    End Sub

    Private Sub mnuEditDrop_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDrop.Popup

        ' Each reference is checked in turn before use. With no selection or no Tag, the first
        ' three items are disabled rather than failing.
        Dim bHasTag As Boolean
        If Not TreeViewCtl1.SelectedNode Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Tag Is Nothing Then
                If IsNumeric(TreeViewCtl1.SelectedNode.Tag) Then
                    bHasTag = True
                Else
                    bHasTag = False
                End If
            Else
                bHasTag = False
            End If
        Else
            bHasTag = False
        End If

        If bHasTag Then
            mnuEditDrop.MenuItems(0).Enabled = True
            mnuEditDrop.MenuItems(1).Enabled = True
            mnuEditDrop.MenuItems(2).Enabled = True
        Else
            mnuEditDrop.MenuItems(0).Enabled = False
            mnuEditDrop.MenuItems(1).Enabled = False
            mnuEditDrop.MenuItems(2).Enabled = False
        End If
    End Sub

    Private Sub mnuPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPatient.Click
        DoNewPatient()
    End Sub

    ''' <summary>
    ''' Searches only the given collection, not its descendants, for a node whose FullPath matches.
    ''' If nothing matches, the loop leaves i equal to Count and Nothing is returned. Callers pass
    ''' the root's path plus "\Patients" and similar, which matches because AddXMLNode gives
    ''' category nodes their category name as text.
    ''' </summary>
    Function FindTreeNode(ByRef root As TreeNodeCollection, ByVal path As String) As TreeNode
        Dim i As Integer
        For i = 0 To root.Count - 1
            If root(i).FullPath = path Then
                Exit For
            End If
        Next

        If i < root.Count Then
            Return root(i)
        Else
            Return Nothing
        End If
    End Function

    Private Sub mnuPrescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrescription.Click
        DoNewPrescription()
    End Sub

    Private Sub mnuDoctor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoctor.Click
        DoNewDoctor()
    End Sub

    Private Sub mnuInsurance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsurance.Click
        DoNewInsurance()
    End Sub

    Private Sub mnuPharmacy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPharmacy.Click
        DoNewPharmacy()
    End Sub

    Private Sub mnuRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegistration.Click
        ' Reuses the single registration form created with this form.
        frmRegistration.Show()
        Me.Hide()
    End Sub

    Private Sub mnuContextEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextEdit.Click
        DoEdit()
    End Sub

    Private Sub mnuContextDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextDelete.Click
        DoDelete()
    End Sub

    Private Sub mnuContextDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextDuplicate.Click
        DoDuplicate()
    End Sub

    Private Sub mnuContextNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextNew.Click
        'New Item
        Dim newNodeParent As String = ""
        If Not TreeViewCtl1.SelectedNode Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Tag Is Nothing Then
                If IsNumeric(TreeViewCtl1.SelectedNode.Tag) Then
                    If Not TreeViewCtl1.SelectedNode.Parent Is Nothing Then
                        If Not TreeViewCtl1.SelectedNode.Parent.Tag Is Nothing Then
                            newNodeParent = CStr(TreeViewCtl1.SelectedNode.Parent.Tag)
                        End If
                    End If
                Else
                    newNodeParent = TreeViewCtl1.SelectedNode.Tag
                End If
            End If
        End If


        Select Case newNodeParent
            Case "Patients"
                DoNewPatient()
            Case "Insurance"
                DoNewInsurance()
            Case "Prescriptions"
                DoNewPrescription()
            Case "Physicians"
                DoNewDoctor()
            Case "Pharmacies"
                DoNewPharmacy()
        End Select

    End Sub

    ''' <summary>
    ''' Relabels and enables the four context items for the selected node, with items 0 to 3 being
    ''' Edit, Delete, Duplicate and New. enableIndex 1 is a record (all enabled), 2 is a category
    ''' (only New), and 3 is anything else (all disabled, plain labels).
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim enableIndex As Int32 = 0
        Dim tagText As String = ""
        Dim ellipses As String
        Dim editStringLength As Int32
        Dim editString As String = ""
        Dim tagType As String = ""

        TreeViewCtl1.ClickNode(0, 0)

        If Not TreeViewCtl1.SelectedNode Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Tag Is Nothing Then
                If IsNumeric(TreeViewCtl1.SelectedNode.Tag) Then
                    enableIndex = 1
                    ' Record captions are cut to 10 characters plus "..."; for example,
                    ' "Amoxicillin 500" becomes "Amoxicilli...". Captions of 10 characters or
                    ' fewer are used whole.
                    If TreeViewCtl1.SelectedNode.Text.Length > 10 Then
                        editStringLength = 10
                        ellipses = "..."
                    Else
                        editStringLength = TreeViewCtl1.SelectedNode.Text.Length
                        ellipses = ""
                    End If
                    tagText = TreeViewCtl1.SelectedNode.Text.Substring(0, editStringLength) & ellipses

                    If Not TreeViewCtl1.SelectedNode.Parent Is Nothing Then
                        If Not TreeViewCtl1.SelectedNode.Parent.Tag Is Nothing Then
                            editString = TreeViewCtl1.SelectedNode.Parent.Tag
                        End If
                    End If
                Else
                    If TreeViewCtl1.SelectedNode.Tag <> "" Then
                        enableIndex = 2
                        editString = TreeViewCtl1.SelectedNode.Tag
                    Else
                        enableIndex = 3
                    End If

                End If
            Else
                enableIndex = 3
            End If
        Else
            enableIndex = 3
        End If

        ' Turns the plural category name into the singular word used in "New Prescription". An
        ' unknown name leaves tagType empty, so the item reads "New ".
        Select Case editString
            Case "Prescriptions"
                tagType = "Prescription"
            Case "Physicians"
                tagType = "Physician"
            Case "Patients"
                tagType = "Patient"
            Case "Pharmacies"
                tagType = "Pharmacy"
            Case "Insurance"
                tagType = "Insurance"
        End Select

        Select Case enableIndex
            Case 1
                With ContextMenu1
                    .MenuItems(0).Enabled = True
                    .MenuItems(1).Enabled = True
                    .MenuItems(2).Enabled = True
                    .MenuItems(3).Enabled = True
                    .MenuItems(0).Text = "Edit " & tagText
                    .MenuItems(1).Text = "Delete " & tagText
                    .MenuItems(2).Text = "Duplicate " & tagText
                    .MenuItems(3).Text = "New " & tagType
                End With
            Case 2
                With ContextMenu1
                    .MenuItems(0).Enabled = False
                    .MenuItems(1).Enabled = False
                    .MenuItems(2).Enabled = False
                    .MenuItems(3).Enabled = True
                    .MenuItems(0).Text = "Edit"
                    .MenuItems(1).Text = "Delete"
                    .MenuItems(2).Text = "Duplicate"
                    .MenuItems(3).Text = "New " & tagType
                End With
            Case 3
                With ContextMenu1
                    .MenuItems(0).Enabled = False
                    .MenuItems(1).Enabled = False
                    .MenuItems(2).Enabled = False
                    .MenuItems(3).Enabled = False
                    .MenuItems(0).Text = "Edit"
                    .MenuItems(1).Text = "Delete"
                    .MenuItems(2).Text = "Duplicate"
                    .MenuItems(3).Text = "New"
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Maps the parent category to the XML element name that tvDuplicateNode looks up. Insurance
    ''' maps to Policy and Physicians to Doctor; the other categories drop their plural.
    ''' </summary>
    Private Sub DoDuplicate()
        If Not TreeViewCtl1.SelectedNode.Parent Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Parent.Tag Is Nothing Then
                If Not TreeViewCtl1.SelectedNode Is Nothing Then
                    Select Case TreeViewCtl1.SelectedNode.Parent.Tag
                        Case "Patients"
                            tvDuplicateNode("Patients", "Patient", TreeViewCtl1.SelectedNode.ImageIndex, gFileName, gXML, TreeViewCtl1.SelectedNode)
                        Case "Insurance"
                            tvDuplicateNode("Insurance", "Policy", TreeViewCtl1.SelectedNode.ImageIndex, gFileName, gXML, TreeViewCtl1.SelectedNode)
                        Case "Prescriptions"
                            Dim lDuplicateImage As Integer
                            ' A copied prescription keeps the discarded icon if it has it. Any other
                            ' icon becomes the one a new prescription gets in DoNewPrescription.
                            If TreeViewCtl1.SelectedNode.ImageIndex = ICON_INDEX_PRESCRIPTION_DISCARDED Then
                                lDuplicateImage = ICON_INDEX_PRESCRIPTION_DISCARDED
                            Else
                                lDuplicateImage = ICON_INDEX_PRESCRIPTION
                            End If
                            tvDuplicateNode("Prescriptions", "Prescription", lDuplicateImage, gFileName, gXML, TreeViewCtl1.SelectedNode)
                        Case "Physicians"
                            tvDuplicateNode("Physicians", "Doctor", TreeViewCtl1.SelectedNode.ImageIndex, gFileName, gXML, TreeViewCtl1.SelectedNode)
                        Case "Pharmacies"
                            tvDuplicateNode("Pharmacies", "Pharmacy", TreeViewCtl1.SelectedNode.ImageIndex, gFileName, gXML, TreeViewCtl1.SelectedNode)
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same category-to-element mapping as DoDuplicate. Category and root nodes match no
    ''' case and are left alone.
    ''' </summary>
    Private Sub DoDelete()
        If Not TreeViewCtl1.SelectedNode.Parent Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Parent.Tag Is Nothing Then
                If Not TreeViewCtl1.SelectedNode Is Nothing Then
                    Select Case TreeViewCtl1.SelectedNode.Parent.Tag
                        Case "Patients"
                            tvDeleteNode("Patient", TreeViewCtl1.SelectedNode, gFileName, gXML)
                        Case "Insurance"
                            tvDeleteNode("Policy", TreeViewCtl1.SelectedNode, gFileName, gXML)
                        Case "Prescriptions"
                            tvDeleteNode("Prescription", TreeViewCtl1.SelectedNode, gFileName, gXML)
                        Case "Physicians"
                            tvDeleteNode("Doctor", TreeViewCtl1.SelectedNode, gFileName, gXML)
                        Case "Pharmacies"
                            tvDeleteNode("Pharmacy", TreeViewCtl1.SelectedNode, gFileName, gXML)
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the matching editor on the record whose Id is the selected node's Tag, then hides this
    ''' form.
    ''' </summary>
    Private Sub DoEdit()
        If Not TreeViewCtl1.SelectedNode.Parent Is Nothing Then
            If Not TreeViewCtl1.SelectedNode.Parent.Tag Is Nothing Then
                If Not TreeViewCtl1.SelectedNode Is Nothing Then
                    Select Case TreeViewCtl1.SelectedNode.Parent.Tag
                        Case "Patients"
                            Dim oPatient As New PatientInfo
                            oPatient.Display(gXML, TreeViewCtl1.SelectedNode.Tag)
                            oPatient.Show()
                            Me.Hide()
                        Case "Insurance"
                            Dim oPolicy As New InsuranceInfo
                            oPolicy.Display(gXML, TreeViewCtl1.SelectedNode.Tag)
                            oPolicy.Show()
                            Me.Hide()
                        Case "Prescriptions"
                            ' The prescription form is the single instance created in frmDisplayXML_Load
                            ' and reused. The other record types get a new form each time.
                            Me.frmPrescriptionInfo.Display(gXML, TreeViewCtl1.SelectedNode.Tag)
                            Me.frmPrescriptionInfo.Show()
                            Me.Hide()
                        Case "Physicians"
                            Dim oDoctor As New DoctorInfo
                            oDoctor.Display(gXML, TreeViewCtl1.SelectedNode.Tag)
                            oDoctor.Show()
                            Me.Hide()
                        Case "Pharmacies"
                            Dim oPharmacy As New PharmacyInfo
                            oPharmacy.Display(gXML, TreeViewCtl1.SelectedNode.Tag)
                            oPharmacy.Show()
                            Me.Hide()
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds an "Untitled" patient to gXML, puts a matching node under the Patients category, and
    ''' opens the new record in the editor. The Patients node must already exist under the root,
    ''' since FindTreeNode returns Nothing when the path is absent.
    ''' </summary>
    Private Sub DoNewPatient()
        Dim oTreeNode As New TreeNode
        Dim tvPatientsNode As TreeNode
        Dim oPatientInfo As New PatientInfo
        Dim lPatientIndex As String

        ' The returned index becomes the tree node's Tag, tying the node to the new XML record for
        ' later edits and deletes.
        lPatientIndex = addPatient(gXML, "Untitled", "", "", "", "", "", _
                "", "", "", "", "", gFileName)

        tvPatientsNode = FindTreeNode(TreeViewCtl1.Nodes(0).Nodes, TreeViewCtl1.Nodes(0).FullPath & "\Patients")

        oTreeNode.Text = "Untitled"
        oTreeNode.Tag = lPatientIndex
        oTreeNode.ImageIndex = ICON_INDEX_PATIENT_BOY
        oTreeNode.SelectedImageIndex = ICON_INDEX_PATIENT_BOY

        tvPatientsNode.Nodes.Add(oTreeNode)
        TreeViewCtl1.SelectedNode = oTreeNode

        oPatientInfo.Display(gXML, lPatientIndex)
        oPatientInfo.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as DoNewPatient, for a prescription. The defaults passed in include today's date,
    ''' "Active", "8:00 AM" and "8:00 PM", the current short time and "week(s)".
    ''' </summary>
    Private Sub DoNewPrescription()
        Dim oTreeNode As New TreeNode
        Dim tvCategoryNode As TreeNode
        Dim lPrescriptionIndex As String

        lPrescriptionIndex = addPrescription(gXML, "Untitled", _
                "", "", "", "", _
                Today, Today, "", "Active", "", "", _
                "", "", "", "", Today, _
                "8:00 AM", "", "8:00 PM", _
                "For", "", "", "", _
                "TimesPer", "1", "1", "", _
                gFileName, Now.ToShortTimeString, "1", "1", "week(s)")

        tvCategoryNode = FindTreeNode(TreeViewCtl1.Nodes(0).Nodes, TreeViewCtl1.Nodes(0).FullPath & "\Prescriptions")

        oTreeNode.Text = "Untitled"
        oTreeNode.Tag = lPrescriptionIndex
        oTreeNode.ImageIndex = ICON_INDEX_PRESCRIPTION
        oTreeNode.SelectedImageIndex = ICON_INDEX_PRESCRIPTION

        tvCategoryNode.Nodes.Add(oTreeNode)

        Me.TreeViewCtl1.SelectedNode = oTreeNode

        Me.frmPrescriptionInfo.Display(gXML, lPrescriptionIndex)

        Me.frmPrescriptionInfo.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as DoNewPatient, for an insurance policy placed under the Insurance category.
    ''' </summary>
    Private Sub DoNewInsurance()
        Dim oTreeNode As New TreeNode
        Dim tvCategoryNode As TreeNode
        Dim oPolicyInfo As New InsuranceInfo
        Dim lPolicyIndex As String

        lPolicyIndex = addInsurance(gXML, "Untitled", "", "", "", "", _
                "", "", "", "Effective", "", "", "", "", _
                "", "", "", "", "", "", "", "", _
                gFileName)

        tvCategoryNode = FindTreeNode(TreeViewCtl1.Nodes(0).Nodes, TreeViewCtl1.Nodes(0).FullPath & "\Insurance")

        oTreeNode.Text = "Untitled"
        oTreeNode.Tag = lPolicyIndex
        oTreeNode.ImageIndex = ICON_INDEX_INSURANCE
        oTreeNode.SelectedImageIndex = ICON_INDEX_INSURANCE

        tvCategoryNode.Nodes.Add(oTreeNode)

        Me.TreeViewCtl1.SelectedNode = oTreeNode

        oPolicyInfo.Display(gXML, lPolicyIndex)

        oPolicyInfo.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as DoNewPatient, for a doctor placed under the Physicians category.
    ''' </summary>
    Private Sub DoNewDoctor()
        Dim oTreeNode As New TreeNode
        Dim tvCategoryNode As TreeNode
        Dim oDoctorInfo As New DoctorInfo
        Dim lDoctorIndex As String

        lDoctorIndex = addDoctor(gXML, "Untitled", "", "", "", "", _
                "", "", gFileName)

        tvCategoryNode = FindTreeNode(TreeViewCtl1.Nodes(0).Nodes, TreeViewCtl1.Nodes(0).FullPath & "\Physicians")

        oTreeNode.Text = "Untitled"
        oTreeNode.Tag = lDoctorIndex
        oTreeNode.ImageIndex = ICON_INDEX_DOCTORS
        oTreeNode.SelectedImageIndex = ICON_INDEX_DOCTORS

        tvCategoryNode.Nodes.Add(oTreeNode)

        Me.TreeViewCtl1.SelectedNode = oTreeNode

        oDoctorInfo.Display(gXML, lDoctorIndex)

        oDoctorInfo.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as DoNewPatient, for a pharmacy placed under the Pharmacies category.
    ''' </summary>
    Private Sub DoNewPharmacy()
        Dim oTreeNode As New TreeNode
        Dim tvCategoryNode As TreeNode
        Dim oPharmacyInfo As New PharmacyInfo
        Dim lPharmacyIndex As String

        lPharmacyIndex = addPharmacy(gXML, "Untitled", "", "", "", "", "", "", "", gFileName)

        tvCategoryNode = FindTreeNode(TreeViewCtl1.Nodes(0).Nodes, TreeViewCtl1.Nodes(0).FullPath & "\Pharmacies")

        oTreeNode.Text = "Untitled"
        oTreeNode.Tag = lPharmacyIndex
        oTreeNode.ImageIndex = ICON_INDEX_PHARMACY
        oTreeNode.SelectedImageIndex = ICON_INDEX_PHARMACY

        tvCategoryNode.Nodes.Add(oTreeNode)

        Me.TreeViewCtl1.SelectedNode = oTreeNode

        oPharmacyInfo.Display(gXML, lPharmacyIndex)

        oPharmacyInfo.Show()
        Me.Hide()
    End Sub
    Private Sub frmDisplayXML_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'when the user closes out of the application, do not show the registration form
        tmr.Enabled = False
        ' appPO is the object that tvDeleteNode passes to PoomSupport to delete appointments; it
        ' is released here.
        appPO.Dispose()
    End Sub

    Public Sub HelpHandlerOpt(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the Help viewer at the main contents anchor of pocketrx.htm.
        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#Main_Contents")
    End Sub

    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' Marks the help request as handled, then opens the same help page as the menu item.
        e.bHandled = True
        OpenNETCF.WinAPI.Core.CreateProcess("peghelp.exe", "file:pocketrx.htm#Main_Contents")
    End Sub

    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' Static, so it keeps its value between ticks. It starts at the time of the first tick, so
        ' the first check comes after roughly 41 ninety-second ticks.
        Static lastCheck As Date = Now

        ' DateDiff counts minute boundaries between the two times, so the re-check runs once the
        ' count passes 60, not on every tick.
        If DateDiff(DateInterval.Minute, lastCheck, Now) > 60 Then
            'if we reset the date, simply close the application
            CheckLicense(gIsTrial, gIsExpired, gLicenseError, expDate)

            ' Same day-count wording as in Load, followed by a relayout so the banner shows the
            ' new text.
            If gIsTrial And Not (gIsExpired Or gLicenseError) Then
                If DateDiff("d", Now.ToUniversalTime, expDate) = 0 Then
                    gTrialInfo = "Trial Version:  Less than 24 hours remaining"
                ElseIf DateDiff("d", Now.ToUniversalTime, expDate) = 1 Then
                    gTrialInfo = "Trial Version:  Less than 48 hours remaining"
                Else
                    gTrialInfo = "Trial Version:  " & CStr(Math.Min(DateDiff("d", Now.ToUniversalTime(), expDate) + 1, 14)) & " days remaining"
                End If
                RefreshLogo()
            ElseIf gIsTrial And (gIsExpired Or gLicenseError) Then
                'license expired or not valid
                gIsExpired = True
                frmRegistration.MinimizeBox = True
                tmr.Enabled = False
                frmRegistration.Show()
                Me.Hide()
            ElseIf Not gIsTrial Then
                If Not tmr Is Nothing Then
                    tmr.Enabled = False
                End If
            End If

            lastCheck = Now
        End If

    End Sub

End Class
