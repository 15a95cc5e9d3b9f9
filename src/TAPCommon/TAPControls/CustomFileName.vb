#Region " Imports "
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.ReleaseLib
Imports System.ComponentModel
#End Region

Namespace TAPCommon.TAPControls
	''' <summary>
	''' Provides functionality to associate destination attributes with source attributes
	''' </summary>
	Friend Class CustomFileName

#Region " Declaration "

		'Spacing values
		Private ReadOnly _VERTICAL_SPACING As Integer = 0
		Private ReadOnly _HORIZONTAL_SPACING As Integer = 0

		'Variables for cached property values
		Private ReadOnly LARGEST_MAX_LENGTH As Integer = 254 'Note: cannot define a maximum value of 255 as 255 is reserved to specify "max" on the control
		Private ReadOnly _MINIMUM_HEIGHT As Integer = 20

		'Cached ReleaseSetupData
		Private _setupData As Galtarix.TAPCommon.TAPLib.IReleaseSetupDataNet

		' Controls
		Private WithEvents _row As TAPLinksRow

		' Property variables.
		Private _maxEditTextLength As Integer = 32767
		Private _rowHeight As Integer = 0

		' Menu text variables
		Private _customMenuTextList As String()
		Private _customMenuCaption As String

		Private _requiredAttributePrefix As String = "*"

		Private _customProperties As ICustomPropertiesNet

#End Region

#Region " Initialization "

		Public Sub New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call

			linksPanel.SuspendLayout()
			Me.SuspendLayout()

			'Initialize the initialPanel 
			AdjustSize()

			' The control is not a tab stop until AddRow puts a row in it.
			Me.TabStop = False
			linksPanel.ResumeLayout()
			Me.ResumeLayout()
		End Sub

		''' <summary>
		''' Initializes the cell with destination data.  This method must be called to function properly.
		''' </summary>
		''' <param name="setupData">The setup data.</param>
		''' <param name="strName">The destination name.</param>
		''' <param name="bRequired">If this attribute is required.</param>
		''' <remarks>This method initializes the attributes that will be mapped to.</remarks>
		Public Overloads Sub Init(ByVal setupData As Galtarix.TAPCommon.TAPLib.IReleaseSetupDataNet, ByVal strName As String, ByVal bRequired As Boolean)
			_setupData = setupData
			' setupData must not be Nothing. _setupData is assigned before this dereference, so a
			' Nothing argument throws here.
			_customProperties = _setupData.ICustomPropertiesNet

			'Initialize a new destination.
			Dim destination As New Destination()
			With destination
				'The ID serves as a unique identifier in operations.
				.ID = strName
				.DisplayName = strName
				.Required = bRequired
			End With

			'Add a new destination object to the table.
			AddRow(destination, "")
		End Sub

#End Region

