Module TreeSupport

    Public Sub SortTreeNodes(ByRef theNodes As TreeNodeCollection)
        ' An empty collection gives Count - 1 = -1, so the array is empty and the sort loop never
        ' runs.
        Dim nodeArray(theNodes.Count - 1) As TreeNode

        ' Copy the nodes to be sorted to the nodeArray which we will sort.
        theNodes.CopyTo(nodeArray, 0)

        ' Sort the treenode array
        SortTreeNodesArray(nodeArray)

        ' Clear current nodes and add the sorted nodes.
        theNodes.Clear()

        ' The same node objects are added back, so their child nodes stay attached.
        theNodes.AddRange(nodeArray)
    End Sub

    ''' <summary>
    ''' This is a bubble sort, case-insensitive through ToUpper. Only strictly greater pairs swap,
    ''' so equal texts keep their order.
    ''' </summary>
    Public Sub SortTreeNodesArray(ByRef theNodes() As TreeNode)
        Dim intSwapCount As Integer = 1
        Dim intIndex As Integer
        Dim objTempNode As New TreeNode

        'Repeat until a pass makes no swaps;
        'then the array is sorted in alphabetical order.
        Do While intSwapCount > 0
            ' intSwapCount counts the swaps in one pass.
            intSwapCount = 0
            For intIndex = 0 To UBound(theNodes) - 1

                'This will sort strings.  Make this
                'comparison with what ever you like
                'to change the sort.
                If theNodes(intIndex).Text.ToUpper > _
                   theNodes(intIndex + 1).Text.ToUpper Then
                    objTempNode = theNodes(intIndex)
                    theNodes(intIndex) = theNodes(intIndex + 1)
                    theNodes(intIndex + 1) = objTempNode
                    intSwapCount = intSwapCount + 1
                End If
            Next
        Loop
    End Sub
End Module
