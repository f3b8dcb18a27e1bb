' Builds a tree of filter criteria from an XML file, lets the user toggle each node by clicking
' its image, and reports the resulting key-to-state map through FilterSelectionChanged.
' InitTreeView must run first: it creates the shared dictionary, fills the tree through the
' recursive AddNode and raises the first event. Image index 1 marks an included node, 0 an
' excluded one, and 2 a parent whose children disagree. The mouse handler moves these states down
' and up the tree, and AddRemoveToFilterList turns them into dictionary values.
Imports System.Xml

Public Class FilterCriteriaTreeViewUserControl

    ''' <summary>
    ''' Raised after the initial build and after every toggle; the handler receives the same
    ''' dictionary instance each time.
    ''' </summary>
    Public Event FilterSelectionChanged(ByVal filterList As Dictionary(Of String, String))
    ''' <summary>
    ''' Holds only the ten keys "1" to "10" added in InitTreeView, with values stored as the text
    ''' form of a Boolean, "True" or "False". It is Nothing until InitTreeView runs, so the other
    ''' methods depend on that call coming first.
    ''' </summary>
    Private _selectedFilter As Dictionary(Of String, String)

#Region "TreeView Events"

    ''' <summary>
    ''' Copies a node's image state to its direct children only, and only when that state is 0 or 1,
    ''' so a mixed (2) node leaves its children alone.
    ''' </summary>
    Private Sub CheckChilds(ByVal node As TreeNode)
        If node.GetNodeCount(True) > 0 AndAlso (node.ImageIndex = 1 Or node.ImageIndex = 0) Then
            For Each n As TreeNode In node.Nodes
                n.ImageIndex = node.ImageIndex
            Next
        End If
    End Sub

    ''' <summary>
    ''' A node whose name is one of the dictionary keys gets its value from its image, with 0 giving
    ''' "False" and 1 or 2 giving "True", and its children are then not visited. A node with any
    ''' other name is skipped and its descendants are searched instead, so names outside the ten
    ''' keys never add entries.
    ''' </summary>
    Private Sub AddRemoveToFilterList(ByVal node As TreeNode)
        If _selectedFilter.ContainsKey(node.Name) Then
            If node.ImageIndex = 0 Then
                _selectedFilter.Item(node.Name) = False
            Else
                _selectedFilter.Item(node.Name) = True
            End If
        ElseIf node.GetNodeCount(True) > 0 Then
            For Each child As TreeNode In node.Nodes
                AddRemoveToFilterList(child)
            Next
        End If
    End Sub

#End Region

#Region "TreeView Builder"

    Public Sub InitTreeView()
        Dim strFileName As String
        Try

            ' The dictionary is rebuilt before the file is loaded, so a failed load leaves ten
            ' "False" entries and raises no event.
            _selectedFilter = New Dictionary(Of String, String)
            _selectedFilter.Add("1", False)
            _selectedFilter.Add("2", False)
            _selectedFilter.Add("3", False)
            _selectedFilter.Add("4", False)
            _selectedFilter.Add("5", False)
            _selectedFilter.Add("6", False)
            _selectedFilter.Add("7", False)
            _selectedFilter.Add("8", False)
            _selectedFilter.Add("9", False)
            _selectedFilter.Add("10", False)

            Dim xmlDoc As New XmlDocument
            treXml.CheckBoxes = False
            treXml.ImageList = frmMain.ImageList2

            ' The XML is read from a fixed subfolder of the application's base directory; a
            ' missing file or folder reaches the general Exception handler below.
            strFileName = AppDomain.CurrentDomain.BaseDirectory & "_WinCC_DB_Filter\FilterCriteria.xml"
            xmlDoc.Load(strFileName)
            treXml.Nodes.Clear()
            ' The root tree node is named after the document element and labelled "Filter
            ' Criteria"; state 1 starts it included before AddNode hangs one tree node per XML
            ' child beneath it.
            treXml.Nodes.Add(xmlDoc.DocumentElement.Name)
            Dim mn As TreeNode = treXml.Nodes(0)
            mn.Text = "Filter Criteria"
            mn.ImageIndex = 1
            AddNode(xmlDoc.DocumentElement, mn)
            treXml.ExpandAll()
            treXml.Refresh()

            ' Every built node starts at state 1, so after this pass each key found in the tree
            ' reads "True", while keys absent from the XML stay "False".
            For Each tNode As TreeNode In treXml.Nodes
                AddRemoveToFilterList(tNode)
            Next

            RaiseEvent FilterSelectionChanged(_selectedFilter)

        Catch xex As XmlException
            MessageBox.Show(xex.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the XML depth-first, turning each child into a tree node whose Text comes from its
    ''' description attribute and whose Name comes from its key attribute; the Name is what
    ''' AddRemoveToFilterList matches. Every child must carry both attributes, otherwise the lookup
    ''' fails and the exception ends in InitTreeView's handler.
    ''' </summary>
    Private Sub AddNode(ByVal inXmlNode As XmlNode, ByVal inTreeNode As TreeNode)

        Dim xNode As XmlNode
        Dim nodeList As XmlNodeList
        Dim i As Integer
        If inXmlNode.HasChildNodes Then
            nodeList = inXmlNode.ChildNodes
            For i = 0 To nodeList.Count - 1
                xNode = inXmlNode.ChildNodes(i)
                Dim t As New TreeNode
                t.Text = xNode.Attributes("description").Value
                t.Name = xNode.Attributes("key").Value

                inTreeNode.Nodes.Add(t)
                t.ImageIndex = 1

                AddNode(xNode, t)
            Next
        Else
            ' A leaf re-reads its own attributes onto the tree node it was given. For nodes built
            ' above this repeats the same values, but for a childless document element it replaces
            ' the root's "Filter Criteria" label.
            If inXmlNode.Attributes.Count > 0 Then
                inTreeNode.Text = inXmlNode.Attributes("description").Value
                inTreeNode.Name = inXmlNode.Attributes("key").Value
            End If
        End If
    End Sub
#End Region

#Region "TreeView Events"

    ''' <summary>
    ''' Keeps the selection image equal to the state image, so selecting a node does not change the
    ''' icon shown.
    ''' </summary>
    Private Sub treXml_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treXml.AfterSelect
        Dim trSender As TreeView = CType(sender, TreeView)
        trSender.SelectedNode.SelectedImageIndex = trSender.SelectedNode.ImageIndex
        trSender.Refresh()
    End Sub

    ''' <summary>
    ''' Syncs the node that is about to lose selection before the new one is chosen.
    ''' </summary>
    Private Sub treXml_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treXml.BeforeSelect
        Dim trSender As TreeView = CType(sender, TreeView)
        If Not trSender.SelectedNode Is Nothing Then
            trSender.SelectedNode.SelectedImageIndex = trSender.SelectedNode.ImageIndex
        End If

    End Sub

    Private Sub treXml_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treXml.MouseDown
        Dim trSender As TreeView = CType(sender, TreeView)
        Dim tnClicked As TreeNode = trSender.GetNodeAt(e.X, e.Y)
        Dim canCheck As Boolean
        If tnClicked Is Nothing = False Then

            ' The hit area is the 16-pixel-wide strip just left of the label, where the image is
            ' drawn. With Bounds.X = 40 it spans X from 23 to 38.
            Dim r As Rectangle = tnClicked.Bounds
            r.X -= 17
            r.Width = 16
            If r.Contains(e.X, e.Y) Then
                ' Clicking an excluded or mixed node includes it, and clicking an included node
                ' excludes it.
                If tnClicked.ImageIndex = 0 Or tnClicked.ImageIndex = 2 Then
                    tnClicked.ImageIndex = 1
                Else
                    tnClicked.ImageIndex = 0
                End If
                If tnClicked.IsSelected Then
                    tnClicked.SelectedImageIndex = tnClicked.ImageIndex
                End If
                ' The new state is pushed to children and grandchildren only; deeper levels keep
                ' their old image.
                If tnClicked.GetNodeCount(True) > 0 Then
                    For Each tNode As TreeNode In tnClicked.Nodes
                        tNode.ImageIndex = tnClicked.ImageIndex
                        If tNode.GetNodeCount(False) > 0 Then
                            For Each tChildNode As TreeNode In tNode.Nodes
                                tChildNode.ImageIndex = tNode.ImageIndex
                            Next
                        End If
                    Next

                    ' The parent takes the shared state when all its children agree and becomes
                    ' mixed otherwise; children at 1, 1, 0 give the parent 2. Only the immediate
                    ' parent is recomputed, not the ancestors above it.
                    If Not tnClicked.Parent Is Nothing Then
                        canCheck = True
                        For Each tNode As TreeNode In tnClicked.Parent.Nodes
                            If tNode.ImageIndex = tnClicked.ImageIndex Then
                            Else
                                canCheck = False
                                Exit For
                            End If
                        Next
                        If canCheck Then
                            tnClicked.Parent.ImageIndex = tnClicked.ImageIndex
                        Else
                            tnClicked.Parent.ImageIndex = 2
                        End If
                    End If
                ElseIf Not tnClicked.Parent Is Nothing Then
                    canCheck = True
                    For Each tNode As TreeNode In tnClicked.Parent.Nodes
                        If tNode.ImageIndex = tnClicked.ImageIndex Then
                        Else
                            canCheck = False
                            Exit For
                        End If
                    Next
                    If canCheck Then
                        tnClicked.Parent.ImageIndex = tnClicked.ImageIndex
                    Else
                        tnClicked.Parent.ImageIndex = 2
                    End If
                End If
                treXml.Refresh()

                ' Re-derives every key from the updated images and reports the same dictionary
                ' again.
                For Each tNode As TreeNode In treXml.Nodes
                    AddRemoveToFilterList(tNode)
                Next
                RaiseEvent FilterSelectionChanged(_selectedFilter)

            End If
        End If
    End Sub
#End Region

End Class