#Region " Look and Feel Changes "

		Friend ReadOnly Property RowWidth() As Integer
			Get
				RowWidth = linksPanel.Width
			End Get
		End Property

		Friend ReadOnly Property HorizontalSpacing() As Integer
			Get
				HorizontalSpacing = _HORIZONTAL_SPACING
			End Get
		End Property

		Friend ReadOnly Property ReleaseSetupData() As Galtarix.TAPCommon.TAPLib.IReleaseSetupDataNet
			Get
				ReleaseSetupData = _setupData
			End Get
		End Property

		''' <summary>
		''' Gets or sets the text prefix to be prepended to the required destination attributes
		''' </summary>
		<Category("Appearance"), Description("Gets or sets the text prefix to be prepended to the required destination attributes")> _
		Public Property RequiredAttributePrefix() As String
			Get
				Return Me._requiredAttributePrefix
			End Get
			Set(ByVal Value As String)
				Me._requiredAttributePrefix = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the maximum length.
		''' </summary>
		''' <value>
		''' The maximum length for the text entered in a text box. It sets the TextBox.MaxLength property.
		''' </value>
		<Category("Behavior")> _
		<Description("The maximum length for the text entered in a text box. It sets the TextBox.MaxLength property.")> _
		Public Property MaxEditTextLength() As Integer
			Get
				Return _maxEditTextLength
			End Get
			Set(ByVal Value As Integer)
				_maxEditTextLength = Value
				' Only the setter caps the value. The default of 32767 stays until a value is
				' assigned. Example: assigning 300 stores 254. Values at or below 254, including
				' zero or negative ones, are stored as given.
				If _maxEditTextLength > LARGEST_MAX_LENGTH Then
					_maxEditTextLength = LARGEST_MAX_LENGTH
				End If
			End Set
		End Property

		<Browsable(False)> _
		Public ReadOnly Property Rows() As IList(Of TAPLinksRow)
			Get
				Dim tmpRows As New List(Of TAPLinksRow)
				Dim tmpControl As Control
				Dim tmpRow As TAPLinksRow

				' Every child of the panel is converted to TAPLinksRow. Any other control type
				' placed in linksPanel makes this property throw.
				For Each tmpControl In linksPanel.Controls
					tmpRow = tmpControl

					tmpRows.Add(tmpRow)
				Next

				Rows = tmpRows
			End Get
		End Property

#End Region

#Region " Special Attributes  "

		''' <summary>
		''' Gets or sets the menu item names for the custom menu.
		''' </summary>
		''' <value>The custom menu items.</value>
		<Category("Appearance"), Description("Gets or sets the menu item names for the custom menu.")> _
		Public Property CustomMenuItems() As String()
			Get
				CustomMenuItems = _customMenuTextList
			End Get
			Set(ByVal Value As String())
				_customMenuTextList = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the caption for the custom menu.
		''' </summary>
		''' <returns>The caption for the custom menu.</returns>
		<Category("Appearance"), Description("Gets or sets the caption for the custom menu.")> _
		Public Property CustomMenuCaption() As String
			Get
				' An empty or Nothing caption is replaced by the resource default and cached.
				' Setting "" brings the default back on the next read.
				If _customMenuCaption = "" Then
					_customMenuCaption = My.Resources.Res.MENU_CUSTOM_CONSTANTS
				End If
				Return _customMenuCaption
			End Get
			Set(ByVal Value As String)
				_customMenuCaption = Value
			End Set
		End Property

		''' <summary>
		''' Gets a value indicated whether there are linked rows.
		''' </summary>
		<Browsable(False)> _
		Public ReadOnly Property HasLinkedRows() As Boolean
			Get
				' This is False when there are no rows.
				For Each tmpRow As TAPLinksRow In Me.Rows
					If tmpRow.IsLinked Then
						Return True
					End If
				Next

				Return False
			End Get
		End Property

#End Region

