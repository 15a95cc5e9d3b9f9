Namespace TAPCommon.TAPControls

    Friend Class TAPFolderDef

        Public Delegate Sub SubfolderNodeSelectedEventHandler(ByVal nodeSelected As TreeNode)
        Public Delegate Sub AddFolderClickedEventHandler()
        Public Delegate Sub DeleteFolderClickedEventHandler()
        Public Delegate Sub SubfolderDeleteKeyPressedEventHandler()

        ''' <summary>
        ''' This event is fired when the user selects a node
        ''' </summary>
        Public Event SubfolderNodeSelected As SubfolderNodeSelectedEventHandler

        ''' <summary>
        ''' This event is fired when the user clicks the "Add Folder" button
        ''' </summary>
        Public Event AddFolderClicked As AddFolderClickedEventHandler

        ''' <summary>
        ''' This event is fired when the user wishes to delete a node
        ''' </summary>
        Public Event DeleteFolderClicked As DeleteFolderClickedEventHandler

        ''' <summary>
        ''' This event is fired when the user presses the "Delete" key while a subfolder is selected
        ''' </summary>
        Public Event SubfolderDeleteKeyPressed As SubfolderDeleteKeyPressedEventHandler


        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.SuspendLayout()
            ' Everything starts disabled until the host calls EnableControls or adds a node.
            addFolderButton.Enabled = False
            deleteFolderButton.Enabled = False
            subfolderTreeview.Enabled = False
            ' Keeps the selected node highlighted while focus is on the buttons, since Delete
            ' Folder acts on the selection.
            subfolderTreeview.HideSelection = False
            subfolderTreeview.ImageList = folderDefImageList
            Me.ResumeLayout()

        End Sub

        ''' <summary>
        ''' Update the caption displayed on the Add button
        ''' </summary>
        ''' <value>The text to display on the button</value>
        Public WriteOnly Property AddButtonCaption() As String
            Set(ByVal value As String)
                ' This replaces the "#Add Folder" text set in the designer.
                addFolderButton.Text = value
            End Set
        End Property


        ''' <summary>
        ''' Update the caption displayed on the Delete button
        ''' </summary>
        ''' <value>The text to display on the button</value>
        Public WriteOnly Property DeleteButtonCaption() As String
            Set(ByVal value As String)
                ' This replaces the "#Delete Folder" text set in the designer.
                deleteFolderButton.Text = value
            End Set
        End Property


        ''' <summary>
        ''' Return the treeview containing the subfolders so a parent can add nodes, rearrange, etc
        ''' </summary>
        ''' <value>The subfolder treeview</value>
        Public ReadOnly Property Subfolders() As System.Windows.Forms.TreeView
            Get
                ' Hosts can change nodes directly through this tree. The button and tree Enabled
                ' states are only updated by AddNewNode, DeleteNode and EnableControls.
                Return subfolderTreeview
            End Get
        End Property


        ''' <summary>
        ''' Handle the click event on the Add button by firing an AddFolderClicked event
        ''' </summary>
        ''' <param name="sender">The object that caused this event</param>
        ''' <param name="e">The EventArgs for the click event</param>
        Private Sub addFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addFolderButton.Click

            ' Fire the add folder event
            RaiseEvent AddFolderClicked()

        End Sub


        ''' <summary>
        ''' Handle the click event on the Delete button by firing a DeleteFolderClicked event
        ''' </summary>
        ''' <param name="sender">The object that caused this event</param>
        ''' <param name="e">The EventArgs for the click event</param>
        Private Sub deleteFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteFolderButton.Click

            ' Fire the delete folder event
            RaiseEvent DeleteFolderClicked()

        End Sub


        ''' <summary>
        ''' Handle the AfterSelect event for the subfolder treeview,
        ''' which is fired when the user selects a node. In response to this event,
        ''' fire a SubfolderNodeSelected event
        ''' </summary>
        ''' <param name="sender">The object that caused this event</param>
        ''' <param name="e">The EventArgs for the after select event</param>
        Private Sub subfolderTreeview_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles subfolderTreeview.AfterSelect

            ' Fire the event
            RaiseEvent SubfolderNodeSelected(e.Node)

        End Sub


        ''' <summary>
        ''' Handle the KeyUp event, firing a SubfolderDeleteKeyPressed event when the key is "Delete"
        ''' </summary>
        ''' <param name="sender">The object that caused this event</param>
        ''' <param name="e">The EventArgs for the KeyUp event</param>
        Private Sub subfolderTreeview_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles subfolderTreeview.KeyUp

            ' This only notifies the host. Removing the node is left to the host, for example
            ' through DeleteNode.
            If e.KeyCode = Keys.Delete Then
                ' Fire the event
                RaiseEvent SubfolderDeleteKeyPressed()
            End If

        End Sub


        ''' <summary>
        ''' Add a new node to the list of subfolders. This node is added as a child of the
        ''' highest level leaf node in the tree (i.e. the deepest node in the farthest to the
        ''' right branch)
        ''' </summary>
        ''' <param name="nodeText">The text to display in the new node</param>
        ''' <param name="tag">The object to store in the new node's Tag</param>
        Public Sub AddNewNode(ByVal nodeText As String, ByVal tag As Object)

            ' Since we are adding a node, ensure the tree is enabled
            subfolderTreeview.Enabled = True

            ' The Tag is set before the node is selected. Selecting it raises AfterSelect, so
            ' hosts get SubfolderNodeSelected for the new node, with its Tag in place, before this
            ' method returns.
            Dim newNodeKey As String
            Dim newNode As TreeNode

            ' If there are no nodes in the tree
            If subfolderTreeview.Nodes.Count = 0 Then

                ' Create the root node
                newNodeKey = "0"
                ' Image index 0 is the only image in folderDefImageList, which the constructor
                ' assigns to the tree.
                newNode = subfolderTreeview.Nodes.Add(newNodeKey, nodeText, 0)

            Else

                ' A previous root node exists

                ' Get the current hightest level leaf node
                Dim highestLevelLeafNode As TreeNode
                ' The tree is known to be non-empty here, so this never returns Nothing.
                highestLevelLeafNode = GetLeafNode()

                ' Create the new node one level deeper than the current highest level node
                newNodeKey = (highestLevelLeafNode.Level + 1).ToString
                newNode = highestLevelLeafNode.Nodes.Add(newNodeKey, nodeText, 0)

            End If

            ' Set the tag for the new node
            newNode.Tag = tag

            ' Ensure the new node is selected
            subfolderTreeview.SelectedNode = newNode

            ' Enable the delete button since we at least have one node now
            deleteFolderButton.Enabled = True

        End Sub

        ''' <summary>
        ''' Delete the specified node
        ''' </summary>
        ''' <param name="node">The node to delete, expressed as a TreeNode object</param>
        Public Sub DeleteNode(ByVal node As System.Windows.Forms.TreeNode)

            ' Delete this node and any children from the tree
            subfolderTreeview.Nodes.Remove(node)

            ' Check if the tree is now empty.
            ' If so, disable the delete and the treeview
            ' buttons.
            If subfolderTreeview.Nodes.Count = 0 Then
                ' The Add button is left as it is, so a new root folder can still be added after
                ' the last one is deleted.
                deleteFolderButton.Enabled = False
                subfolderTreeview.Enabled = False
            End If

        End Sub

        ''' <summary>
        ''' Recursive function to get the leaf node
        ''' </summary>
        ''' <param name="currentNode">The node to start searching from</param>
        ''' <returns>The leaf node found below the given node</returns>
        Public Function GetLeafNode(ByVal currentNode As TreeNode) As TreeNode

            ' Check for a leaf node.
            If currentNode.Nodes.Count = 0 Then
                Return currentNode
            End If

            ' Only the first child at each level is examined, because both branches return on the
            ' first pass of the loop. When nodes are added only through AddNewNode, each node has
            ' at most one child, so this walks the single chain down to its end.
            For Each childNode As TreeNode In currentNode.Nodes
                If childNode.Nodes.Count > 0 Then
                    ' Call the recursive function with the first child
                    Return GetLeafNode(childNode)
                Else
                    Return childNode
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Public interface to enable the controls on the Destination tab
        ''' </summary>
        Public Sub EnableControls()

            ' The add button is enabled as long as the parent Destination setting
            ' is enabled
            addFolderButton.Enabled = Me.Enabled

            ' If we have at least one folder in the tree...
            If subfolderTreeview.Nodes.Count > 0 Then
                ' The tree follows the control's Enabled state only when it has nodes. An empty
                ' tree keeps whatever state DeleteNode or the constructor left it in.
                subfolderTreeview.Enabled = Me.Enabled
                deleteFolderButton.Enabled = Me.Enabled
            Else
                ' No folders, so disable the delete button
                deleteFolderButton.Enabled = False

            End If

        End Sub

        ''' <summary>
        ''' Get the highest level leaf node in the treeview, i.e. the deepest node
        ''' in the farthest to the right branch
        ''' </summary>
        ''' <returns>The highest level leaf node, or Nothing if the tree is empty</returns>
        Public Function GetLeafNode() As TreeNode

            ' Check if the tree is empty
            If subfolderTreeview.Nodes.Count = 0 Then
                ' An empty tree returns Nothing, so callers must check the result before using it.
                Return Nothing
            End If

            ' Get the highest level leaf node
            Return GetLeafNode(subfolderTreeview.Nodes(0))

        End Function


    End Class

End Namespace
