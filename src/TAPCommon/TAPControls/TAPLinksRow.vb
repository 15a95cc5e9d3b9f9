' A row control that pairs a destination name with a source text box, where the user links the
' source from a context menu, types a text constant or unlinks it. The text box stays read-only
' until an edit starts. SetSourceTextState(Editable) snapshots the current source into
' _sourceBeforeEdit, and FinishTextConstantEdit or CancelTextConstantEdit later commits the typed
' text or restores that snapshot, raising events so the owner can follow each change. In
' multi-macro mode the box becomes editable whenever the row is entered, and menu picks are
' inserted at the caret as braced tokens instead of replacing the whole source. SetWidths lays out
' both boxes from the row width and spacing, and the link button narrows the source box only while
' the row has focus.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPControls
Partial Friend Class TAPLinksRow

#Region "Member Variables"
    ''' <summary>
    ''' Read_Only means the text changes only through the menu or code; Editable lets the user type
    ''' a text constant.
    ''' </summary>
    Public Enum SourceTextBoxState
        Editable
        Read_Only
    End Enum

    ''' <summary>
    ''' The default of 3 is overwritten by both constructors from their HorizontalSpacing.
    ''' </summary>
    Private _spacing As Integer = 3
    'source before the edit started if we reject the edit without changing link
    Private _sourceBeforeEdit As ISource
    Private _sourceTextBoxState As SourceTextBoxState
    Private _programaticTextChange As Boolean 'flag set when code is changing the text makes it not the user changing the text
    ''' <summary>
    ''' Set only by user typing while Editable, and reset each time editing starts;
    ''' FinishTextConstantEdit uses it to tell an untouched edit from a real one.
    ''' </summary>
    Private _textEntered As Boolean
    ''' <summary>
    ''' When True, DisplayLinkMenu disables the unlink item.
    ''' </summary>
    Private _disableUnlink As Boolean
    Private _destination As IDestination
    Private _source As ISource
    Private _tapLinks As TAPLinks
    Private _customFileName As CustomFileName
    Private _isMultiMacroSupport As Boolean

    'Variables used to make hide Destination field
    Private m_bDisableDestinationField As Boolean
#End Region