#Region " Row Control "

		''' <summary>
		''' Adds a row to the table.
		''' </summary>
		''' <param name="destination"></param>
		''' <param name="sourceText"></param>
		''' <remarks>No need for index here because a source row is only ever added to the top of the table.</remarks>
		Private Overloads Sub AddRow(ByVal destination As IDestination, ByVal sourceText As String)
			'Create a temporary Source object to hold the passed values.
			Dim source As New Source()

			With source
				.Text = sourceText
				.SourceType = KfxLinkSourceType.KFX_LINK_SOURCE_NONE
				.AscentDataType = Nothing
			End With

			'Make sure we only ever have one row, since we are not yet supporting actual lists
			RemoveRow()

			'Call to the actual add function with the same name.
			AddRow(destination, source)
		End Sub

		''' <summary>
		''' Adds a row to the table.
		''' </summary>
		''' <param name="destination"></param>
		''' <param name="source"></param>
		''' <remarks>No need for index here because a source row is only ever added to the top of the table.</remarks>
		Private Overloads Sub AddRow(ByVal destination As IDestination, ByVal source As ISource)
			'Make sure that TAPLinks has been initialized before adding a row.
			CheckInit()

			'Validate that the destination row can be added.
			If destination.DisplayName = "" Then
				'Get the current stack frame without file information.
				Dim stack As New StackFrame(False)

				'Declare an error message.
				Dim msgText As String = String.Format("The 'Name' member of the {0} is empty in {1}.{2}", GetType(IDestination).Name, Me.GetType.Name, stack.GetMethod.Name)

				Throw New ArgumentException(msgText)
			End If

			'Create the row and set its appearance.
			_row = New TAPLinksRow(destination, source, Me, True)
			' The destination side is fixed to the name passed to Init. Only the source can be
			' chosen.
			_row.DisableDestinationField = True
			' A row replaces the designer's white, bordered look with the system control colour
			' and no borders.
			Me.BorderStyle = BorderStyle.None
			linksPanel.BorderStyle = BorderStyle.None
			linksPanel.BackColor = Color.FromKnownColor(KnownColor.Control)
			' The new row starts in the same enabled state as the control. EnabledChanged keeps
			' them in step afterwards through _row.
			_row.EnableRow(Me.Enabled)

			'Set the position on the Y axis here.  Add the row client.
			If linksPanel.Controls.Count = 0 Then
				_row.Top = 0
				Me.TabStop = True
			Else
				_row.Top = (linksPanel.Controls(linksPanel.Controls.Count - 1).Bottom + _VERTICAL_SPACING)
			End If

			'Add some handlers
			AddHandler _row.sourceTextChanged, AddressOf Me.RowTextChangedHandler
			AddHandler _row.sourceUserTextChanged, AddressOf Me.RowUserTextChangedHandler
			AddHandler _row.sourceChanged, AddressOf Me.RowChangedHandler
			AddHandler _row.sourceBeforeChange, AddressOf Me.RowBeforeChangeHandler
			AddHandler _row.sourceAfterChange, AddressOf Me.RowAfterChangeHandler
			AddHandler _row.sourceCancelChange, AddressOf Me.RowAfterCancelHandler
			AddHandler _row.menuCancelled, AddressOf MenuCancelledHandler

			linksPanel.Controls.Add(_row)
			If linksPanel.Controls.Count = 1 Then
				' Sizing is taken from Controls(0), so it only needs to run when the first row
				' goes in.
				AdjustHeight()
			End If
		End Sub

		''' <summary>
		''' Removes all rows from the table.
		''' </summary>
		Private Sub RemoveRow()
			For nRow As Integer = linksPanel.Controls.Count - 1 To 0 Step -1
				linksPanel.Controls(nRow).Dispose()
			Next
			linksPanel.Controls.Clear()
		End Sub

#End Region

#Region " State Manipulation "

		''' <summary>
		''' Sets the focus to the specified destination field.
		''' </summary>
		''' <param name="destinationID"></param>
		Public Sub SetLinkFocus(ByVal destinationID As String)
			' An unknown ID returns Nothing, and the focus request is then ignored.
			Dim tmpRow As TAPLinksRow = GetRowByID(destinationID)

			'Put focus on the row.
			If tmpRow IsNot Nothing Then
				tmpRow.Focus()
			End If
		End Sub

		Public Function GetRowByID(ByVal ID As String) As TAPLinksRow
			For Each tmpRow As TAPLinksRow In Me.Rows
				If tmpRow.Destination.ID = ID Then
					Return tmpRow
				End If
			Next

			Return Nothing
		End Function

		''' <summary>
		''' Verifies that required attributes in all rows are supplied with the appropriate data before the release is sent to the appropriate destination.
		''' An exception is thrown if the data is not found.  This exception may be used to trigger an on-screen warning message.
		''' </summary>
		Public Sub Verify()
			' With no rows, for example before Init, nothing is checked and no exception is
			' thrown.
			For Each tmpRow As TAPLinksRow In Me.Rows
				tmpRow.Verify()
			Next
		End Sub
#End Region

#Region " Event Code "

		''' <summary>
		''' Occurs when the text of a row changes.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowTextChanged(ByVal row As TAPLinksRow)

		''' <summary>
		''' Occurs when the user changes the text of a row.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowUserTextChanged(ByVal row As TAPLinksRow)

		''' <summary>
		''' Occurs when a row changes.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowChanged(ByVal row As TAPLinksRow)

		''' <summary>
		''' Occurs before a row changes.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowBeforeChange(ByVal row As TAPLinksRow)

		''' <summary>
		''' Occurs after a row changes.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowAfterChange(ByVal row As TAPLinksRow)

		''' <summary>
		''' Occurs when a row change is cancelled.
		''' </summary>
		''' <param name="row"></param>
		Public Event RowCancelChange(ByVal row As TAPLinksRow)

		Public Event MenuCancelled()

#End Region

#Region " Event Handlers "

		''' <summary>
		''' Checks that TAPLinks has been initialized.
		''' </summary>
		Private Sub CheckInit()
			If _setupData Is Nothing Then
				Throw New InvalidOperationException("You must initialize TAPLinks before using it.  Call Init().")
			End If
		End Sub

		''' <summary>
		''' Handles sourceTextChanged.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowTextChangedHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowTextChanged(row)
		End Sub

		''' <summary>
		''' Handles sourceUserTextChanged.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowUserTextChangedHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowUserTextChanged(row)
		End Sub

		''' <summary>
		''' Handles sourceChanged.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowChangedHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowChanged(row)
		End Sub

		''' <summary>
		''' Handles sourceBeforeChange.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowBeforeChangeHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowBeforeChange(row)
		End Sub

		''' <summary>
		''' Handles sourceAfterChange.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowAfterChangeHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowAfterChange(row)
		End Sub

		''' <summary>
		''' Handles sourceCancelChange.
		''' </summary>
		''' <param name="row"></param>
		Private Sub RowAfterCancelHandler(ByVal row As TAPLinksRow)
			RaiseEvent RowCancelChange(row)
		End Sub

		Private Sub MenuCancelledHandler()
			RaiseEvent MenuCancelled()
		End Sub

