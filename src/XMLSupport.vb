' Helpers that read and edit an XmlDocument in memory, mostly by finding elements with
' GetElementsByTagName, which searches the whole document in document order, and matching on an
' attribute value. The editing routines change the caller's document and then write all of it back
' to the given file path, so the file mirrors the document after each edit. AddElementWithText and
' addAttribute only change the document and are the building blocks the saving routines call. The
' getListOfNames overloads copy attribute values into a caller's array, leaving out elements where
' reading or converting the value fails.
Imports System.Xml
Module XMLSupport
    ''' <summary>
    ''' Sets attributeName on oElement to newValue, creating the attribute when it is absent, then
    ''' saves the whole document to fileName.
    ''' </summary>
    Public Sub SaveAttribute(ByRef oXML As XmlDocument, ByRef oElement As XmlElement, ByVal attributeName As String, ByVal newValue As String, ByVal fileName As String)
        Dim oAttrib As Xml.XmlAttribute
        On Error Resume Next
        ' Clearing first makes Err.Number reflect only the lookup and assignment below, not an
        ' error left over from earlier code.
        Err.Clear()
        oAttrib = oElement.Attributes.GetNamedItem(attributeName)
        oAttrib.Value = newValue
        ' A missing attribute leaves oAttrib as Nothing, so the assignment above raises an error
        ' that On Error Resume Next swallows; that error is the only route into addAttribute.
        ' Errors in adding and saving reach the caller.
        If Err.Number <> 0 Then
            On Error GoTo 0
            addAttribute(oXML, oElement.Attributes, attributeName, newValue)
        End If
        ' With error handling switched off before Save, a failed write raises to the caller
        ' instead of being skipped silently.
        On Error GoTo 0
        oXML.Save(fileName)
    End Sub
    ''' <summary>
    ''' Puts newValue into each direct child named elementName, or appends a new child holding it
    ''' when none exists, then saves. When a match already has children, only the Value of its first
    ''' child node is overwritten.
    ''' </summary>
    Public Sub SaveElement(ByRef oXML As XmlDocument, ByRef oElement As XmlElement, ByVal elementName As String, ByVal newValue As String, ByVal fileName As String)
        Dim done As Boolean
        Dim oChildElement As XmlNode
        done = False
        ' The loop does not exit on a match, so every direct child with this name gets the value,
        ' and grandchildren are never searched.
        For Each oChildElement In oElement.ChildNodes
            If oChildElement.Name = elementName Then
                If oChildElement.HasChildNodes Then
                    oChildElement.ChildNodes(0).Value = newValue
                Else
                    ' A matching child with no content gets a new text node, so an empty element
                    ' like Name becomes Name holding newValue.
                    Dim newData As XmlNode = oXML.CreateNode(XmlNodeType.Text, "", "", "")
                    newData.Value = newValue
                    oChildElement.AppendChild(newData)
                End If
                done = True
            End If
        Next
        If Not (done) Then
            AddElementWithText(oXML, oElement, elementName, newValue)
        End If
        oXML.Save(fileName)
    End Sub
    ''' <summary>
    ''' Builds an elementName element holding text and appends it as the last child of Parent; it
    ''' does not save.
    ''' </summary>
    Public Sub AddElementWithText(ByRef oXML As XmlDocument, ByRef Parent As XmlNode, ByVal elementName As String, ByVal text As String)
        Dim NewElement As XmlElement
        Dim TextElement As XmlNode
        NewElement = oXML.CreateElement(elementName)                    ' Node 1
        TextElement = oXML.CreateNode(XmlNodeType.Text, "", "", "")     ' Node 2
        TextElement.Value = text
        NewElement.AppendChild(TextElement)
        Parent.AppendChild(NewElement)
    End Sub
    ''' <summary>
    ''' SetNamedItem replaces any attribute already named attrName, so a repeat call overwrites the
    ''' value instead of adding a duplicate; nothing is saved here.
    ''' </summary>
    Public Sub addAttribute(ByRef oDoc As XmlDocument, ByRef nodeMap As XmlAttributeCollection, ByVal attrName As String, ByVal attrValue As String)
        Dim oAttribute As XmlAttribute
        oAttribute = oDoc.CreateAttribute(attrName)        'create attribute
        oAttribute.Value = attrValue
        nodeMap.SetNamedItem(oAttribute)        'add attribute to element nodeMap
    End Sub
    ''' <summary>
    ''' Removes the first tagName element whose idName attribute equals idValue and saves only when
    ''' one was removed, so a miss leaves the file untouched.
    ''' </summary>
    Public Sub DeleteElement(ByRef oXML As XmlDocument, ByVal xmlFile As String, ByVal tagName As String, ByVal idName As String, ByVal idValue As String)
        Dim oNode As XmlNode
        Dim oElements As XmlNodeList
        Dim isFound As Boolean = False
        Dim I As Long
        oElements = oXML.GetElementsByTagName(tagName)
        ' Each element checked before the match must carry idName, because a missing one leaves
        ' oNode as Nothing and reading its Value raises.
        For I = 0 To oElements.Count - 1
            oNode = oElements.Item(I).Attributes.GetNamedItem(idName)
            If oNode.Value = idValue Then
                isFound = True
                Exit For
            End If
        Next
        If isFound Then
            oElements.Item(I).ParentNode.RemoveChild(oElements.Item(I))
            oXML.Save(xmlFile)
        End If
    End Sub
    ''' <summary>
    ''' Appends an empty tagName element carrying idName=idValue under the first parentElementName
    ''' element, then saves. At least one parent must exist, since Item(0) on an empty list gives
    ''' Nothing and AppendChild on it raises.
    ''' </summary>
    Public Sub AddElement(ByRef oXML As XmlDocument, ByVal xmlFile As String, ByVal parentElementName As String, ByVal tagName As String, ByVal idName As String, ByVal idValue As String)
        Dim newElement As XmlElement
        Dim aNode As XmlNode
        Dim xnl As XmlNodeList
        xnl = oXML.GetElementsByTagName(parentElementName)
        aNode = xnl.Item(0)
        newElement = oXML.CreateElement(tagName)
        aNode.AppendChild(newElement)    'can add attributes afterwards
        addAttribute(oXML, newElement.Attributes, idName, idValue)
        oXML.Save(xmlFile)
    End Sub
    ''' <summary>
    ''' Adds increment to the Count attribute of the first elementName element, writes it back
    ''' through SaveAttribute to gFileName and returns the new total; Count="4" with increment 1
    ''' writes "5" and returns 5.
    ''' </summary>
    Public Function incrementElementCount(ByRef oXML As XmlDocument, ByVal elementName As String, ByVal increment As Long) As Long
        Dim xnl As XmlNodeList
        Dim oNode As XmlNode
        Dim oAttribute As XmlAttribute
        Dim currentCount As Long
        xnl = oXML.GetElementsByTagName(elementName)
        oNode = xnl.Item(0)
        On Error Resume Next
        Err.Clear()
        oAttribute = oNode.Attributes.GetNamedItem("Count")
        ' A missing Count attribute raises no error here, but the CInt line then fails under
        ' Resume Next and currentCount keeps its default 0, so a first call with increment 1
        ' writes Count="1".
        If Err.Number Then
            currentCount = 0
        Else
            currentCount = CInt(oAttribute.Value)
        End If
        ' Resume Next is still active, so an error raised from SaveAttribute, including a failed
        ' save, is swallowed and the incremented total is still returned.
        SaveAttribute(oXML, CType(oNode, XmlElement), "Count", CStr(currentCount + increment), gFileName)
        Return currentCount + increment
    End Function
    ''' <summary>
    ''' Failed reads are packed out by writing each value at I - errorCount. With three elements
    ''' where the middle lacks the attribute, the third value goes into A(1), A is trimmed to two
    ''' slots, and 2 is returned.
    ''' </summary>
    Public Function getListOfNames(ByRef oXML As XmlDocument, ByVal elementName As String, ByVal attributeName As String, ByRef A() As String) As Integer
        'Routine returns a list of attibute values in the array A 
        Dim I As Integer
        Dim n As Integer
        Dim xnl As XmlNodeList
        Dim bErr As Boolean
        Dim errorCount As Integer
        Dim newName As String
        errorCount = 0
        bErr = False
        xnl = oXML.GetElementsByTagName(elementName)
        ' With no matching elements this gives an empty array, the loop is skipped and 0 is
        ' returned.
        ReDim A(xnl.Count - 1)
        For I = 0 To xnl.Count - 1
            bErr = False
            Try
                newName = xnl.Item(I).Attributes.GetNamedItem(attributeName).Value
            Catch x As Exception
                bErr = True
            End Try
            If bErr Then
                errorCount += 1
            Else
                A(I - errorCount) = newName
            End If
        Next
        If errorCount > 0 Then ReDim Preserve A(xnl.Count - 1 - errorCount)
        n = xnl.Count - errorCount
        Return n        'return number of elements
    End Function
    ''' <summary>
    ''' Same packing as the String version, but a value CInt cannot convert is skipped the same way
    ''' as a missing attribute.
    ''' </summary>
    Public Function getListOfNames(ByRef oXML As XmlDocument, ByVal elementName As String, ByVal attributeName As String, ByRef A() As Integer) As Integer
        'Routine returns a list of attibute values in the array A 
        Dim I As Integer
        Dim n As Integer
        Dim xnl As XmlNodeList
        Dim bErr As Boolean
        Dim errorCount As Integer
        Dim newValue As Integer
        errorCount = 0
        bErr = False
        xnl = oXML.GetElementsByTagName(elementName)
        ReDim A(xnl.Count - 1)
        For I = 0 To xnl.Count - 1
            bErr = False
            Try
                newValue = CInt(xnl.Item(I).Attributes.GetNamedItem(attributeName).Value)
            Catch x As Exception
                bErr = True
            End Try
            If bErr Then
                errorCount += 1
            Else
                A(I - errorCount) = newValue
            End If
        Next
        If errorCount > 0 Then ReDim Preserve A(xnl.Count - 1 - errorCount)
        n = xnl.Count - errorCount
        Return n        'return number of elements
    End Function
    ''' <summary>
    ''' Same packing again using CDbl, which parses by the current culture, so decimal separators
    ''' follow the machine's settings.
    ''' </summary>
    Public Function getListOfNames(ByRef oXML As XmlDocument, ByVal elementName As String, ByVal attributeName As String, ByRef A() As Double) As Integer
        'Routine returns a list of attibute values in the array A 
        Dim I As Integer
        Dim n As Integer
        Dim xnl As XmlNodeList
        Dim bErr As Boolean
        Dim errorCount As Integer
        Dim newValue As Double
        errorCount = 0
        bErr = False
        xnl = oXML.GetElementsByTagName(elementName)
        ReDim A(xnl.Count - 1)
        For I = 0 To xnl.Count - 1
            bErr = False
            Try
                newValue = CDbl(xnl.Item(I).Attributes.GetNamedItem(attributeName).Value)
            Catch x As Exception
                bErr = True
            End Try
            If bErr Then
                errorCount += 1
            Else
                A(I - errorCount) = newValue
            End If
        Next
        If errorCount > 0 Then ReDim Preserve A(xnl.Count - 1 - errorCount)
        n = xnl.Count - errorCount
        Return n        'return number of elements
    End Function
    ''' <summary>
    ''' Replaces attributeName values equal to oldValue with newValue and always saves. The returned
    ''' Counter counts elements that have the attribute, not those changed: three carriers with one
    ''' match return 3.
    ''' </summary>
    Public Function UpdateNameValue(ByRef oXML As XmlDocument, ByVal aFile As String, ByVal elementName As String, ByVal attributeName As String, ByVal oldValue As String, ByVal newValue As String) As Integer
        Dim Counter As Integer = 0
        Dim I As Integer
        Dim xnl As XmlNodeList
        Dim aNode As XmlNode
        xnl = oXML.GetElementsByTagName(elementName)
        For I = 0 To xnl.Count - 1
            aNode = xnl.Item(I).Attributes.GetNamedItem(attributeName)
            If Not aNode Is Nothing Then
                If aNode.Value = oldValue Then aNode.Value = newValue
                Counter += 1
            End If
        Next
        oXML.Save(aFile)
        Return Counter
    End Function
    ''' <summary>
    ''' Returns the first tag element whose attribName equals attribVal, or Nothing. Every element
    ''' checked before the match must have attribName, or reading Value on Nothing raises.
    ''' </summary>
    Public Function GetNodeByTagAttribValue(ByRef oXML As XmlDocument, ByVal tag As String, ByVal attribName As String, ByVal attribVal As String) As XmlNode
        'based on tag and attribute/value pair return node (or error)
        Dim found As Boolean = False
        Dim i As Integer
        Dim oNodes As XmlNodeList
        Dim oElement As XmlNode
        oNodes = oXML.GetElementsByTagName(tag)
        For i = 0 To oNodes.Count - 1
            If oNodes.Item(i).Attributes.GetNamedItem(attribName).Value = attribVal Then
                oElement = oNodes.Item(i)
                found = True
                Exit For
            End If
        Next
        If Not found Then oElement = Nothing
        Return oElement
    End Function
    ''' <summary>
    ''' Returns the first element named tag in document order, or Nothing when the document has
    ''' none.
    ''' </summary>
    Public Function GetNodeByTag(ByRef oXML As XmlDocument, ByVal tag As String) As XmlNode
        Dim oNodes As XmlNodeList
        oNodes = oXML.GetElementsByTagName(tag)
        Dim oElement As XmlNode
        If oNodes.Count > 0 Then
            oElement = oNodes.Item(0)
        Else
            oElement = Nothing
        End If
        Return oElement
    End Function
    ''' <summary>
    ''' Only direct children are scanned and the loop never exits early, so when several children
    ''' share the name, the last one with content supplies the result. It returns an empty string
    ''' when no such child has content.
    ''' </summary>
    Public Function GetElementText(ByRef oNode As XmlNode, ByVal ElementName As String) As String
        'Function takes a node that has element text as said elementName.  It then 
        'extracts that text
        Dim found As Boolean = False
        Dim I As Integer
        Dim r As String
        If oNode.HasChildNodes Then
            For I = 0 To oNode.ChildNodes.Count - 1
                If oNode.ChildNodes(I).Name = ElementName Then
                    If oNode.ChildNodes(I).HasChildNodes Then
                        r = oNode.ChildNodes(I).ChildNodes(0).Value
                        found = True
                    End If
                End If
            Next
        End If
        If Not found Then
            Return ""
        Else
            Return r
        End If
    End Function

End Module