#Region "Events"
    Public Event menuCancelled()
    Public Event sourceAfterChange(ByVal row As TAPLinksRow)
    ''' <summary>
    ''' A committed change raises sourceBeforeChange first, then sourceChanged and
    ''' sourceAfterChange. A rejected edit raises sourceCancelChange instead.
    ''' </summary>
    Public Event sourceBeforeChange(ByVal row As TAPLinksRow)
    Public Event sourceCancelChange(ByVal row As TAPLinksRow)
    Public Event sourceChanged(ByVal row As TAPLinksRow)
    ''' <summary>
    ''' Raised on every text change, including changes made by code.
    ''' </summary>
    Public Event sourceTextChanged(ByVal row As TAPLinksRow)
    'This event is fired anytime the source textbox changes and the use is interacting with it
    'either by typing or using the link menu
    Public Event sourceUserTextChanged(ByVal row As TAPLinksRow)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Takes its width, spacing, edit length and attribute prefix from the shared TAPLinks that
    ''' owns the row.
    ''' </summary>
    Public Sub New(ByVal destination As IDestination, ByVal source As ISource, ByVal tapLinks As TAPLinks, ByVal isMultiMacroSupport As Boolean)
        _tapLinks = tapLinks
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Me.LinkButton.Image = My.Resources.Res.LinksMenuArrow.ToBitmap
        Me.Width = _tapLinks.RowWidth
        _source = source
        _destination = destination
        _destination.RequiredAttributePrefix = _tapLinks.RequiredAttributePrefix
        Me.destinationTextBox.Text = _destination.FormattedDisplayName()
        ' _source must already be assigned here, because the SourceText setter writes the value
        ' back into _source.
        Me.SourceText = source.Text
        ' Starts read-only, which also leaves no pre-edit snapshot.
        Me.SetSourceTextState(SourceTextBoxState.Read_Only)
        Me.linkContextMenu.Init(_tapLinks)
        _isMultiMacroSupport = isMultiMacroSupport
        _spacing = _tapLinks.HorizontalSpacing()
        Me.sourceTextBox.MaxLength = _tapLinks.MaxEditTextLength
        ' SetWidths reads Me.Width, so the width has to be set above before this call.
        Me.SetWidths(_spacing)
    End Sub

    Public Sub New(ByVal destination As IDestination, ByVal source As ISource, ByVal customFileName As CustomFileName, ByVal isMultiMacroSupport As Boolean)
        ' This constructor builds its own TAPLinks from the setup data; width, spacing, edit
        ' length and the required prefix come from customFileName instead.
        _tapLinks = New TAPLinks
        _tapLinks.Init(customFileName.ReleaseSetupData)
        ' Set before SetWidths runs, so the destination box is hidden and the source box spans the
        ' whole row from the first layout.
        m_bDisableDestinationField = True
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Me.LinkButton.Image = My.Resources.Res.LinksMenuArrow.ToBitmap
        Me.Width = customFileName.RowWidth
        _source = source
        _destination = destination
        _destination.RequiredAttributePrefix = customFileName.RequiredAttributePrefix
        Me.destinationTextBox.Text = _destination.FormattedDisplayName()
        Me.SourceText = source.Text
        Me.SetSourceTextState(SourceTextBoxState.Read_Only)
        Me.linkContextMenu.Init(_tapLinks)
        _isMultiMacroSupport = isMultiMacroSupport
        _spacing = customFileName.HorizontalSpacing()
        Me.sourceTextBox.MaxLength = customFileName.MaxEditTextLength
        Me.SetWidths(_spacing)
    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Setting the spacing lays the row out again straight away.
    ''' </summary>
    Public Overridable Property Spacing() As Integer
        Get
            Return _spacing
        End Get
        Set(ByVal Value As Integer)
            _spacing = Value
            SetWidths(_spacing)
        End Set
    End Property

    ''' <summary>
    ''' The setter does not lay the row out again; a new value shows only at the next SetWidths,
    ''' from a Resize or a Spacing change.
    ''' </summary>
    Public Property DisableDestinationField() As Boolean
        Get
            Return m_bDisableDestinationField
        End Get
        Set(ByVal Value As Boolean)
            m_bDisableDestinationField = Value
        End Set
    End Property


    ''' <summary>
    ''' A disabled row is greyed out by hand so it looks distinct from a read-only one.
    ''' </summary>
    Public Sub EnableRow(ByVal bEnable As Boolean)

        If bEnable = True Then

            sourceTextBox.BackColor = System.Drawing.Color.White
            sourceTextBox.ForeColor = System.Drawing.Color.Black

        Else
            sourceTextBox.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
            sourceTextBox.ForeColor = System.Drawing.Color.Gray
        End If

        sourceTextBox.Enabled = bEnable

    End Sub
    ''' <summary>
    ''' The setter raises _programaticTextChange so the TextChanged handler does not count the write
    ''' as user typing. In single mode the box shows _source.DisplayText, which may differ from the
    ''' stored Text; multi-macro mode shows the raw value. Bold is applied on every path, including
    ''' empty.
    ''' </summary>
    Public Property SourceText() As String
        Get
            Return Me.sourceTextBox.Text
        End Get
        Set(ByVal Value As String)
            Me._programaticTextChange = True
            If Value = String.Empty Then
                _source.Text = String.Empty
                Me.sourceTextBox.Text = String.Empty
            Else
                If IsMultiMacroSupport Then
                    _source.Text = Value
                    Me.sourceTextBox.Text = Value
                Else
                    _source.Text = Value
                    Me.sourceTextBox.Text = _source.DisplayText
                End If
            End If
            Me.sourceTextBox.Font = New System.Drawing.Font(Me.sourceTextBox.Font, System.Drawing.FontStyle.Bold)
            Me._programaticTextChange = False
        End Set
    End Property

    ''' <summary>
    ''' Replacing the source refreshes the box through SourceText, which also writes the new
    ''' source's Text back into it.
    ''' </summary>
    Public Property Source() As ISource
        Get
            Return Me._source
        End Get
        Set(ByVal Value As ISource)
            _source = Value
            Me.SourceText = _source.Text
        End Set
    End Property

    Public Property Destination() As IDestination
        Get
            Return Me._destination
        End Get
        Set(ByVal Value As IDestination)
            _destination = Value
        End Set
    End Property

    Public Property DisableUnlink() As Boolean
        Get
            Return Me._disableUnlink
        End Get
        Set(ByVal Value As Boolean)
            Me._disableUnlink = Value
        End Set
    End Property

    Friend ReadOnly Property SourceTextState() As SourceTextBoxState
        Get
            Return _sourceTextBoxState
        End Get
    End Property

    ''' <summary>
    ''' Based on the displayed text, so a typed text constant counts as linked just as a field link
    ''' does.
    ''' </summary>
    Public ReadOnly Property IsLinked() As Boolean
        Get
            Return Me.SourceText <> String.Empty
        End Get
    End Property

    Public ReadOnly Property IsMultiMacroSupport() As Boolean
        Get
            Return Me._isMultiMacroSupport
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Hides Control.Focus so that focusing the row always lands in the source box.
    ''' </summary>
    Public Overloads Sub Focus()
        Me.sourceTextBox.Focus()
    End Sub