#End Region

#Region " Layout Code "

		''' <summary>
		''' Adjusts the size of the panel and scroll bar.
		''' </summary>
		Private Sub AdjustHeight()
			If linksPanel Is Nothing Then
				Return
			End If

			'Set height of panel
			linksPanel.Height = Me.Height - _VERTICAL_SPACING

			'Set position of panel
			linksPanel.Top = _VERTICAL_SPACING

			'Do any adjustments to scroll bar.
			If linksPanel.Controls.Count > 0 Then
				' The row height is the divisor below, so the first row's height must be above
				' zero. Example: control height 22 and row height 20 give _rowHeight 20,
				' visibleRows 22 \ 20 = 1, panel height 20 and LargeChange 0. A row taller than
				' the panel gives visibleRows 0 and a panel height of 0.
				_rowHeight = linksPanel.Controls(0).Height + _VERTICAL_SPACING

				' Set height of panel to multiple of _rowHeight
				Dim visibleRows As Integer = linksPanel.Height \ _rowHeight
				linksPanel.Height = visibleRows * _rowHeight - _VERTICAL_SPACING

				' Set position of panel to it's initial location
				linksPanel.Top = _VERTICAL_SPACING

				linksPanel.VerticalScroll.SmallChange = _rowHeight
				linksPanel.VerticalScroll.LargeChange = (visibleRows - 1) * _rowHeight
			End If
		End Sub

		''' <summary>
		''' Adjusts the width of the panel and scroll bar.
		''' </summary>
		Private Sub AdjustWidth()
			If linksPanel Is Nothing Then
				Return
			End If

			AdjustRowWidth()
		End Sub

		''' <summary>
		''' Adjusts the width of the rows.
		''' </summary>
		Private Sub AdjustRowWidth()
			' Each child is converted to TAPLinksRow, so the panel must hold rows only.
			If linksPanel IsNot Nothing AndAlso linksPanel.Controls.Count > 0 Then
				For Each row As Control In linksPanel.Controls
					Dim tmpRow As TAPLinksRow = row
					tmpRow.Width = RowWidth
				Next
			End If
		End Sub

		''' <summary>
		''' Adjust the overall size of the TAPLinks control
		''' </summary>	
		''' <remarks>Must be called before any rows are added to the table.</remarks>
		Private Sub AdjustSize()
			AdjustHeight()
			AdjustWidth()
		End Sub

#End Region

#Region " Control Events "

		''' <summary>
		''' Handle enabled state change
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		Private Sub CustomFileName_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
			If _row IsNot Nothing Then
				_row.EnableRow(Me.Enabled)
			End If
		End Sub

		''' <summary>
		''' Handle changes in size
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		Private Sub CustomFileName_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
			' Every resize snaps the height back to 22, the same height the designer gives the
			' control and its minimum size, so only the width can change. Setting Height here
			' raises Resize again, but the value no longer changes, so the loop stops.
			Me.Height = 22
		End Sub

#End Region

	End Class

	''' <summary>
	''' Internal class to store Galtarix Image attribute properties
	''' </summary>
	Friend Class Destination
		Implements IDestination

		Private _requiredAttributePrefix As String = "*"
		Private _ID As String
		Private _displayName As String
		Private _required As Boolean

#Region " Destination Properties "

		Public Property ID() As String Implements IDestination.ID
			Get
				Return _ID
			End Get
			Set(ByVal value As String)
				_ID = value
			End Set
		End Property

		Public ReadOnly Property FormattedDisplayName() As String Implements IDestination.FormattedDisplayName
			Get
				If Required = True Then
					' The prefix comes from this object's own field, which defaults to "*".
					' Example: a required "FileName" displays as "*FileName".
					FormattedDisplayName = Me._requiredAttributePrefix & DisplayName
				Else
					FormattedDisplayName = DisplayName
				End If
			End Get
		End Property

		Public Property DisplayName() As String Implements IDestination.DisplayName
			Get
				Return _displayName
			End Get
			Set(ByVal value As String)
				_displayName = value
			End Set
		End Property

		Public Property Required() As Boolean Implements IDestination.Required
			Get
				Return _required
			End Get
			Set(ByVal value As Boolean)
				_required = value
			End Set
		End Property

		Public Sub Verify(ByVal source As ISource) Implements IDestination.Verify
			'If the attribute is required, check that the source text field is not empty.
			If Me.Required And source.Text = String.Empty Then
				' The display name and ID go with the exception, so the caller can report and
				' locate the missing attribute.
				Throw New RequiredAttributeMissingException("Required attribute not supplied.", Me.DisplayName, Me.ID)
			End If
		End Sub

		Friend Property RequiredAttributePrefix() As String Implements IDestination.RequiredAttributePrefix
			Get
				Return _requiredAttributePrefix
			End Get
			Set(ByVal value As String)
				_requiredAttributePrefix = value
			End Set
		End Property

