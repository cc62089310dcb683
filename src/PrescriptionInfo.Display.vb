' Lays out the three tabs of the prescription viewer and fills them from one Prescription element
' of an XML document. Display finds the element by its Id attribute, resets the reminder id array
' and the toolbar, then hands the element to ProcessPrescriptionXMLNode. That routine copies
' attributes into labels, check boxes and option buttons and reads nested Notes and Oid_List text.
' The element is kept in oNode, and SaveOidList later writes reminder ids back under that same
' node, so it relies on an earlier successful Display. The three PositionFrameNFields routines
' place each tab's controls once per form instance.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports InTheHand.PocketOutlook
Partial Public Class PrescriptionInfo
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Places the General tab. For each item, the nm control (code "n") and the lbl label (code
	''' "d") go on the same row number, then the ln line is laid over the label. The Static flag is
	''' kept per form instance, so only the first call does any layout and later calls leave the
	''' controls where they are.
	''' </summary>
	Private Sub PositionFrame1Fields()
        Static Positioned As Object = False

        If Not Positioned Then
            Positioned = True

            'Tab 1 - General Tab
            'Name
            PositionField(Me.nmName, "n", 1, 7, 1, 0, 100)
            PositionField(Me.lblName, "d", 1, 7, 1, 0, 100)
            PositionLine(Me.lnName, Me.lblName)

            'Description
            PositionField(Me.nmDescription, "n", 2, 7, 1, 0, 100)
            PositionField(Me.lblDescription, "d", 2, 7, 1, 0, 100)
            PositionLine(Me.lnDescription, Me.lblDescription)

            'Patient
            PositionField(Me.nmPatient, "n", 3, 7, 1, 0, 100)
            PositionField(Me.lblPatient, "d", 3, 7, 1, 0, 100)
            PositionLine(Me.lnPatient, Me.lblPatient)

            'Pharmacy
            PositionField(Me.nmPharmacy, "n", 4, 7, 1, 0, 100)
            PositionField(Me.lblPharmacy, "d", 4, 7, 1, 0, 100)
            PositionLine(Me.lnPharmacy, Me.lblPharmacy)

            'Doctor
            PositionField(Me.nmDoctor, "n", 5, 7, 1, 0, 100)
            PositionField(Me.lblDoctor, "d", 5, 7, 1, 0, 100)
            PositionLine(Me.lnDoctor, Me.lblDoctor)

            'Discard After
            PositionField(Me.nmDiscardAfter, "n", 6, 7, 1, 0, 100)
            PositionField(Me.lblDiscardAfter, "d", 6, 7, 1, 0, 100)
            PositionLine(Me.lnDiscardAfter, Me.lblDiscardAfter)

            'Status
            PositionField(Me.nmStatus, "n", 7, 7, 1, 0, 100)
            PositionField(Me.lblStatus, "d", 7, 7, 1, 0, 100)
            PositionLine(Me.lnStatus, Me.lblStatus)

            'Manufacturer
            PositionField(Me.nmManufacturer, "n", 8, 7, 1, 0, 100)
            PositionField(Me.lblManufacturer, "d", 8, 7, 1, 0, 100)
            PositionLine(Me.lnManufacturer, Me.lblManufacturer)

            'Position Frame
            'Frames are green on some systems
            Me.Frame1.Location = New System.Drawing.Point(0, Me.FrameTop)
            Me.Frame1.Size = New System.Drawing.Size(Me.TabControl1.TabPages(0).ClientSize.Width, Me.lblManufacturer.Bottom + 3)
        End If

    End Sub

    ''' <summary>
    ''' Lays out the Schedule tab behind its own once-only Static flag. Several rows hold two value
    ''' labels, one with column argument 1 and one with 2. The option buttons (code "ob") share rows
    ''' with the controls they select.
    ''' </summary>
    Private Sub PositionFrame2Fields()
        Static Positioned As Object = False

        If Not Positioned Then
            Positioned = True

            'Tab 2 - Schedule Tab
            'Start
            PositionField(Me.nmStart, "n", 1, 7, 1, 0, 100)
            PositionField(Me.lblStartDate, "d", 1, 7, 1, 0, 50)
            PositionLine(Me.lnStartDate, Me.lblStartDate)
            PositionField(Me.lblStartTime, "d", 1, 7, 2, 0, 50)
            PositionLine(Me.lnStartTime, Me.lblStartTime)

            'Take
            PositionField(Me.nmTake, "n", 2, 7, 1, 0, 100)
            PositionField(Me.lblTake, "d", 2, 7, 1, 0, 50)
            PositionLine(Me.lnTake, Me.lblTake)
            PositionField(Me.lblTakeUnit, "d", 2, 7, 2, 0, 50)
            PositionLine(Me.lnTakeUnit, Me.lblTakeUnit)

            'How often
            PositionField(Me.nmHowOften, "n", 3, 7, 1, 43, 100)
            PositionField(Me.lblTimesPerAmount, "d", 4, 7, 1, -16, 25)
            PositionLine(Me.lnTimesPerAmount, Me.lblTimesPerAmount)
            PositionField(Me.obTimesPer, "ob", 4, 7, 1, 0, 12)
            PositionField(Me.nmTimesPer, "n", 4, 7, 2, 102, 100)
            PositionField(Me.obEvery, "ob", 5, 7, 1, 0, 12)
            PositionField(Me.nmEvery, "n", 5, 7, 2, 64, 100)
            ' Set after PositionField, so this fixed width replaces whatever width that call left.
            Me.nmEvery.Width = 32
            PositionField(Me.lblEvery, "d", 5, 7, 1, 18, 25)
            PositionLine(Me.lnEvery, Me.lblEvery)
            PositionField(Me.lblEveryUnit, "d", 5, 7, 2, -29, 40)
            PositionLine(Me.lnEveryUnit, Me.lblEveryUnit)

            'For how long selection
            PositionField(Me.nmForHowLong, "n", 6, 7, 1, 43, 150)

            'For x Units
            PositionField(Me.obFor, "ob", 7, 7, 1, 0, 12)
            PositionField(Me.nmFor, "n", 7, 7, 2, 64, 30)
            PositionField(Me.lblForAmount, "d", 7, 7, 1, 3, 25)
            PositionLine(Me.lnForAmount, Me.lblForAmount)
            PositionField(Me.lblForUnit, "d", 7, 7, 2, -29, 40)
            PositionLine(Me.lnForUnit, Me.lblForUnit)

            'Until date
            PositionField(Me.obUntil, "ob", 8, 7, 1, 0, 12)
            PositionField(Me.nmUntil, "n", 8, 7, 2, 64, 40)
            PositionField(Me.lblEndDate, "d", 8, 7, 1, 11, 92)
            PositionLine(Me.lnEndDate, Me.lblEndDate)

            'Always
            PositionField(Me.obAlways, "ob", 9, 7, 1, 0, 12)
            PositionField(Me.nmAlways, "n", 9, 7, 2, 64, 100)

            'Options
            PositionField(Me.nmOptions, "n", 10, 7, 1, 43, 150)
            PositionField(Me.ckRemindMe, "ck", 11, 7, 1, 0, 100)
            PositionField(Me.ckScheduleAwake, "ck", 12, 7, 1, 0, 33)

            'Between Start time
            PositionField(Me.lblBetweenStartTime, "d", 12, 7, 1, 8, 42)
            PositionLine(Me.lnBetweenStartTime, Me.lblBetweenStartTime)
            ' The offset is computed from lblBetweenStartTime.Right, so this call only lands
            ' correctly after that label has been positioned above.
            PositionField(Me.nmTo, "n", 12, 7, 1, Me.lblBetweenStartTime.Right + 2, 22)

            'Between End Time
            PositionField(Me.lblBetweenEndTime, "d", 12, 7, 1, 84, 42)
            PositionLine(Me.lnBetweenEndTime, Me.lblBetweenEndTime)

            ' nmTo sits on row 12 between the two time labels. Bringing it to the front keeps it
            ' drawn over any control it overlaps.
            Me.nmTo.BringToFront()


            'Position Frame
            'Frames are green on some systems
            Me.Frame2.Location = New System.Drawing.Point(0, Me.FrameTop)
            ' The height reaches 6 pixels below the end-time label, which is on the last row of
            ' this tab.
            Me.Frame2.Size = New System.Drawing.Size(Me.TabControl1.TabPages(1).ClientSize.Width, Me.lblBetweenEndTime.Bottom + 6)
        End If

    End Sub

    ''' <summary>
    ''' Lays out the Refill tab in the same name, label and line pattern as the General tab, six
    ''' rows, guarded by its own Static flag.
    ''' </summary>
    Private Sub PositionFrame3Fields()
        Static Positioned As Object = False

        If Not Positioned Then
            Positioned = True

            'Tab 3 - Refill Tab
            'Refills Left
            PositionField(Me.nmRefills, "n", 1, 7, 1, 0, 100)
            PositionField(Me.lblRefills, "d", 1, 7, 1, 0, 100)
            PositionLine(Me.lnRefills, Me.lblRefills)

            'Refill Reminder
            PositionField(Me.nmRefillReminder, "n", 2, 7, 1, 0, 100)
            PositionField(Me.lblRefillReminder, "d", 2, 7, 1, 0, 100)
            PositionLine(Me.lnRefillReminder, Me.lblRefillReminder)

            'Refill By
            PositionField(Me.nmRefillBy, "n", 3, 7, 1, 0, 100)
            PositionField(Me.lblRefillBy, "d", 3, 7, 1, 0, 100)
            PositionLine(Me.lnRefillBy, Me.lblRefillBy)

            'Prescription ID
            PositionField(Me.nmPrescriptionID, "n", 4, 7, 1, 0, 100)
            PositionField(Me.lblPrescriptionID, "d", 4, 7, 1, 0, 100)
            PositionLine(Me.lnPrescriptionID, Me.lblPrescriptionID)

            'Origin Date
            PositionField(Me.nmOriginDate, "n", 5, 7, 1, 0, 100)
            PositionField(Me.lblOriginDate, "d", 5, 7, 1, 0, 100)
            PositionLine(Me.lnOriginDate, Me.lblOriginDate)

            'Date Filled
            PositionField(Me.nmDateFilled, "n", 6, 7, 1, 0, 100)
            PositionField(Me.lblDateFilled, "d", 6, 7, 1, 0, 100)
            PositionLine(Me.lnDateFilled, Me.lblDateFilled)

            'Position Frame
            'Frames are green on some systems
            Me.Frame3.Location = New System.Drawing.Point(0, Me.FrameTop)
            ' The width comes from the third tab page; the height ends 3 pixels below the Date
            ' Filled label.
            Me.Frame3.Size = New System.Drawing.Size(Me.TabControl1.TabPages(2).ClientSize.Width, Me.lblDateFilled.Bottom + 3)
        End If

    End Sub

    ''' <summary>
    ''' Moves a line to cover the bounds of its label. The line is hidden while Bds is assigned and
    ''' then shown again, so it ends up visible whatever its earlier state.
    ''' </summary>
    Private Sub PositionLine(ByRef ln As Line, ByRef lbl As System.Windows.Forms.Label)
        ln.Visible = False
        ln.Bds = lbl.Bounds
        ln.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the Prescription element whose Id attribute equals Id. When nothing matches,
    ''' bShouldReallyClose is still reset and an error box appears, but the controls keep the
    ''' previous item's contents.
    ''' </summary>
    Public Sub Display(ByRef oXML As System.Xml.XmlDocument, ByVal Id As String)
        Dim i As Integer


        bShouldReallyClose = False
        ' oNode is a form-level field. SaveOidList writes through it later, so it must hold the
        ' element being shown.
        oNode = XMLSupport.GetNodeByTagAttribValue(oXML, "Prescription", "Id", Id)


        If oNode Is Nothing Then
            MyResizeAvoidingMsgBox("Item not found.", MsgBoxStyle.OKOnly, "Error")
        Else
            ' Initialize the reminder array to 0
            For i = 0 To UBound(oidList)
                oidList(i) = 0
            Next

            ' Default toolbar state for a prescription without reminder ids.
            ' ProcessPrescriptionXMLNode swaps buttons 5 and 6 when Oid_List yields a positive
            ' count, so these assignments must come before it.
            Me.ToolBar1.Buttons(5).Enabled = True
            Me.ToolBar1.Buttons(6).Enabled = False


            ' Notes is cleared here because the node reader only sets it when a Notes element with
            ' text exists. The populatingForm flag is raised around the change, as it is during
            ' the rest of the population.
            populatingForm = True
            Me.Notes.Text = ""
            populatingForm = False


            ProcessPrescriptionXMLNode(oNode)


            ' Setup Status Bar
            SetupStatusBar()

            UpdatePrescriptionImage()

            ' Every successful Display opens on the first tab, whichever tab was selected for the
            ' previous item.
            TabControl1.SelectedIndex = 0
            Me.InputPanel1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies one element's attributes into the form, then walks its children recursively.
    ''' Attribute names are matched exactly; unknown names are ignored, and an absent attribute
    ''' leaves its control unchanged. The same Select runs for every nested element, so an attribute
    ''' such as Name on a child element would also overwrite lblName.
    ''' </summary>
    Private Sub ProcessPrescriptionXMLNode(ByVal oXMLNode As System.Xml.XmlNode)
        Dim i As Integer
        Dim oXMLAttribute As System.Xml.XmlAttribute
        Dim oXMLChildNode As System.Xml.XmlNode
        Dim sAttributeName As String


        populatingForm = True

        ' Only element nodes carry attributes. For other node types the attribute loop is skipped,
        ' but their children are still walked below.
        If oXMLNode.NodeType = XmlNodeType.Element Then
            For i = 0 To oXMLNode.Attributes.Count - 1
                oXMLAttribute = oXMLNode.Attributes(i)
                Select Case oXMLAttribute.Name

                    ' Tab 1


                    Case "Name"
                        lblName.Text = oXMLAttribute.Value
                    Case "Description"
                        lblDescription.Text = oXMLAttribute.Value
                    Case "Pharmacy"
                        lblPharmacy.Text = oXMLAttribute.Value
                    Case "Doctor"
                        lblDoctor.Text = oXMLAttribute.Value
                    Case "Patient"
                        lblPatient.Text = oXMLAttribute.Value
                    Case "Discard_After"
                        lblDiscardAfter.Text = oXMLAttribute.Value
                    Case "Status"
                        lblStatus.Text = oXMLAttribute.Value
                    Case "Manufacturer"
                        lblManufacturer.Text = oXMLAttribute.Value


                    ' Tab 2


                    'Start
                    Case "Start_Date"
                        lblStartDate.Text = oXMLAttribute.Value
                    Case "Start_Time"
                        lblStartTime.Text = oXMLAttribute.Value


                    'Take
                    Case "Take"
                        lblTake.Text = oXMLAttribute.Value
                    Case "Take_Unit"
                        lblTakeUnit.Text = oXMLAttribute.Value


                    'How Often = Times Per
                    Case "Times_Per"
                        lblTimesPerAmount.Text = oXMLAttribute.Value
                    Case "Every"
                        lblEvery.Text = oXMLAttribute.Value
                    Case "Every_Unit"
                        lblEveryUnit.Text = oXMLAttribute.Value


                    'For how long
                    'How long = For x Units
                    Case "For_Amount"
                        lblForAmount.Text = oXMLAttribute.Value
                    Case "For_Unit"
                        lblForUnit.Text = oXMLAttribute.Value


                    'How long = Until date
                    Case "End_Date"
                        lblEndDate.Text = oXMLAttribute.Value

                    'Options
                    Case "Remind_Me"
                        ' CBool accepts "True"/"False" or numeric text. Any other value throws an
                        ' InvalidCastException out of this method, with populating left
                        ' unfinished.
                        ckRemindMe.Checked = CBool(oXMLAttribute.Value)

                    Case "Schedule_Awake"
                        ckScheduleAwake.Checked = CBool(oXMLAttribute.Value)


                    'Between time
                    Case "Between_Start_Time"
                        lblBetweenStartTime.Text = oXMLAttribute.Value
                    Case "Between_End_Time"
                        lblBetweenEndTime.Text = oXMLAttribute.Value

                    ' Exactly one of the three option buttons ends up selected. "For" and "Until"
                    ' choose their own buttons, and every other value selects Always.
                    Case "How_Long_Type"
                        If oXMLAttribute.Value = "For" Then
                            ' For
                            SetOptionButton(Me.obFor, True)
                            SetOptionButton(Me.obUntil, False)
                            SetOptionButton(Me.obAlways, False)
                        ElseIf oXMLAttribute.Value = "Until" Then
                            ' Until
                            SetOptionButton(Me.obFor, False)
                            SetOptionButton(Me.obUntil, True)
                            SetOptionButton(Me.obAlways, False)
                        Else
                            ' Always
                            SetOptionButton(Me.obFor, False)
                            SetOptionButton(Me.obUntil, False)
                            SetOptionButton(Me.obAlways, True)
                        End If

                    ' Only "Every" selects obEvery; any other value selects the Times Per button.
                    Case "How_Often_Type"
                        If oXMLAttribute.Value = "Every" Then
                            ' Every
                            SetOptionButton(Me.obEvery, True)
                            SetOptionButton(Me.obTimesPer, False)
                        Else
                            ' Times Per
                            SetOptionButton(Me.obEvery, False)
                            SetOptionButton(Me.obTimesPer, True)
                        End If


                    ' Tab 3


                    'Refill Stuff
                    Case "Refills"
                        lblRefills.Text = oXMLAttribute.Value
                    Case "Refill_By"
                        lblRefillBy.Text = oXMLAttribute.Value
                    Case "Refill_Reminder"
                        lblRefillReminder.Text = oXMLAttribute.Value
                    Case "Prescription_ID"
                        lblPrescriptionID.Text = oXMLAttribute.Value
                    Case "Origin_Date"
                        lblOriginDate.Text = oXMLAttribute.Value
                    Case "Date_Filled"
                        lblDateFilled.Text = oXMLAttribute.Value
                End Select
            Next i
        End If


        ' Look for child content
        For Each oXMLChildNode In oXMLNode.ChildNodes

            ' Children with content are handled first by recursion, then text nodes are matched by
            ' their parent's name. Example: for <Prescription><Notes>abc</Notes></Prescription>,
            ' the Notes element recurses, and in that call the text node abc has parent Notes, so
            ' Notes.Text becomes abc. The outer loop then skips Notes itself because it is not a
            ' text node.
            If oXMLChildNode.ChildNodes.Count > 0 Then
                ' Recurse
                ProcessPrescriptionXMLNode(oXMLChildNode)
            End If

            'process value
            If oXMLChildNode.NodeType = XmlNodeType.Text Then
                ' A text node has no name of its own, so the owning element's name decides where
                ' the value goes.
                sAttributeName = oXMLChildNode.ParentNode.Name

                If sAttributeName = "Notes" Then
                    Notes.Text = oXMLChildNode.Value
                ElseIf sAttributeName = "Oid_List" Then

                    ' ReadOidList receives the raw text. A positive return overrides the defaults
                    ' Display set, disabling button 5 and enabling button 6.
                    If ReadOidList(oXMLChildNode.Value) > 0 Then
                        Me.ToolBar1.Buttons(5).Enabled = False
                        Me.ToolBar1.Buttons(6).Enabled = True
                    End If
                End If
            End If
        Next

        populatingForm = False
    End Sub

    ''' <summary>
    ''' Writes the positive entries of oidList back to the Oid_List element of the displayed node,
    ''' comma-separated in array order. It goes through SaveElement with the global document and
    ''' gFileName, and zero entries are skipped. Example: {5, 0, 9} adds "5" at index 0, nothing at
    ''' index 1 and ",9" at index 2, giving "5,9".
    ''' </summary>
    Public Sub SaveOidList()
        Dim i As Integer
        Dim newOidList As String


        ' Write reminder index to RX XML file
        For i = 0 To UBound(oidList)

            ' Add comma to separate rows
            If i > 0 And oidList(i) > 0 Then
                newOidList = newOidList & ","
            End If

            ' Save Oid value
            If oidList(i) > 0 Then
                newOidList = newOidList & CStr(oidList(i))
            End If

        Next

        ' Save new OidList value
        SaveElement(gXML, oNode, "Oid_List", newOidList, gFileName)

    End Sub

End Class