#End Region

#Region "Private Methods"

    Private Function FormatSourceText(ByVal value As String, ByVal type As KfxLinkSourceType) As String
        Select Case (type)
            Case KfxLinkSourceType.KFX_FIELD_LINK
                value = "{@" + value + "}"
            Case KfxLinkSourceType.KFX_XML_LINK
                value = "{$" + value + "}"
            Case KfxLinkSourceType.KFX_DOC_PROP_LINK
                value = "{" + value + "}"
        End Select
        Return value
    End Function

    ''' <summary>
    ''' With width 203 and spacing 3, the destination box gets (203-3)\2 = 100 and the source box
    ''' 203-100-3 = 100. With width 204, integer division gives the source box the odd pixel: 100
    ''' and 101.
    ''' </summary>
    Private Sub SetWidths(ByVal spacing As Integer)
        If m_bDisableDestinationField = True Then
            destinationTextBox.Visible = False
            sourceTextBox.Width = Me.Width
            sourceTextBox.Left = 0
        Else
            Dim dWidth As Integer = (Me.Width - spacing) \ 2
            Dim sWidth As Integer = Me.Width - dWidth - spacing
            Me.destinationTextBox.Width = dWidth
            Me.sourceTextBox.Width = sWidth
            Me.sourceTextBox.Left = Me.destinationTextBox.Right + spacing
        End If
    End Sub

    ''' <summary>
    ''' Passes the current source to the destination's Verify and returns True on every path.
    ''' </summary>
    Public Function Verify() As Boolean
        _destination.Verify(_source)
        Return True
    End Function

    ''' <summary>
    ''' Treated as a cancel only when nothing was typed, the pre-edit source was already a text
    ''' constant and its text matches the box. Otherwise the box text is committed. It needs the
    ''' snapshot from the Editable state, so callers invoke it only while editing. Multi-macro rows
    ''' stay editable after a commit.
    ''' </summary>
    Friend Sub FinishTextConstantEdit()
        If Not Me._textEntered AndAlso Me._sourceBeforeEdit.SourceType = KfxLinkSourceType.KFX_TEXT_SOURCE AndAlso Me._sourceBeforeEdit.Text = Me.sourceTextBox.Text Then
            CancelTextConstantEdit()
        Else
            Me.SourceText = Me.sourceTextBox.Text
            RaiseEvent sourceChanged(Me)
            RaiseEvent sourceAfterChange(Me)
            If Not Me._isMultiMacroSupport Then
                SetSourceTextState(SourceTextBoxState.Read_Only)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the source type, data type and text from the snapshot. If no snapshot exists,
    ''' because the row is already read-only, it only raises sourceCancelChange.
    ''' </summary>
    Friend Sub CancelTextConstantEdit()
        If Not (Me._sourceBeforeEdit Is Nothing) Then
            Me._source.AscentDataType = Me._sourceBeforeEdit.AscentDataType
            Me._source.SourceType = Me._sourceBeforeEdit.SourceType
            Me.SourceText = Me._sourceBeforeEdit.Text
            Me.SetSourceTextState(SourceTextBoxState.Read_Only)
        End If
        RaiseEvent sourceCancelChange(Me)
    End Sub

    ''' <summary>
    ''' Read_Only drops the snapshot. Editable copies the data type, source type and text into a
    ''' fresh Source, clears _textEntered and raises sourceBeforeChange. Entering Editable again
    ''' while already editing replaces the snapshot with the current source.
    ''' </summary>
    Private Sub SetSourceTextState(ByVal state As SourceTextBoxState)
        If state = SourceTextBoxState.Read_Only Then
            Me.sourceTextBox.ReadOnly = True
            If Not Me.IsMultiMacroSupport Then
                ' Clears any selection highlight left in the now read-only box.
                Me.sourceTextBox.Select(0, 0)
            End If
            Me._sourceTextBoxState = state
            Me._sourceBeforeEdit = Nothing
        ElseIf state = SourceTextBoxState.Editable Then
            Me._sourceBeforeEdit = New Source
            Me._sourceBeforeEdit.AscentDataType = Me._source.AscentDataType
            Me._sourceBeforeEdit.SourceType = Me._source.SourceType
            Me._sourceBeforeEdit.Text = Me._source.Text
            Me.sourceTextBox.ReadOnly = False
            Me.sourceTextBox.Focus()
            Me._sourceTextBoxState = state
            Me._textEntered = False
            RaiseEvent sourceBeforeChange(Me)
        End If
    End Sub

    Friend Sub SetFocusOnSourceText()
        Me.sourceTextBox.Focus()
    End Sub

    ''' <summary>
    ''' A pending text edit is committed first, so the menu acts on the committed source. Unlink is
    ''' offered only when it is allowed and the box has text. The menu opens just below the button,
    ''' converted to screen coordinates.
    ''' </summary>
    Private Sub DisplayLinkMenu()
        If Me._sourceTextBoxState = SourceTextBoxState.Editable Then
            Me.FinishTextConstantEdit()
        End If
        Me.linkContextMenu.BuildCustomMenu()
        Dim p As New Point(0, Me.LinkButton.Height)
        If (Me._disableUnlink = True) OrElse (Me._sourceTextBox.Text = "") Then
            Me.linkContextMenu.UnlinkEnabled = False
        Else
            Me.linkContextMenu.UnlinkEnabled = True
        End If
        Me.linkContextMenu.Show(Me.LinkButton.PointToScreen(p))
    End Sub