#End Region

	End Class

#Region " Special Exceptions "

	''' <summary>
	''' The serialization constructor goes with Serializable so the exception can be serialized and
	''' rebuilt.
	''' </summary>
	<Serializable()> _
	Friend Class LinkedAttributeDeletedException
		Inherits TAPLibException

		Public Sub New(ByVal strMessage As String)
			MyBase.New(strMessage)
		End Sub
		Public Sub New(ByVal strMessage As String, ByVal offendingItemName As String, ByVal offendingItemID As String)
			MyBase.New(strMessage, offendingItemName, offendingItemID)
		End Sub

		Public Sub New(ByVal strMessage As String, ByVal innerException As Exception)
			MyBase.New(strMessage, innerException)
		End Sub
		Public Sub New(ByVal strMessage As String, ByVal innerException As Exception, ByVal offendingItemName As String, ByVal offendingItemID As String)
			MyBase.New(strMessage, innerException, offendingItemName, offendingItemID)
		End Sub

		Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	<Serializable()> _
	Friend Class RequiredAttributeMissingException
		Inherits TAPLibException

		Public Sub New(ByVal strMessage As String)
			MyBase.New(strMessage)
		End Sub
		Public Sub New(ByVal strMessage As String, ByVal offendingItemName As String, ByVal offendingItemID As String)
			MyBase.New(strMessage, offendingItemName, offendingItemID)
		End Sub

		Public Sub New(ByVal strMessage As String, ByVal innerException As Exception)
			MyBase.New(strMessage, innerException)
		End Sub
		Public Sub New(ByVal strMessage As String, ByVal innerException As Exception, ByVal offendingItemName As String, ByVal offendingItemID As String)
			MyBase.New(strMessage, innerException, offendingItemName, offendingItemID)
		End Sub

		Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

#End Region

#Region "Inner class"

	Friend Class MenuButton
		Inherits System.Windows.Forms.Button
		Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
			' keyData carries modifier bits, so Shift+Tab does not equal Keys.Tab and falls
			' through to the base handling. This button must sit directly in a TAPLinksRow, whose
			' parent holds the rows.
			If keyData = Keys.Tab Or keyData = Keys.Down Then
				Dim forward As Boolean = True
				Dim tmpControl As Control = Me.Parent.Parent.GetNextControl(Me.Parent, forward)
				If TypeOf tmpControl Is TAPLinksRow Then
					Dim tmpRow As TAPLinksRow = tmpControl
					tmpRow.Focus()
					Return True
				ElseIf keyData = Keys.Tab Then
					Dim tmpRow As TAPLinksRow = Me.Parent
					tmpRow.SetFocusOnSourceText()
					Return False
				End If

				Return True
			Else
				Return MyBase.ProcessCmdKey(msg, keyData)
			End If
		End Function
	End Class

