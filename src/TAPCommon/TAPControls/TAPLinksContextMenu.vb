' Builds a right-click menu of link sources taken from the release setup data held by a TAPLinks
' object: Unlink, document index fields, folder index fields grouped by folder class, batch
' fields, batch variables, an optional custom submenu and Text Constant. Init must run before the
' menu is shown and before BuildCustomMenu, UnlinkEnabled or TextConstantEnabled are used, because
' those rely on items that BuildMenu creates. Every item's Click goes to ContextMenuItem_Click,
' which raises menuItemChosen with that item, and leaf items carry a KfxLinkSourceType in Tag. The
' _itemClicked flag records whether a real choice was made, and the Closed handler raises
' menuCancelled when it was not.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPControls
    Friend Class TAPLinksContextMenu
        Inherits ContextMenuStrip
        ''' <summary>
        ''' Set by Init and read by every builder and by BuildCustomMenu, so it must be non-null
        ''' before any of them run.
        ''' </summary>
        Private _tapLinks As TAPLinks
        ''' <summary>
        ''' True once the current opening has produced a choice; read and then reset by the Closed
        ''' handler.
        ''' </summary>
        Private _itemClicked As Boolean
        Private _customMenuCaption() As String
        ''' <summary>
        ''' Kept after building so UnlinkEnabled can reach the item without a lookup.
        ''' </summary>
        Private _unlinkMenuItem As ToolStripMenuItem
        Private _textConstantMenuItem As ToolStripMenuItem
        ''' <summary>
        ''' Raised for every item click, including group headers; the handler gets the item and can
        ''' read its Name and Tag, and Tag is Nothing on headers.
        ''' </summary>
        Public Event menuItemChosen(ByVal menuItem As ToolStripMenuItem)
        Public Event menuCancelled()

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' BuildMenu never clears Items, so a second call to Init appends a second full set of
        ''' entries.
        ''' </summary>
        Public Sub Init(ByVal tapLinks As TAPLinks)
            _tapLinks = tapLinks
            BuildMenu()
        End Sub

        ''' <summary>
        ''' Each item is given its own text as its Name, and BuildCustomMenu's key lookups depend on
        ''' that. Document, folder and batch headers are left out when they would be empty; the
        ''' Ascent Capture Values header is always added.
        ''' </summary>
        Private Sub BuildMenu()
            ' Build and add the Unlink menu item
            Dim unlinkText As String = My.Resources.Res.MENU_UNLINK
            _unlinkMenuItem = New ToolStripMenuItem(unlinkText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), unlinkText)
            _unlinkMenuItem.Enabled = False ' Unlink is disabled by default
            Me.Items.Add(_unlinkMenuItem)

            ' Build and add a separator
            Me.Items.Add(New ToolStripSeparator())

            ' Build and add the Document Index Fields menu item
            BuildDocIndexFieldsMenu()

            ' Build and add the Folder Index Fields menu item
            BuildFolderIndexFieldsMenu()

            ' Build and add the Batch Fields menu item
            BuildBatchFieldsMenu()

            ' Build and add the Ascent Capture Values menu item
            BuildAscentValuesMenu()

            ' Build and add the Text Constant menu item
            Dim textConstantText As String = My.Resources.Res.MENU_TEXT_CONSTANT
            _textConstantMenuItem = New ToolStripMenuItem(textConstantText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), textConstantText)
            Me.Items.Add(_textConstantMenuItem)
        End Sub

        Private Sub BuildAscentValuesMenu()
            Dim ascentText As String = My.Resources.Res.MENU_ASCENT_CAPTURE_VALUES
            Dim ascentValuesMenuItem As New ToolStripMenuItem(ascentText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), ascentText)
            Me.Items.Add(ascentValuesMenuItem)

            ' If there are no batch variables, the header is still shown but has no submenu
            ' entries.
            For Each varname As String In _tapLinks.ReleaseSetupData.BatchVariableNames
                Dim item As New ToolStripMenuItem(varname, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), varname)
                AddHandler item.MouseDown, AddressOf Me.MenuMouseDownHandler
                item.Tag = KfxLinkSourceType.KFX_REL_VARIABLE
                ascentValuesMenuItem.DropDownItems.Add(item)
            Next
        End Sub

        Private Sub BuildDocIndexFieldsMenu()
            Dim docFieldsText As String = My.Resources.Res.MENU_DOCUMENT_INDEX_FIELDS
            ' Scans the fields first so that the header is only added when at least one non-folder
            ' field exists.
            If Not HasDocumentIndexFields(_tapLinks.ReleaseSetupData.IIndexFieldsNet) Then
                Return
            End If
            Dim docFieldsMenuItem As New ToolStripMenuItem(docFieldsText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), docFieldsText)
            Me.Items.Add(docFieldsMenuItem)
            'Build and add the Index Fields menu item.
            Dim indexFields As IIndexFieldsNet = _tapLinks.ReleaseSetupData.IIndexFieldsNet
            ' The index field collection is read from 1 to Count.
            For i As Integer = 1 To indexFields.Count
                If Not GeneralUtil.IsFolderIndexField(indexFields(i)) Then
                    Dim item As New ToolStripMenuItem(indexFields(i).Name, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), indexFields(i).Name)
                    AddHandler item.MouseDown, AddressOf Me.MenuMouseDownHandler
                    item.Tag = KfxLinkSourceType.KFX_REL_INDEXFIELD
                    docFieldsMenuItem.DropDownItems.Add(item)
                End If
            Next
        End Sub

        Private Sub BuildFolderIndexFieldsMenu()
            Dim folderIndexFieldsText As String = My.Resources.Res.MENU_FOLDER_INDEX_FIELDS
            If Not HasFolderIndexFields(_tapLinks.ReleaseSetupData.IIndexFieldsNet) Then
                Return
            End If
            Dim folderIndexFieldsMenuItem As New ToolStripMenuItem(folderIndexFieldsText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), folderIndexFieldsText)
            Me.Items.Add(folderIndexFieldsMenuItem)
            Dim indexFields As IIndexFieldsNet = _tapLinks.ReleaseSetupData.IIndexFieldsNet
            For i As Integer = 1 To indexFields.Count
                ' Get the parent item for this folder index field.
                If GeneralUtil.IsFolderIndexField(indexFields(i)) Then
                    Dim folderClassMenuItem As ToolStripMenuItem
                    ' Find with False searches only the direct children of the Folder Index Fields
                    ' header, which are the class submenus. For example, two fields of class
                    ' Invoice: the first creates an Invoice submenu, and the second finds it and
                    ' adds itself there.
                    Dim items() As ToolStripItem = folderIndexFieldsMenuItem.DropDownItems.Find(indexFields(i).FolderClassName, False)
                    If items.Length = 0 Then
                        folderClassMenuItem = New ToolStripMenuItem(indexFields(i).FolderClassName, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), indexFields(i).FolderClassName)
                        folderIndexFieldsMenuItem.DropDownItems.Add(folderClassMenuItem)
                    Else
                        folderClassMenuItem = CType(items(0), ToolStripMenuItem)
                    End If

                    ' The entry shows the short FolderIndexFieldName, but its Name is the field's
                    ' full Name, so a menuItemChosen handler that reads Name gets the full field
                    ' name.
                    Dim item As New ToolStripMenuItem(indexFields(i).FolderIndexFieldName, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), indexFields(i).Name)
                    AddHandler item.MouseDown, AddressOf Me.MenuMouseDownHandler
                    item.Tag = KfxLinkSourceType.KFX_REL_INDEXFIELD
                    folderClassMenuItem.DropDownItems.Add(item)
                End If
            Next
        End Sub

        Private Sub BuildBatchFieldsMenu()
            Dim batchFieldsText As String = My.Resources.Res.MENU_BATCH_FIELDS
            ' With zero batch fields, no Batch Fields header is added.
            If _tapLinks.ReleaseSetupData.IBatchFieldsNet.Count = 0 Then
                Return
            End If
            Dim batchFieldsMenuItem As New ToolStripMenuItem(batchFieldsText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), batchFieldsText)
            Me.Items.Add(batchFieldsMenuItem)
            Dim batchFields As IBatchFieldsNet = _tapLinks.ReleaseSetupData.IBatchFieldsNet
            For i As Integer = 1 To batchFields.Count
                Dim item As New ToolStripMenuItem(batchFields(i).Name, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), batchFields(i).Name)
                AddHandler item.MouseDown, AddressOf Me.MenuMouseDownHandler
                item.Tag = KfxLinkSourceType.KFX_REL_BATCHFIELD
                batchFieldsMenuItem.DropDownItems.Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Adds the Custom Menu choice(s) to the Existing Context Menu.
        ''' </summary>
        Friend Sub BuildCustomMenu()

            ' The caption serves as both the header's text and its key, so removal and lookup go
            ' through it.
            Dim customMenuText As String = _tapLinks.CustomMenuCaption
            ' With no custom items, any header added earlier is removed; RemoveByKey does nothing
            ' when the key is absent.
            If _tapLinks.CustomMenuItems Is Nothing OrElse _tapLinks.CustomMenuItems.Length = 0 Then
                ' We want to remove the Custom Menu Header
                Me.Items.RemoveByKey(customMenuText)
                Return
            End If

            ' Removing the old header first means repeated calls replace the custom submenu
            ' instead of adding another one.
            If Me.Items.ContainsKey(customMenuText) Then
                Me.Items.RemoveByKey(customMenuText)
            End If

            Dim item As New ToolStripMenuItem(customMenuText, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), customMenuText)
            ' Inserting at Text Constant's index pushes Text Constant down one place, so the
            ' custom header sits directly above it.
            Dim textConstantIndex As Integer = Me.Items.IndexOfKey(My.Resources.Res.MENU_TEXT_CONSTANT)
            ' Add the custom menu above Text Constant
            Me.Items.Insert(textConstantIndex, item)

            For Each customItem As String In _tapLinks.CustomMenuItems
                Dim menu As New ToolStripMenuItem(customItem, Nothing, New EventHandler(AddressOf ContextMenuItem_Click), customItem)
                AddHandler menu.MouseDown, AddressOf Me.MenuMouseDownHandler
                ' Custom entries are tagged as text constants, so listeners treat them like typed
                ' constant text.
                menu.Tag = KfxLinkSourceType.KFX_REL_TEXTCONSTANT
                item.DropDownItems.Add(menu)
            Next
        End Sub

        ''' <summary>
        ''' Returns at the first folder field, and returns False for an empty collection.
        ''' </summary>
        Private Function HasFolderIndexFields(ByVal fields As IIndexFieldsNet) As Boolean
            For i As Integer = 1 To fields.Count
                If GeneralUtil.IsFolderIndexField(fields(i)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The opposite test to HasFolderIndexFields: true at the first field that is not a folder
        ''' field.
        ''' </summary>
        Private Function HasDocumentIndexFields(ByVal fields As IIndexFieldsNet) As Boolean
            For i As Integer = 1 To fields.Count
                If Not GeneralUtil.IsFolderIndexField(fields(i)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Gets or sets the Unlink menu choice.
        ''' </summary>
        Friend Property UnlinkEnabled() As Boolean
            Get
                ' Depends on BuildMenu having created the item.
                Return _unlinkMenuItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                _unlinkMenuItem.Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Text Constant menu choice.
        ''' </summary>
        Friend Property TextConstantEnabled() As Boolean
            Get
                Return _textConstantMenuItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                _textConstantMenuItem.Enabled = value
            End Set
        End Property


        ''' <summary>
        ''' The cast holds because this handler is only attached to ToolStripMenuItem instances.
        ''' </summary>
        Private Sub ContextMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim mnuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            RaiseEvent menuItemChosen(mnuItem)
        End Sub


        Private Sub TAPLinksContextMenu_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles Me.ItemClicked
            ' ItemClicked fires only for this strip's top-level items. Of these, only Unlink and
            ' Text Constant count as a choice, matched by display text; clicking a group header
            ' leaves the flag unchanged.
            If e.ClickedItem.ToString = My.Resources.Res.MENU_TEXT_CONSTANT Or e.ClickedItem.ToString = My.Resources.Res.MENU_UNLINK Then
                _itemClicked = True
            End If
        End Sub

        ''' <summary>
        ''' Attached only to leaf entries inside submenus. Mouse-down comes before the menu closes,
        ''' so the flag is already set when the Closed handler runs.
        ''' </summary>
        Private Sub MenuMouseDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Right-button presses are ignored, so they do not count as a choice.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then _itemClicked = True
        End Sub

        Private Sub TAPLinksContextMenu_Closed(ByVal sender As Object, ByVal e As ToolStripDropDownClosedEventArgs) Handles Me.Closed
            ' Any close without a flagged choice, such as Escape or clicking elsewhere, is
            ' reported as a cancel.
            If Not _itemClicked Then
                RaiseEvent menuCancelled()
            End If
            ' Reset so that the next opening starts with no recorded choice.
            _itemClicked = False
        End Sub
    End Class
End Namespace