#End Region

#Region "Control Events"

    ''' <summary>
    ''' Clicking the link button opens the same link menu that the keyboard shortcuts open.
    ''' </summary>
    Private Sub linkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton.Click
        DisplayLinkMenu()

    End Sub

    ''' <summary>
    ''' Down and Up move focus between rows, and Alt+Down or Ctrl+Down opens the menu. In single
    ''' mode Space opens the menu only while the box is read-only. In multi-macro mode any other key
    ''' puts the row into Editable and forces the source to a text source, and Ctrl+Space also opens
    ''' the menu.
    ''' </summary>
    Private Sub sourceTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sourceTextBox.KeyDown
        If e.KeyCode = Keys.Down Then
            If e.Alt Or e.Control Then
                Me.DisplayLinkMenu()
            Else
                Dim wDown As Boolean = True
                Dim tapRow As Control
                If Not _tapLinks Is Nothing Then
                    ' GetNextControl steps through the panel's tab order; focus moves only if the
                    ' neighbouring control is another row.
                    tapRow = _tapLinks.linksPanel.GetNextControl(Me, wDown)
                Else
                    tapRow = _customFileName.linksPanel.GetNextControl(Me, wDown)
                End If
                If TypeOf tapRow Is TAPLinksRow Then
                    DirectCast(tapRow, TAPLinksRow).sourceTextBox.Focus()
                End If
            End If
            e.Handled = True
        ElseIf e.KeyCode = Keys.Up Then
            Dim wDown As Boolean = False
            Dim tapRow As Control
            If Not _tapLinks Is Nothing Then
                tapRow = _tapLinks.linksPanel.GetNextControl(Me, wDown)
            Else
                tapRow = _customFileName.linksPanel.GetNextControl(Me, wDown)
            End If
            If TypeOf tapRow Is TAPLinksRow Then
                DirectCast(tapRow, TAPLinksRow).sourceTextBox.Focus()
            Else
                ' With no row above, the caret simply moves to the start of the box.
                sourceTextBox.Select(0, 0)
            End If
            e.Handled = True
        ElseIf Not Me._isMultiMacroSupport Then
            If Me._sourceTextBoxState <> SourceTextBoxState.Editable Then
                If e.KeyCode = Keys.Space AndAlso Not e.Alt AndAlso Not Me._isMultiMacroSupport Then
                    Me.DisplayLinkMenu()
                    e.Handled = True
                End If
            End If
        Else
            If ((e.KeyCode = Keys.Space) AndAlso (e.Control)) Then
                Me.DisplayLinkMenu()
            End If

            ' This runs on each keystroke, so every key retakes the snapshot and raises
            ' sourceBeforeChange again.
            Me.SetSourceTextState(SourceTextBoxState.Editable)
            If Me._source.SourceType <> KfxLinkSourceType.KFX_TEXT_SOURCE Then
                Me._source.SourceType = KfxLinkSourceType.KFX_TEXT_SOURCE
            End If

        End If
    End Sub

    ''' <summary>
    ''' Must pair with TAPLinksRow_Leave, which gives back the same button width; otherwise the box
    ''' would shrink or grow on every visit.
    ''' </summary>
    Private Sub TAPLinksRow_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.LinkButton.Visible = True
        Me.sourceTextBox.Width = Me.sourceTextBox.Width - Me.LinkButton.Width
        Me.sourceTextBox.Focus()
        If _isMultiMacroSupport AndAlso Me.sourceTextBox.ReadOnly Then
            SetSourceTextState(SourceTextBoxState.Editable)
        End If
    End Sub

    ''' <summary>
    ''' Puts the caret back at the start so the box shows the beginning of its text while the row is
    ''' not focused.
    ''' </summary>
    Private Sub TAPLinksRow_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.LinkButton.Visible = False
        Me.sourceTextBox.Width = Me.sourceTextBox.Width + LinkButton.Width
        Me.sourceTextBox.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Both text boxes follow the row height, and the widths are recomputed with the current
    ''' spacing.
    ''' </summary>
    Private Sub TAPLinksRow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.destinationTextBox.Height = Me.Height
        Me.sourceTextBox.Height = Me.Height
        SetWidths(Me._spacing)
    End Sub

#End Region

#Region "Source Textbox event hanlders"
    ''' <summary>
    ''' Leaving the box while editing commits the edit, or cancels it when nothing changed.
    ''' </summary>
    Private Sub sourceTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles sourceTextBox.Leave
        If Me._sourceTextBoxState = SourceTextBoxState.Editable Then
            FinishTextConstantEdit()
        End If
    End Sub

    ''' <summary>
    ''' Changes made by code still raise sourceTextChanged, but only user typing during an edit
    ''' raises sourceUserTextChanged.
    ''' </summary>
    Private Sub sourceTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sourceTextBox.TextChanged
        RaiseEvent sourceTextChanged(Me)
        If Me._sourceTextBoxState = SourceTextBoxState.Editable And Not Me._programaticTextChange Then
            'flag that we got a text change when the user could enter text, when we leave the edit box
            '  make sure this flag is set, now see if its set that the user actually entered text
            Me._textEntered = True
            RaiseEvent sourceUserTextChanged(Me)
        End If
    End Sub