#End Region

	''' <summary>
	''' Internal class to store Galtarix Image attribute properties
	''' </summary>
	Friend Class Source
		Implements ISource

		Private _ascentDataType As KfxIndexFieldType
		Private _sourceType As KfxLinkSourceType
		Private _text As String

		''' <summary>
		''' Text starts as "" so DisplayText and Verify see an empty string rather than Nothing. The
		''' setter can still assign Nothing.
		''' </summary>
		Sub New()
			'Set text to prevent null pointer execptions
			_text = ""
		End Sub

		Public Property AscentDataType() As KfxIndexFieldType Implements ISource.AscentDataType
			Get
				Return _ascentDataType
			End Get
			Set(ByVal value As KfxIndexFieldType)
				_ascentDataType = value
			End Set
		End Property

		Public Property SourceType() As KfxLinkSourceType Implements ISource.SourceType
			Get
				Return _sourceType
			End Get
			Set(ByVal value As KfxLinkSourceType)
				_sourceType = value
			End Set
		End Property

		Public Property Text() As String Implements ISource.Text
			Get
				Return _text
			End Get
			Set(ByVal value As String)
				_text = value
			End Set
		End Property

		Public ReadOnly Property DisplayText() As String Implements ISource.DisplayText
			Get
				' Example for text "Name": a capture field shows "{Name}", a batch field
				' "{$Name}", an unknown source "{@Name}", and a text constant "Name". NONE always
				' shows "" whatever the text.
				Select Case SourceType
					Case KfxLinkSourceType.ASCENT_CAPTURE_FIELD
						Return "{" & _text & "}"
					Case KfxLinkSourceType.BATCH_INDEX_FIELD
						Return "{$" & _text & "}"
					Case KfxLinkSourceType.TEXT_CONSTANT
						Return _text
					Case KfxLinkSourceType.UNKNOWN
						Return "{@" & _text & "}"
					Case KfxLinkSourceType.NONE
						Return ""
					Case Else
						Return _text
				End Select
			End Get
		End Property

	End Class

	Friend Class SourceTextBox
		Inherits System.Windows.Forms.TextBox
		Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
			Dim tmpRow As TAPLinksRow
			' Return and Escape are taken only while the row is editing a text constant. In any
			' other state they go to the base TextBox, so a key that leaves edit mode cannot also
			' trigger a second action.
			If keyData = System.Windows.Forms.Keys.Return Then
				' This box must be placed directly in a TAPLinksRow.
				tmpRow = Me.Parent
				If tmpRow.SourceTextState = TAPLinksRow.SourceTextBoxState.Editable Then
					tmpRow.FinishTextConstantEdit()
					Return True
				End If
			ElseIf keyData = System.Windows.Forms.Keys.Escape Then
				tmpRow = Me.Parent
				If tmpRow.SourceTextState = TAPLinksRow.SourceTextBoxState.Editable Then
					tmpRow.CancelTextConstantEdit()
					Return True
				End If
			End If

			Return MyBase.ProcessCmdKey(msg, keyData)
		End Function
	End Class

End Namespace

Namespace My.Resources
	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
	 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
	Friend Class Res

		Private Shared resourceMan As Global.System.Resources.ResourceManager

		Private Shared resourceCulture As Global.System.Globalization.CultureInfo

		Friend Sub New()
			MyBase.New()
		End Sub

		'<summary>
		'  Returns the cached ResourceManager instance used by this class.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
		Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Galtarix.TAPCommon.TAPControls.Res", GetType(Res).Assembly)
					resourceMan = temp
				End If
				Return resourceMan
			End Get
		End Property

		'<summary>
		'  Overrides the current thread's CurrentUICulture property for all
		'  resource lookups using this strongly typed resource class.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
		Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
			Get
				Return resourceCulture
			End Get
			Set(ByVal value As Global.System.Globalization.CultureInfo)
				resourceCulture = value
			End Set
		End Property

		Friend Shared ReadOnly Property LBL_LEGEND_TEXT() As String
			Get
				Return ResourceManager.GetString("LBL_LEGEND_TEXT", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property LinksMenuArrow() As System.Drawing.Icon
			Get
				Dim obj As Object = ResourceManager.GetObject("LinksMenuArrow", resourceCulture)
				' If the resource is missing, GetObject returns Nothing and so does this property.
				Return CType(obj, System.Drawing.Icon)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_ASCENT_CAPTURE_VALUES() As String
			Get
				Return ResourceManager.GetString("MENU_ASCENT_CAPTURE_VALUES", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_BATCH_FIELDS() As String
			Get
				Return ResourceManager.GetString("MENU_BATCH_FIELDS", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_CUSTOM_CONSTANTS() As String
			Get
				Return ResourceManager.GetString("MENU_CUSTOM_CONSTANTS", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_DOCUMENT_INDEX_FIELDS() As String
			Get
				Return ResourceManager.GetString("MENU_DOCUMENT_INDEX_FIELDS", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_FOLDER_INDEX_FIELDS() As String
			Get
				Return ResourceManager.GetString("MENU_FOLDER_INDEX_FIELDS", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_TEXT_CONSTANT() As String
			Get
				Return ResourceManager.GetString("MENU_TEXT_CONSTANT", resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property MENU_UNLINK() As String
			Get
				Return ResourceManager.GetString("MENU_UNLINK", resourceCulture)
			End Get
		End Property
	End Class
End Namespace
