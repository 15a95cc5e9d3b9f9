' Shows a scrolling vertical list of link rows, each pairing a destination with a source, under
' two column headings and an optional legend. Init must supply the setup data before any AddRow
' call. Every AddRow overload fills in defaults and ends in the one that builds a TAPLinksRow,
' stacks it under the last row and forwards its events as this control's own events. AdjustHeight
' trims the panel to a whole number of rows, measured from the first row. AdjustWidth then splits
' the width between the headings and the rows, leaving room for a scroll bar when RowWidth expects
' one. After a thumb drag, the scroll handler snaps the view to a row boundary.
Imports Galtarix.ReleaseLib
Imports Galtarix.TAPCommon.TAPLib

Namespace TAPCommon.TAPControls

Partial Friend Class TAPLinks
    Inherits System.Windows.Forms.UserControl

#Region "Constants"

    ''' <summary>
    ''' Pixel gap used between rows, between the headings and the panel, and above the legend.
    ''' </summary>
    Private ReadOnly _VERTICAL_SPACING As Integer = 3
    Private ReadOnly _HORIZONTAL_SPACING As Integer = 3
    ''' <summary>
    ''' Upper bound applied by the MaxEditTextLength setter. The field's initial default is not
    ''' passed through that setter.
    ''' </summary>
    Private ReadOnly LARGEST_MAX_LENGTH As Integer = 254

#End Region

#Region "Instance Variables"

    Private _setupData As IReleaseSetupDataNet
    ''' <summary>
    ''' Holds only the most recently added row. Each row's events are wired by AddHandler in AddRow,
    ''' not through this field.
    ''' </summary>
    Private WithEvents _row As TAPLinksRow
    Private _maxEditTextLength As Integer = 32767
    ''' <summary>
    ''' Row pitch, meaning the first row's height plus spacing. It stays 0 until AdjustHeight
    ''' measures a row, and the scroll handler checks for that before dividing.
    ''' </summary>
    Private _rowHeight As Integer = 0
    Private _customMenuTextList() As String
    Private _customMenuCaption As String
    Private _requiredAttributePrefix As String = "*"
    Private m_showLegend As Boolean
    ''' <summary>
    ''' Direction of the last thumb drag, recorded on ThumbTrack and read on ThumbPosition to choose
    ''' which row boundary to snap to.
    ''' </summary>
    Private _scrolledUp As Boolean
    Private _scrolledDown As Boolean
    Private _customProperties As ICustomPropertiesNet

#End Region

#Region "Events"

    Public Event RowTextChanged(ByVal row As TAPLinksRow)
    Public Event RowUserTextChanged(ByVal row As TAPLinksRow)
    Public Event RowChanged(ByVal row As TAPLinksRow)
    Public Event RowBeforeChange(ByVal row As TAPLinksRow)
    Public Event RowAfterChange(ByVal row As TAPLinksRow)
    Public Event RowCancelChange(ByVal row As TAPLinksRow)
    Public Event MenuCancelled()

#End Region

    'constructor
    Public Sub New()
        InitializeComponent()
        ' Layout is suspended so the legend and size changes below are applied in one pass.
        linksPanel.SuspendLayout()
        SuspendLayout()

        m_showLegend = True
        lblLegend.Text = String.Format(My.Resources.Res.LBL_LEGEND_TEXT, RequiredAttributePrefix)

        AdjustSize()
        ' The control takes no tab stop until AddRow adds the first row.
        Me.TabStop = False
        linksPanel.ResumeLayout()
        ResumeLayout()
    End Sub

    Public Overloads Sub Init(ByVal setupData As IReleaseSetupDataNet)

        _setupData = setupData
        ' Init must run before AddRow, because CheckInit throws while _setupData is Nothing.
        _customProperties = _setupData.ICustomPropertiesNet
    End Sub

    Friend ReadOnly Property RowWidth() As Integer
        Get

            Dim scrollBarWidth As Integer = SystemInformation.VerticalScrollBarWidth

            Dim MINIMUM_ROW_HEIGHT As Integer = 20
            ' Estimates the rows' height from a 20-pixel minimum per row. For example, 5 rows give
            ' 5*20 + 3*4 = 112, so a panel 100 high needs a scroll bar. With no rows the total is
            ' -3, so the full panel width is returned.
            Dim totalHeight As Integer = Rows.Count * MINIMUM_ROW_HEIGHT + _VERTICAL_SPACING * (Rows.Count - 1)
            Dim verticalScrollBarNeeded As Boolean = (linksPanel.Height <= totalHeight)
            If Not verticalScrollBarNeeded Then
                Return linksPanel.Width
            End If
            Dim widthWithScrollBar As Integer = (linksPanel.Width - scrollBarWidth)

            ' Getting this width also resizes any row that differs and re-runs AdjustWidth, so
            ' reading RowWidth has side effects on the layout. For example, a 300-wide panel with
            ' a 17-pixel scroll bar gives 283.
            For Each row As TAPLinksRow In Rows
                If row.Width <> widthWithScrollBar Then
                    row.Width = widthWithScrollBar
                    AdjustWidth()
                End If
            Next
            Return widthWithScrollBar
        End Get
    End Property

    Friend ReadOnly Property HorizontalSpacing() As Integer
        Get
            Return _HORIZONTAL_SPACING
        End Get
    End Property

    Friend ReadOnly Property ReleaseSetupData() As IReleaseSetupDataNet
        Get
            Return _setupData
        End Get
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Gets or sets the text for the heading for the left column.")> _
    Public Property SourceHeadingText() As String
        Get
            Return _sourceHeadingTextBox.Text
        End Get
        Set(ByVal value As String)
            _sourceHeadingTextBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Gets or sets the text for the heading for the right column.")> _
    Public Property DestinationHeadingText() As String
        Get
            Return _destinationHeadingTextBox.Text
        End Get
        Set(ByVal value As String)
            _destinationHeadingTextBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Gets or sets the text prefix to be prepended to required destination attributes")> _
    Public Property RequiredAttributePrefix() As String
        Get
            Return _requiredAttributePrefix
        End Get
        Set(ByVal value As String)
            _requiredAttributePrefix = value
            ' The legend text embeds the prefix, so it is rebuilt whenever the prefix changes.
            lblLegend.Text = String.Format(My.Resources.Res.LBL_LEGEND_TEXT, RequiredAttributePrefix)
        End Set
    End Property

    <System.ComponentModel.Description("Indicates whether the control shows the legend.")> _
    <System.ComponentModel.Category("Appearance")> Public Property ShowLegend() As Boolean
        Get
            Return m_showLegend
        End Get
        Set(ByVal value As Boolean)
            m_showLegend = value
            ' The panel height depends on whether the legend takes space, so the whole layout is
            ' redone.
            AdjustSize()
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("The maximum length for the text entered in a text box. It sets the TextBox.MaxLength property.")> _
    Public Property MaxEditTextLength() As Integer
        Get
            Return _maxEditTextLength
        End Get
        Set(ByVal value As Integer)
            _maxEditTextLength = value
            ' Values above the cap are clamped; for example, 1000 becomes 254. Values below the
            ' cap, negative ones included, are kept as given.
            If _maxEditTextLength > LARGEST_MAX_LENGTH Then

                _maxEditTextLength = LARGEST_MAX_LENGTH
            End If
        End Set
    End Property


    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Rows() As System.Collections.Generic.IList(Of TAPLinksRow)
        Get
            ' Builds a new list on each call, so changing it does not add or remove panel
            ' controls. Every panel control is cast to TAPLinksRow.
            Dim rowList As New System.Collections.Generic.List(Of TAPLinksRow)
            Dim c As Control

            Dim row As TAPLinksRow
            For Each c In linksPanel.Controls
                row = CType(c, TAPLinksRow)
                rowList.Add(row)

            Next c
            Return rowList
        End Get
    End Property

    <System.ComponentModel.Description("Gets or sets the menu item names for the custom menu."), _
    System.ComponentModel.Category("Appearance")> _
    Public Property CustomMenuItems() As String()
        Get
            Return _customMenuTextList
        End Get
        Set(ByVal value As String())
            _customMenuTextList = value
        End Set
    End Property
    <System.ComponentModel.Description("Gets or sets the caption for the custom menu."), _
        System.ComponentModel.Category("Appearance")> _
    Public Property CustomMenuCaption() As String
        Get
            ' VB compares Nothing as equal to "", so an unset caption also falls back to the
            ' resource text. That text is then stored for later calls.
            If _customMenuCaption = "" Then
                _customMenuCaption = My.Resources.Res.MENU_CUSTOM_CONSTANTS
            End If
            Return _customMenuCaption
        End Get
        Set(ByVal value As String)
            _customMenuCaption = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
       Public ReadOnly Property HasLinkedRows() As Boolean
        Get
            ' Stops at the first linked row, so it is False when there are no rows.
            For Each row As TAPLinksRow In Rows
                If row.IsLinked Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Sub AddRow(ByVal destinationName As String, ByVal sourceText As String)
        AddRow(destinationName, sourceText, False)
    End Sub

    Public Sub AddRow(ByVal destinationName As String, ByVal sourceText As String, ByVal SupportMultiMacro As Boolean)
        ' Wraps a bare display name in a new Destination, so that row's other destination members
        ' keep their defaults.
        Dim dd As New Destination
        dd.DisplayName = destinationName
        AddRow(dd, sourceText, SupportMultiMacro)
    End Sub

    Public Sub AddRow(ByVal destination As IDestination, ByVal sourceText As String, ByVal SupportMultiMacro As Boolean)
        ' A plain-text source has no link source type and data type 0.
        Dim s As New Source()
        With s
            .Text = sourceText
            .SourceType = KfxLinkSourceType.KFX_LINK_SOURCE_NONE
            .AscentDataType = 0
        End With
        AddRow(destination, s, SupportMultiMacro)
    End Sub

    Public Sub AddRow(ByVal destination As IDestination, ByVal sourceText As String)
        Dim s As New Source()
        With s
            .Text = sourceText
            .SourceType = KfxLinkSourceType.KFX_LINK_SOURCE_NONE
            .AscentDataType = 0
        End With
        AddRow(destination, s, False)
    End Sub

    Public Sub AddRow(ByVal destination As IDestination, ByVal source As ISource)
        AddRow(destination, source, False)
    End Sub

    Public Sub AddRow(ByVal destination As IDestination, ByVal source As ISource, ByVal SupportMultiMacro As Boolean)
        ' Checks run in order: initialisation first, then the display name.
        CheckInit()
        If destination.DisplayName = "" Then
            ' The stack frame supplies the current method's name, so the exception message names
            ' the method that rejected the destination.
            Dim stack As New StackFrame(False)
            Dim msg As String = String.Format("The 'Name' member of the {0} is empty in {1}.{2}", _
                         GetType(IDestination).Name, Me.GetType().Name, stack.GetMethod().Name)
            Throw New System.ArgumentException(msg)
        End If
        _row = New TAPLinksRow(destination, source, Me, SupportMultiMacro)
        ' The first row sits at the top of the panel and makes the control a tab stop. Each later
        ' row goes below the last control's bottom plus the spacing.
        If linksPanel.Controls.Count = 0 Then
            _row.Top = 0
            Me.TabStop = True
        Else
            _row.Top = linksPanel.Controls(linksPanel.Controls.Count - 1).Bottom + _VERTICAL_SPACING
        End If

        AddHandler _row.sourceTextChanged, AddressOf RowTextChangedHandler
        AddHandler _row.sourceUserTextChanged, AddressOf RowUserTextChangedHandler
        AddHandler _row.sourceChanged, AddressOf RowChangedHandler
        AddHandler _row.sourceBeforeChange, AddressOf RowBeforeChangeHandler
        AddHandler _row.sourceAfterChange, AddressOf RowAfterChangeHandler
        AddHandler _row.sourceCancelChange, AddressOf RowAfterCancelHandler
        AddHandler _row.menuCancelled, AddressOf MenuCancelledHandler
        linksPanel.Controls.Add(_row)
        ' Only the first row triggers AdjustHeight, because the row pitch is measured from the
        ' first control. Later rows are assumed to share its height.
        If linksPanel.Controls.Count = 1 Then
            AdjustHeight()
        End If
    End Sub

    Public Sub RemoveAllRows()
        ' The next AddRow finds an empty panel, so its row re-measures the row height. The old rows
        ' are disposed, so their window handles are freed.
        For nRow As Integer = linksPanel.Controls.Count - 1 To 0 Step -1
            linksPanel.Controls(nRow).Dispose()
        Next
        linksPanel.Controls.Clear()
    End Sub

    Public Sub SetLinkFocus(ByVal destinationID As String)
        ' An unknown ID makes GetRowByID return Nothing, so the Focus call then raises a
        ' NullReferenceException.
        Dim row As TAPLinksRow = GetRowByID(destinationID)
        row.Focus()
    End Sub

    Public Function GetRowByID(ByVal ID As String) As TAPLinksRow
        ' Linear search; the first row whose destination ID matches wins.
        For Each row As TAPLinksRow In Rows
            If row.Destination.ID = ID Then
                Return row
            End If
        Next
        Return Nothing
    End Function

    Public Sub Verify()
        ' Delegates to each row in panel order.
        For Each row As TAPLinksRow In Rows
            row.Verify()
        Next
    End Sub

    Public Function FindRowByDestinationDisplayName(ByVal name As String) As TAPLinksRow

        For Each row As TAPLinksRow In Rows
            If row.Destination.DisplayName = name Then
                Return row
            End If
        Next
        ' When no name matches, a detached row with an empty Destination and Source is returned
        ' instead of Nothing. It is not added to the panel and has no forwarded events.
        Return New TAPLinksRow(New Destination, New Source, Me, False)
    End Function


    'Verify object init
    Private Sub CheckInit()
        If _setupData Is Nothing Then
            Throw New InvalidOperationException("You must initialize TAPLinks before using it.  Call Init().")
        End If
    End Sub

    'events pass-through
    Private Sub RowTextChangedHandler(ByVal row As TAPLinksRow)
        ' Each row event maps one-to-one to a control event carrying the same row. Source cancel
        ' is surfaced as RowCancelChange.
        RaiseEvent RowTextChanged(row)
    End Sub

    Private Sub RowUserTextChangedHandler(ByVal row As TAPLinksRow)
        RaiseEvent RowUserTextChanged(row)
    End Sub

    Private Sub RowChangedHandler(ByVal row As TAPLinksRow)
        RaiseEvent RowChanged(row)
    End Sub

    Private Sub RowBeforeChangeHandler(ByVal row As TAPLinksRow)
        RaiseEvent RowBeforeChange(row)
    End Sub

    Private Sub RowAfterChangeHandler(ByVal row As TAPLinksRow)
        RaiseEvent RowAfterChange(row)
    End Sub

    Private Sub RowAfterCancelHandler(ByVal row As TAPLinksRow)
        RaiseEvent RowCancelChange(row)
    End Sub

    Private Sub MenuCancelledHandler()
        RaiseEvent MenuCancelled()
    End Sub

    Private Sub AdjustHeight()
        If linksPanel IsNot Nothing Then
            If m_showLegend Then
                ' Starts from the space left below the heading and above the legend, if shown.
                linksPanel.Height = (Me.Height - destinationHeadingTextBox.Height - legendPanel.Height - _VERTICAL_SPACING)
            Else
                linksPanel.Height = (Me.Height - destinationHeadingTextBox.Height - _VERTICAL_SPACING)
            End If
            linksPanel.Top = destinationHeadingTextBox.Bottom + _VERTICAL_SPACING
            If linksPanel.Controls.Count > 0 Then
                _rowHeight = linksPanel.Controls(0).Height + _VERTICAL_SPACING
                ' Shrinks the panel to whole rows minus the trailing gap. For example, 157 pixels
                ' with a 25-pixel pitch fit 6 rows, giving a height of 6*25 - 3 = 147 and a page
                ' scroll of 5*25 = 125.
                Dim visibleRows As Integer = linksPanel.Height \ _rowHeight
                linksPanel.Height = visibleRows * _rowHeight - _VERTICAL_SPACING
                linksPanel.Top = sourceHeadingTextBox.Bottom + _VERTICAL_SPACING
                linksPanel.VerticalScroll.SmallChange = _rowHeight
                ' A page scroll moves one row less than the visible count, so the last visible row
                ' stays in view, and none when no whole row fits.
                linksPanel.VerticalScroll.LargeChange = Math.Max(visibleRows - 1, 0) * _rowHeight
            End If

            If m_showLegend Then
                legendPanel.Visible = True
                ' The legend sits just below the trimmed panel, so it moves whenever the panel
                ' height changes.
                legendPanel.Top = linksPanel.Top + linksPanel.Height + _VERTICAL_SPACING
            Else
                legendPanel.Visible = False
            End If
        End If
    End Sub

    Private Sub AdjustWidth()
        If linksPanel IsNot Nothing Then
            ' Splits the width minus one gap between the two headings. With RowWidth 284, the
            ' destination heading gets 281\2 = 140 and the source heading gets 284 - 140 - 3 =
            ' 141, taking the odd pixel.
            Dim widthOfEachHeader As Integer = (RowWidth - _HORIZONTAL_SPACING) \ 2
            Dim headerWidth As Integer = RowWidth - widthOfEachHeader - _HORIZONTAL_SPACING
            destinationHeadingTextBox.Width = widthOfEachHeader
            sourceHeadingTextBox.Width = headerWidth
            ' The source heading is placed to the right of the destination heading, one gap away.
            sourceHeadingTextBox.Left = destinationHeadingTextBox.Right + _HORIZONTAL_SPACING

            AdjustRowWidth()
        End If
    End Sub

    Private Sub AdjustRowWidth()
        If linksPanel IsNot Nothing AndAlso linksPanel.Controls.Count > 0 Then
            Dim c As Control
            For Each c In linksPanel.Controls
                Dim row As TAPLinksRow = CType(c, TAPLinksRow)
                ' Each row takes the scroll-bar-aware width from RowWidth.
                row.Width = RowWidth
            Next c
        End If
    End Sub

    Private Sub AdjustSize()
        ' Height goes first, because RowWidth reads the panel height to decide whether a scroll
        ' bar takes width.
        AdjustHeight()
        AdjustWidth()
    End Sub

    Private Sub TAPLinks_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        AdjustSize()
    End Sub
    Private Sub linksPanel_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles linksPanel.Scroll
        If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            ' Only an actual thumb movement updates the direction flags, so a drag that ends where
            ' it started keeps the previous direction.
            If e.Type = ScrollEventType.ThumbTrack AndAlso e.OldValue <> e.NewValue Then
                If e.NewValue < e.OldValue Then
                    _scrolledUp = True
                    _scrolledDown = False
                Else
                    _scrolledDown = True
                    _scrolledUp = False
                End If
            End If
            ' On thumb release, a position between rows is snapped to a row start. With a 25-pixel
            ' pitch and a value of 60, an upward drag gives 50 and a downward drag gives 75.
            If e.Type = ScrollEventType.ThumbPosition AndAlso _rowHeight > 0 AndAlso e.NewValue Mod _rowHeight <> 0 Then
                If _scrolledUp Then
                    linksPanel.VerticalScroll.Value = linksPanel.VerticalScroll.Value \ _rowHeight * _rowHeight
                ElseIf _scrolledDown Then
                    linksPanel.VerticalScroll.Value = (linksPanel.VerticalScroll.Value \ _rowHeight + 1) * _rowHeight
                End If
            End If
        End If

    End Sub

End Class
End Namespace