#End Region

#Region "Link context menu event handlers"
    ''' <summary>
    ''' Passes the menu's cancellation on to the owner of the row.
    ''' </summary>
    Private Sub linkContextMenu_menuCancelled() Handles linkContextMenu.menuCancelled
        RaiseEvent menuCancelled()
    End Sub

    ''' <summary>
    ''' Menu items are recognised by their display text against resource strings. Leaf link items
    ''' carry the link name in Name and the source type in Tag.
    ''' </summary>
    Private Sub linkContextMenu_menuItemChosen(ByVal menuItem As System.Windows.Forms.ToolStripMenuItem) Handles linkContextMenu.menuItemChosen
        If menuItem.Text = My.Resources.Res.MENU_UNLINK Then
            Dim modified As Boolean
            ' Unlinking an already empty box raises no change events.
            If Me.sourceTextBox.Text <> String.Empty Then
                modified = True
                RaiseEvent sourceBeforeChange(Me)
            End If
            _source.SourceType = KfxLinkSourceType.KFX_LINK_SOURCE_NONE
            Me.SourceText = String.Empty
            _source.Text = String.Empty
            SetSourceTextState(SourceTextBoxState.Read_Only)
            If modified Then
                RaiseEvent sourceChanged(Me)
                RaiseEvent sourceAfterChange(Me)
            End If
        ElseIf menuItem.Text = My.Resources.Res.MENU_TEXT_CONSTANT Then
            ' In multi-macro mode the box is already editable, so choosing a text constant only
            ' returns focus to it.
            If IsMultiMacroSupport Then
                sourceTextBox.Focus()
                Return
            End If
            SetSourceTextState(SourceTextBoxState.Editable)
            ' Switching from a link to a text constant starts from an empty box.
            If Me._source.SourceType <> KfxLinkSourceType.KFX_TEXT_SOURCE Then
                Me._source.SourceType = KfxLinkSourceType.KFX_TEXT_SOURCE
                Me.SourceText = String.Empty
            Else  'if its already text keep it and don't wipe out the beginning and ending quotes
                ' The box may show a quoted display form, so it is reloaded with the raw stored
                ' text before everything is selected for overtyping.
                If Me.sourceTextBox.Text.StartsWith("""") Then
                    Me._programaticTextChange = True
                    Me.sourceTextBox.Text = Me._source.Text
                    Me._programaticTextChange = False
                End If
                Me.sourceTextBox.SelectAll()
            End If
        ElseIf menuItem.Text = My.Resources.Res.MENU_CUSTOM_CONSTANTS Then
            ' This entry only opens a submenu, so choosing it changes nothing.
            Return
        ElseIf Not menuItem.HasDropDownItems Then
            Dim modified As Boolean
            Dim srcType As KfxLinkSourceType = CInt(menuItem.Tag)
            ' A change counts as a modification when either the name or the type differs. In
            ' multi-macro mode the whole text is compared with the name, so an insertion nearly
            ' always counts.
            If Me._source.Text <> menuItem.Name OrElse Me._source.SourceType <> srcType Then
                modified = True
                RaiseEvent sourceBeforeChange(Me)
            End If
            If Me._isMultiMacroSupport Then
                _source.SourceType = KfxLinkSourceType.KFX_TEXT_SOURCE
                ' The token replaces the current selection. For example, with text "ab", the caret
                ' at 1 and no selection, picking field "X" gives "a{@X}b" and puts the caret at
                ' 1+4 = 5.
                Dim linkStr As String = FormatSourceText(menuItem.Name, srcType)
                Dim start As Integer = Me.sourceTextBox.SelectionStart
                Dim length As Integer = Me.sourceTextBox.SelectionLength
                Dim part1 As String = Me._source.Text.Substring(0, start)
                Dim part2 As String = Me._source.Text.Substring(start + length)
                Dim result As String = part1 & linkStr & part2

                ' If the result would exceed the box's limit, nothing is inserted and the whole
                ' text is selected.
                If result.Length <= Me.sourceTextBox.MaxLength Then
                    Me._source.Text = result
                    Me.sourceTextBox.Text = Me._source.Text
                    Me.sourceTextBox.SelectionStart = start + linkStr.Length
                Else
                    Me.sourceTextBox.Focus()
                    Me.sourceTextBox.SelectAll()
                End If
            Else
                Me._source.SourceType = CInt(menuItem.Tag)
                Me.SourceText = menuItem.Name
                SetSourceTextState(SourceTextBoxState.Read_Only)
            End If

            If modified Then
                RaiseEvent sourceChanged(Me)
                RaiseEvent sourceAfterChange(Me)
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' The destination box is display only, so focus is passed on to the source box.
    ''' </summary>
    Private Sub destinationTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles destinationTextBox.Enter
        sourceTextBox.Focus()
    End Sub


End Class
End Namespace
