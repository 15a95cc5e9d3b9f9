#Region "Imports"

Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Galtarix.TAPCommon.TAPControls
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.ReleaseLib
Imports Galtarix.FaxRel.Connector

#End Region

Namespace FaxRel.Connector
Partial Friend Class SetupForm
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

    Dim m_oSetup As Setup
    Dim m_strHelpPath As String
    ''' <summary>
    ''' Holds the destination ID whose row receives focus when the form is shown. Nothing means no
    ''' row is focused.
    ''' </summary>
    Dim m_DeletedDestinationID As String

    ''' <summary>
    ''' Set from the action handler. It makes OK run the usage check even when the setup itself is
    ''' not dirty, and is cleared after a successful Apply.
    ''' </summary>
    Private m_bFieldsDirty As Boolean
    Private Enum ShiftConstants As Integer
        ShiftMask = 1            ' 0001 SHIFT key mask.
        CtrlMask = 2             ' 0010 CTRL key mask.
        AltMask = 4              ' 0100 ALT key mask.
    End Enum

    ''' <summary>
    ''' Stays False until SetupForm_Shown has finished loading. Change handlers mark the setup dirty
    ''' only after that.
    ''' </summary>
    Private m_bFormShown As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of the SetupForm class.
    ''' </summary>
    ''' <param name="setup">Setup objecte to be rendered on the form</param>
    Public Sub New(ByVal setup As Setup)
        InitializeComponent()
        m_oSetup = setup
        m_strHelpPath = GeneralUtil.GetHelpFilePath("KCEC-Fax.chm")
        m_DeletedDestinationID = Nothing
        m_bFieldsDirty = False
    End Sub
#End Region

#Region "To show form, override newly introduced ShowDialog function and handle optional deleted destination ID param"
    ''' <summary>
    ''' Invokes this windows's ShowDialog function and handles optional deleted destination ID 
    ''' </summary>
    Public Overloads Function ShowDialog(Optional ByVal oActionEventHandler As ActionEventHandler = Nothing) As System.Windows.Forms.DialogResult
        ' When an action handler is passed, the dialog opens on the fields tab. SetupForm_Shown
        ' reads these values, so they must be set before MyBase.ShowDialog.
        If oActionEventHandler IsNot Nothing Then
            ctlTabSetup.SelectedTab = ctlTbPgFields
            m_DeletedDestinationID = oActionEventHandler.DeletedDestinationID

            'set dirty flag so that when Apply button pressed, can apply fields changes to database for user.
            m_bFieldsDirty = oActionEventHandler.IsDirty
        End If
        Return MyBase.ShowDialog()
    End Function
#End Region

#Region "SetupForm Properties"

    ''' <summary>
    ''' Returns the clsSetup attribute.
    ''' </summary>
    Public ReadOnly Property ClsSetup() As Setup
        Get
            Return m_oSetup
        End Get
    End Property

    ''' <summary>
    ''' Returns the Connector for the Fax Server Selected by the User
    ''' </summary>
    Public ReadOnly Property SelectedConnector() As IConnector
        Get
            Return GetCurrentConnectorFromComboBox()
        End Get
    End Property

    ''' <summary>
    ''' Returns the IsDirty attribute of the associated Setup object and
    ''' it enables the Apply button when True.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Return m_oSetup.IsDirty
        End Get
        Set(ByVal value As Boolean)
            m_oSetup.IsDirty = value
            cmdApply.Enabled = value
        End Set
    End Property

#End Region

#Region "SetupForm Private Methods"

    ''' <summary>
    ''' Returns Nothing when no item is selected.
    ''' </summary>
    Private Function GetCurrentConnectorFromComboBox() As IConnector
        Return DirectCast(cboFaxServer.SelectedItem, IConnector)
    End Function
    ''' <summary>
    ''' Returns True when the form may close. Yes closes only if the save succeeds, No discards
    ''' changes by clearing the dirty flag, and Cancel keeps the form open.
    ''' </summary>
    Private Function ConfirmChanges() As Boolean

        Dim result As Boolean
        If (m_oSetup.IsDirty) Then

            Dim saveResult As DialogResult = MessageBox.Show(My.Resources.MSG_WARNING_CANCEL_SAVE,
                    My.Resources.COMMON_SHORT_TITLE,
                    MessageBoxButtons.YesNoCancel,
                    MessageBoxIcon.Question)

            If (saveResult = DialogResult.Yes) Then

                result = SaveSetupData()
            ElseIf (saveResult = DialogResult.No) Then

                m_oSetup.IsDirty = False
                result = True
            Else
                result = False
            End If
        Else
            result = True
        End If

        Return result

    End Function

    Private Function SaveSetupData() As Boolean

        ' Order matters here. Form values are copied into the setup before Verify runs, links are
        ' rebuilt only after both Verify calls pass, and the usage check runs last. A return of
        ' False means the user should stay on the form. Result stays False until the usage check
        ' sets it, so an unexpected error saves nothing.
        Dim message As String = String.Empty
        Dim result As Boolean = False
        Try
            ' Set the Name
            m_oSetup.SetupDataNet.Name = txtName.Text.Trim()

            ' Set the Fax Server Properties on the Setup object.
            Dim faxServerSetup As FaxServerSetup = m_oSetup.ClsFaxServerSetup

            faxServerSetup.InternalConnectorName = GetCurrentConnectorFromComboBox().InternalName
            ' Values are trimmed before they are stored.
            faxServerSetup.Path = txtPath.Text.Trim()
            faxServerSetup.Username = txtUsername.Text.Trim()
            faxServerSetup.Password = txtPassword.Text.Trim()

            'Verify all values are set and valid
            m_oSetup.Verify()
            ctlLnkIndexFields.Verify()

            'Set Links Rows to setupDataNet object
            Dim setupDataNet As IReleaseSetupDataNet = m_oSetup.SetupDataNet
            ' Links are rebuilt from scratch on every save, so a row cleared in the grid leaves no
            ' stale link. Each grid row gives one link, keyed by its destination ID.
            setupDataNet.ILinksNet.RemoveAll()
            Using rows As IEnumerator(Of TAPLinksRow) = ctlLnkIndexFields.Rows.GetEnumerator
                Dim row As TAPLinksRow
                While rows.MoveNext
                    row = rows.Current
                    setupDataNet.ILinksNet.Add(row.Source.Text, row.Source.SourceType, row.Destination.ID)
                End While
            End Using

            AddAssignedVariablesOrIndexes(setupDataNet.ILinksNet)

            'verify user will use all document classed back index fields.
            result = VerifyIndexFieldsUsage()

        Catch ex As InvalidUsernameException
            ' The tab indexes follow the order in which the pages are added to ctlTabSetup.
            ctlTabSetup.SelectTab(Constants.TabPageIndexEnum.FaxServerTab)
            txtUsername.Focus()
            result = False
            message = ex.Message
        Catch ex As InvalidPathException
            ctlTabSetup.SelectTab(Constants.TabPageIndexEnum.FaxServerTab)
            txtPath.Focus()
            result = False
            message = ex.Message
        Catch ex As RequiredAttributeMissingException
            ctlTabSetup.SelectTab(Constants.TabPageIndexEnum.FaxSettingsTab)
            Dim row As TAPLinksRow = ctlLnkIndexFields.GetRowByID(ex.OffendingItemID)
            If row IsNot Nothing Then
                row.Focus()
            End If
            result = False
            message = String.Format(My.Resources.ERROR_EMPTY_FIELD, ex.OffendingItemName)
        Finally
            ' A failure without a message comes from VerifyIndexFieldsUsage, where the user has
            ' already answered a dialog, or from an unexpected error, which the caller shows.
            If Not result AndAlso Not String.IsNullOrEmpty(message) Then
                MessageBox.Show(message,
                            My.Resources.COMMON_SHORT_TITLE,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            End If

            ' The stored setup is written here, after validation and the usage check have set
            ' result.
            If result Then
                'call save function
                m_oSetup.SaveSetupData()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' This function builds a message such that all the fields contained in the field 
    ''' array will be listed and they will display in the multi-line textbox in columns row -by-row.
    '''
    ''' Because each line is appended with carriage-return and line-feed, the actual contents will
    ''' consist of rows, not columns. The word wrap will set the end-of-line point at the sum of
    ''' units for: one tab, the number of characters for the longest field name, character width,
    ''' and an empty space.
    ''' ==>showing 10 fields and more on More lines 
    ''' </summary>
    ''' <param name="fields">The listing items as a string array</param>
    ''' <param name="strPrefix">String used to prefix each listing entry</param>
    ''' <returns>String with proper crlfs in place for a vertical listing within a Textbox widget</returns>
    Private Function BuildFormatedMessage(ByVal fields() As String, ByVal strPrefix As String) As String
        Dim message As String = String.Empty
        ' With 10 or more fields, only the first 9 are listed, followed by a line with
        ' MSG_LISTING_ANDMORE. For example, 12 names give 9 entries plus that line, and so do
        ' exactly 10. The prefix goes before every entry, so "A" and "B" with a CRLF, tab and "- "
        ' prefix become two indented dash lines.
        If fields.Length >= 10 Then
            message = strPrefix & String.Join(strPrefix, fields, 0, 9) & vbCrLf & vbTab & My.Resources.MSG_LISTING_ANDMORE
        Else
            message = strPrefix & String.Join(strPrefix, fields)
        End If
        Return message
    End Function

    ''' <summary>
    ''' Verify that user wil use all document classed back index fields.
    ''' </summary>
    ''' <returns>true if user continue to save the fields list configuration </returns>
    Private Function VerifyIndexFieldsUsage() As Boolean
        ' Reports index fields and batch fields that no grid row references. The unused names are
        ' thrown as UnusedFieldsException and caught below, so both lists reach the dialogs
        ' together. Any other exception returns False, which blocks the save without a message.
        Try
            Dim ocollUnusedFields As ArrayList = New ArrayList()
            Dim ocollUnusedBatchFields As ArrayList = New ArrayList()

            Using collEnum As New ComEnumerator(m_oSetup.SetupDataNet.IIndexFieldsNet.GetEnumerator())

                While collEnum.MoveNext()

                    Dim oIndexField As IIndexField = CType(collEnum.Current, IIndexField)

                    ' The ComDisposer is disposed at the end of each pass, before the next field
                    ' is fetched.
                    Using New ComDisposer(oIndexField)

                        'Ignore those doc fields that have missing folder info
                        If String.IsNullOrEmpty(oIndexField.FolderClassName) = False Then
                            'WSS #2391: Check to see if field not used in Index Field template tab
                            If IsIndexValueUsed(oIndexField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_IFLD) = False Then
                                ocollUnusedFields.Add(oIndexField.Name)
                            End If
                        End If
                    End Using
                End While

                Using collEnumBatchFields As New ComEnumerator(m_oSetup.SetupDataNet.IBatchFieldsNet.GetEnumerator())
                    While collEnumBatchFields.MoveNext()
                        Dim oBatchField As IBatchField = CType(collEnumBatchFields.Current, IBatchField)
                        Using New ComDisposer(oBatchField)
                            'WSS #2391: Check to see if batch field not used in link constants ( CCS) tab
                            If IsIndexValueUsed(oBatchField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_BATCH_FIELD) = False Then
                                ocollUnusedBatchFields.Add(oBatchField.Name)

                            End If
                        End Using
                    End While
                End Using
            End Using

            If ocollUnusedFields.Count > 0 Or ocollUnusedBatchFields.Count > 0 Then
                Dim arrDocFields As String() = ocollUnusedFields.ToArray(GetType([String])) 'Need 2 because they show up at different time during save
                Dim arrBatchFields As String() = ocollUnusedBatchFields.ToArray(GetType([String])) 'Need 2 because they show up at different time during save
                Throw New UnusedFieldsException("You have Index Fields not being used.", _
                                                arrDocFields, _
                                                arrBatchFields)
            End If


            VerifyIndexFieldsUsage = True
        Catch oException As UnusedFieldsException

            Dim arrDocumentClass As String() = oException.DocumentFields
            ' None means the document-field dialog was not shown.
            Dim eDialogResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None

            Dim strMsg As String
            Dim strPrefix As String = String.Format("{0}{1}- ", vbCrLf, vbTab)
            If (arrDocumentClass IsNot Nothing) Then
                If (arrDocumentClass.Length > 0) Then
                    strMsg = BuildFormatedMessage(arrDocumentClass, strPrefix)

                    Dim strDocs As String = String.Format("{0}{1}", My.Resources.MSG_WARNING_INDEXFIELDS_NOT_USED, strMsg)

                    eDialogResult = MessageBox.Show(strDocs, _
                                           My.Resources.COMMON_SHORT_TITLE, _
                                           MessageBoxButtons.OKCancel, _
                                           MessageBoxIcon.Information)
                End If
            End If

            ' The batch-field dialog appears only when no document-field dialog was shown or the
            ' user chose OK in it.
            If eDialogResult = DialogResult.None Or eDialogResult = DialogResult.OK Then
                Dim arrBatchClass As String() = oException.BatchFields
                If (arrBatchClass IsNot Nothing) Then
                    If (arrBatchClass.Length > 0) Then
                        strMsg = BuildFormatedMessage(arrBatchClass, strPrefix)

                        Dim strBatchs As String = String.Format("{0}{1}", My.Resources.MSG_WARNING_BATCHFIELDS_NOT_USED, strMsg)

                        eDialogResult = MessageBox.Show(strBatchs, _
                                               My.Resources.COMMON_SHORT_TITLE, _
                                               MessageBoxButtons.OKCancel, _
                                               MessageBoxIcon.Information)

                    End If
                End If
            End If

            ' Only Cancel in either dialog stops the save. OK, or no dialog at all, lets it go
            ' ahead.
            If eDialogResult = DialogResult.Cancel Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns True when any IFLD, constant, picklist or batch field row contains the macro name
    ''' built from strName and eIndexFieldType. Rows of other source types are never searched. For
    ''' example, a constant row whose text embeds an index field's macro counts as using that field.
    ''' </summary>
    Private Function IsIndexValueUsed(ByVal strName As String, ByVal eIndexFieldType As KfxLinkSourceType) As Boolean
        Dim strMacroName As String = MacroBuilder.BuildMacroName(strName, eIndexFieldType)

        Using oRowEnum As IEnumerator(Of TAPLinksRow) = ctlLnkIndexFields.Rows.GetEnumerator
            Dim row As TAPLinksRow
            While oRowEnum.MoveNext
                row = oRowEnum.Current
                Dim rowSourceText As String = row.SourceText

                Select Case row.Source.SourceType
                    Case KfxLinkSourceType.KFX_LINK_SOURCE_IFLD
                        If Not String.IsNullOrEmpty(rowSourceText) Then
                            If rowSourceText.IndexOf(strMacroName) >= 0 Then
                                'Check row available
                                Return True
                            End If
                        End If
                    Case KfxLinkSourceType.KFX_LINK_SOURCE_CONSTANT
                        If Not String.IsNullOrEmpty(rowSourceText) Then
                            If rowSourceText.IndexOf(strMacroName) >= 0 Then
                                Return True
                            End If
                        End If
                    Case KfxLinkSourceType.KFX_LINK_SOURCE_PICKLIST
                        If rowSourceText.IndexOf(strMacroName) >= 0 Then
                            Return True
                        End If
                    Case KfxLinkSourceType.KFX_LINK_SOURCE_BATCH_FIELD
                        If Not String.IsNullOrEmpty(rowSourceText) Then
                            If rowSourceText.IndexOf(strMacroName) >= 0 Then
                                Return True
                            End If
                        End If
                End Select

            End While
        End Using
        Return False

    End Function
    ''' <summary>
    ''' This function handles all Assigned Batch Variables, Assigned Document Class Fields
    ''' , and Assigned Batch Class Fields used in this Link.  Both the Batch Class Schema and
    ''' the Link Schema are circular lists, therefore everything linked can be easily found
    ''' in the other instance.  The problem is to determine which fields need to have indexes
    ''' assigned and which don't.  For Batch Variables, this could be done the same as for
    ''' Document Class and Batch Class.  But in the example of a document its transferred with
    ''' X, and Y is transferred with document.  But not X and Y.  To simplify we are assuming:
    ''' 1. fields will only be defined as used in links once
    ''' 2. In the case where the document is send with X, and the document is also sent with Y, but
    ''' not necessarily sent with both X and Y together X and only X will be sent individually with
    ''' an index and Y will be handled by the Connector Logic or the Document, X only option is the
    ''' only selected link, and X and Y are at the same level, and a link of X and the Document to
    ''' Y (like in the example above) has never been specified we have two possible options as to
    ''' the order of calling:
    ''' 1. Assign Y index for the Document
    ''' 2. Assign X index for the Document
    ''' If option 1 is done we get no errors in the Assignment Process however the transferred
    ''' document will be missing the link to the document Y.  If option 2 is done then we get
    ''' a Validation Error.  So, for this reason NEVER handle Batch Variables is the same manner
    ''' as either Document or Batch Class in regards to Assigning Indexes.  Only assign indexes
    ''' to Batch Variables in the Finish Process Phase if, and only if, they are found in the
    ''' link.  Any omissions are due to logic in the connector or options selected by the end
    ''' user.
    ''' </summary>
    ''' <remarks>
    ''' The logic behind the fact that we do this backwards from what makes sense may be the
    ''' fact that the set of fields transferred by the user with a single document vs. the
    ''' set of fields transferred by the user in the same batch file (as different documents in
    ''' the file or with the batch instance) may not always be the same.
    ''' We add both Document fields and Batch Fields only if they are used within a link.
    ''' </remarks>
    Private Sub AddAssignedVariablesOrIndexes(ByVal oLinksNet As ILinksNet)

        ' Takes a snapshot of the grid rows so the loops below scan plain LinkRow values instead
        ' of the control's rows.
        Dim linkerList As New List(Of LinkRow)()
        Using rows As IEnumerator(Of TAPLinksRow) = ctlLnkIndexFields.Rows.GetEnumerator
            While rows.MoveNext
                Dim row As TAPLinksRow = rows.Current
                linkerList.Add(New LinkRow(row.Source.Text, row.Source.SourceType, row.Destination.ID))
            End While
        End Using

        'Find all the Batch Variables that are currently used, and add them back in
        Dim oLinkRow As LinkRow = Nothing
        Dim oListEnum As List(Of LinkRow).Enumerator = Nothing
        Dim batchVariableNames As BatchVariableNamesAdapter = CType(m_oSetup.SetupDataNet.BatchVariableNames, BatchVariableNamesAdapter)
        For Each variableName As String In batchVariableNames
            ' Batch variables are added as scripted sources. Each variable, index field or batch
            ' field whose macro text appears in any row's source text gets its own link, added
            ' after the per-row links.
            Dim strMacroName As String = MacroBuilder.BuildMacroName(variableName, KfxLinkSourceType.KFX_LINK_SOURCE_SCRIPTED)

            oListEnum = linkerList.GetEnumerator
            While oListEnum.MoveNext
                oLinkRow = oListEnum.Current
                ' Rows without source text are skipped. The match is a substring search, so a
                ' macro embedded in longer constant text also counts.
                If (Not oLinkRow.Text Is Nothing) AndAlso (oLinkRow.Text.IndexOf(strMacroName) >= 0) Then
                    ' Removing before adding keeps one link per macro name, even when several rows
                    ' use the same field. The macro name is passed as the link's destination.
                    oLinksNet.Remove(strMacroName)
                    oLinksNet.Add(variableName, KfxLinkSourceType.KFX_LINK_SOURCE_SCRIPTED, strMacroName)
                End If
            End While
        Next

        oListEnum = Nothing
        'Find all the Document Class fields that are currently used, and add them back in
        Using enumInputValues As New ComEnumerator(m_oSetup.SetupDataNet.IIndexFieldsNet.GetEnumerator())
            While enumInputValues.MoveNext()
                Dim currentField As IIndexField = DirectCast(enumInputValues.Current, IIndexField)
                Using New ComDisposer(currentField)
                    Dim strMacroName As String = MacroBuilder.BuildMacroName(currentField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_IFLD)
                    oListEnum = linkerList.GetEnumerator
                    While oListEnum.MoveNext
                        oLinkRow = oListEnum.Current
                        If (Not oLinkRow.Text Is Nothing) AndAlso (oLinkRow.Text.IndexOf(strMacroName) >= 0) Then
                            oLinksNet.Remove(strMacroName)
                            oLinksNet.Add(currentField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_IFLD, strMacroName)
                        End If
                    End While
                End Using
            End While
        End Using

        'Find all the Batch Class (Batch) fields that are currenly used, and add them back in
        Using enumInputValues As New ComEnumerator(m_oSetup.SetupDataNet.IBatchFieldsNet.GetEnumerator())
            While enumInputValues.MoveNext()
                Dim currentField As IBatchField = DirectCast(enumInputValues.Current, IBatchField)
                Using New ComDisposer(currentField)
                    Dim strMacroName As String = MacroBuilder.BuildMacroName(currentField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_BATCH_FIELD)
                    oListEnum = linkerList.GetEnumerator
                    While oListEnum.MoveNext
                        oLinkRow = oListEnum.Current
                        If (Not oLinkRow.Text Is Nothing) AndAlso (oLinkRow.Text.IndexOf(strMacroName) >= 0) Then
                            oLinksNet.Remove(strMacroName)
                            oLinksNet.Add(currentField.Name, KfxLinkSourceType.KFX_LINK_SOURCE_BATCH_FIELD, strMacroName)
                        End If
                    End While
                End Using
            End While
        End Using

    End Sub

    ''' <summary>
    ''' Each stored link fills the first row with the same destination ID, setting the source type
    ''' before the text. Links whose destination has no row for the current connector are ignored.
    ''' </summary>
    Private Sub LoadTAPLinksRow()
        'Load the stored links from KC database into the link rows
        Dim oLink As ILink
        For Each oLink In m_oSetup.SetupDataNet.ILinksNet
            Using row As IEnumerator(Of TAPLinksRow) = ctlLnkIndexFields.Rows.GetEnumerator
                While row.MoveNext
                    Dim rowTAP As TAPLinksRow = row.Current
                    If (rowTAP.Destination.ID.Equals(oLink.Destination)) Then
                        rowTAP.Source.SourceType = oLink.SourceType
                        rowTAP.SourceText = oLink.Source
                        Exit While
                    End If
                End While
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the selected connector, with rows in the order they are added, and
    ''' returns at once when nothing is selected. Without bLoadFromKCDatabase the rows start empty,
    ''' so changing the fax server drops the previous mappings on screen.
    ''' </summary>
    Private Sub ConstructTAPLinkRows(Optional ByVal bLoadFromKCDatabase As Boolean = False)
        Dim oConnector As IConnector
        Dim oDestination As IDestination
        oConnector = GetCurrentConnectorFromComboBox()
        If oConnector Is Nothing Then
            Exit Sub
        End If
#If DEBUG Then
        Trace.WriteLine("Entering: SetupForm.ConstructTAPLinkRows")
#End If

        Me.ctlLnkIndexFields.Init(m_oSetup.SetupDataNet)
        ctlLnkIndexFields.RemoveAllRows()

        'Fax Number
        oDestination = New Destination
        With oDestination
            .DisplayName = My.Resources.LBL_TAP_FAX_NUMBER_FIELD
            .ID = FaxDestination.c_IdFaxNumberField
            .Required = True
        End With
        ' Fax Number is required for every connector.
        ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

        'Fax From
        oDestination = New Destination
        With oDestination
            .DisplayName = My.Resources.LBL_TAP_FAX_FROM_FIELD
            .ID = FaxDestination.c_IdFaxFromField
            ' Fax From is optional only for the connector whose InternalName equals
            ' RightFaxConnector.NAME.
            If oConnector.InternalName.Equals(RightFaxConnector.NAME) Then
                .Required = False
            Else
                .Required = True
            End If
        End With
        ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

        'Fax To
        If (oConnector.IsToFieldSupported) Then
            ' This row is added only when the connector reports IsToFieldSupported. Subject
            ' follows the same rule with IsSubjectFieldSupported.
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_FAX_TO_FIELD
                .ID = FaxDestination.c_IdToField
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)
        End If

        'Sender
        oDestination = New FaxDestination
        With oDestination
            .DisplayName = My.Resources.LBL_TAP_FAX_SENDER
            .ID = FaxDestination.c_IdSenderField
            .Required = False
        End With
        ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

        'Subject
        If (oConnector.IsSubjectFieldSupported) Then
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_FAX_SUBJECT_FIELD
                .ID = FaxDestination.c_IdSubjectField
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)
        End If

        'Only for RightFax

        If oConnector.InternalName.Equals(RightFaxConnector.NAME) Then

            'Owner
            oDestination = New FaxDestination
            ' These six rows exist only for that same connector. Coversheet Mode and Delivery Mode
            ' are the required ones among them.
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_OWNER_FIELD
                .ID = FaxDestination.c_IdOwnerField
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

            'Coversheet Mode Field
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_COVERSHEET_TYPE_FIELD
                .ID = FaxDestination.c_IdCoversheetModeField
                .Required = True
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)


            'Billing Info 1 field
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_BILLING_INFO1_FIELD
                .ID = FaxDestination.c_IdBilling1Field
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

            'Billing Info 2 field
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_BILLING_INFO2_FIELD
                .ID = FaxDestination.c_IdBilling2Field
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

            'Secure Password field
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_SEC_DOC_PASSWORD
                .ID = FaxDestination.c_IdSecurePasswordField
                .Required = False
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)

            'Delivery Mode field
            oDestination = New FaxDestination
            With oDestination
                .DisplayName = My.Resources.LBL_TAP_DELIVERY_TYPE_FIELD
                .ID = FaxDestination.c_IdDeliveryModeField
                .Required = True
            End With
            ctlLnkIndexFields.AddRow(oDestination, String.Empty, True)
        End If

        If bLoadFromKCDatabase Then
            LoadTAPLinksRow()
        End If
#If DEBUG Then
        Trace.WriteLine("Leaving: SetupForm.ConstructTAPLinkRows")
#End If
    End Sub

#End Region

#Region "SetupForm Events"

    Private Sub cboFaxServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFaxServer.SelectedIndexChanged
        ' ClsFaxServerSetup.Connector is still Nothing during the first selection in
        ' SetupForm_Shown, because SelectedIndex is assigned there before Connector. Returning
        ' here keeps that initial load from showing the change warning or rebuilding the rows.
        If m_oSetup.ClsFaxServerSetup.Connector Is Nothing Then Exit Sub
        Dim oConnector As IConnector = GetCurrentConnectorFromComboBox()
        ' Reselecting the same server does nothing. Any other server replaces the credentials on
        ' screen with that connector's cached values and rebuilds the rows without loading stored
        ' links.
        If Not m_oSetup.ClsFaxServerSetup.Connector.InternalName.Equals(oConnector.InternalName) Then
            'Display a warning telling user they are going to change fax server 
            With m_oSetup.ClsFaxServerSetup
                MessageBox.Show(My.Resources.MSG_WARNING_FAX_SERVER_CHANGE, _
                            My.Resources.COMMON_SHORT_TITLE, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            End With

            m_oSetup.ClsFaxServerSetup.Connector = oConnector

            ' This path label choice must match the one in SetupForm_Shown.
            If TypeOf oConnector Is GaltarixCommunicationServerConnector Or TypeOf oConnector Is RightFaxConnector Then
                lblPath.Text = My.Resources.LBL_TXT_PATH
            Else
                lblPath.Text = My.Resources.LBL_TXT_PATH_BISCOM
            End If
            txtUsername.Text = oConnector.Username
            txtPassword.Text = oConnector.Password
            txtPath.Text = oConnector.Path


            ConstructTAPLinkRows()

            ' The setup is not marked dirty during the initial load.
            If m_bFormShown Then
                IsDirty = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised only by a user selection, not by the SelectedIndex assignments in SetupForm_Shown.
    ''' </summary>
    Private Sub cboFaxServer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFaxServer.SelectionChangeCommitted
        Dim oConnector As IConnector
        oConnector = GetCurrentConnectorFromComboBox()
        txtPath.Text = oConnector.Path
        txtUsername.Text = oConnector.Username
        txtPassword.Text = oConnector.Password
    End Sub

    ''' <summary>
    ''' Focus entering the combo box writes the typed path and credentials into the connector that
    ''' is still selected. Because the change handlers refill the text boxes from the connector's
    ''' Path, Username and Password, switching servers and back brings the typed values back.
    ''' </summary>
    Private Sub cboFaxServer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFaxServer.Enter
        With GetCurrentConnectorFromComboBox()
            .Path = txtPath.Text.Trim()
            .Username = txtUsername.Text.Trim()
            .Password = txtPassword.Text.Trim()
        End With
    End Sub


    Private Sub SetupForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData keeps the modifiers in the high word (Shift &H10000, Control &H20000, Alt
        ' &H40000), so dividing by &H10000 leaves the modifier bits. Ctrl+Tab is &H20009 and
        ' yields 2; Ctrl+Shift+Tab yields 3.
        Dim intShift As Short = CShort(CInt(e.KeyData) \ &H10000)
        Dim frm As Form = CType(sender, Form)
        Dim eKeyCode As Keys = e.KeyCode

        'Change Current Tab to go to. 
        If Not TypeOf frm.ActiveControl Is TabControl Then
            Dim itemCount As Integer = ctlTabSetup.TabCount
            Dim changeAbsolute As Integer = ctlTabSetup.SelectedIndex

            If (eKeyCode = System.Windows.Forms.Keys.Tab) Then
                ' Ctrl+Tab moves to the next tab and wraps from the last tab to the first.
                ' Ctrl+Shift+Tab moves back and wraps from the first tab to the last.
                If (intShift = ShiftConstants.CtrlMask) Then
                    changeAbsolute = ctlTabSetup.SelectedIndex + 1
                    If changeAbsolute = itemCount Then
                        changeAbsolute = 0
                    End If
                ElseIf (intShift = (ShiftConstants.CtrlMask Or ShiftConstants.ShiftMask)) Then
                    changeAbsolute = ctlTabSetup.SelectedIndex - 1
                    If changeAbsolute < 0 Then
                        changeAbsolute = itemCount - 1
                    End If
                End If
                ctlTabSetup.SelectTab(changeAbsolute)
            End If
        End If

    End Sub

    Private Sub SetupForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim oConnector As IConnector = Nothing

        lblBatchClassName.Text = m_oSetup.BatchClassName
        lblDocumentClassName.Text = m_oSetup.DocumentClassName
        txtName.Text = m_oSetup.ExportConnectorName

        cboFaxServer.Items.Clear()
        ' Every listed connector is initialised, not only the selected one. FormClosing
        ' deinitialises every item in the list when the close goes ahead.
        For Each oConnector In ConnectorFactory.GetConnectors
            oConnector.InitializeFax()
            Dim added As Integer = cboFaxServer.Items.Add(oConnector)

            If oConnector.InternalName.Equals(m_oSetup.ClsFaxServerSetup.InternalConnectorName) Then
                cboFaxServer.SelectedIndex = added
                m_oSetup.ClsFaxServerSetup.Connector = oConnector
            End If
        Next

        'If No Connector get selected, select the first one
        If (cboFaxServer.SelectedIndex = -1 And cboFaxServer.Items.Count > 0) Then
            cboFaxServer.SelectedIndex = 0
            m_oSetup.ClsFaxServerSetup.Connector = CType(cboFaxServer.SelectedItem, IConnector)
        End If

        With m_oSetup.ClsFaxServerSetup
            If TypeOf .Connector Is GaltarixCommunicationServerConnector Or TypeOf .Connector Is RightFaxConnector Then
                lblPath.Text = My.Resources.LBL_TXT_PATH
            Else
                lblPath.Text = My.Resources.LBL_TXT_PATH_BISCOM
            End If
            ' The credentials shown come from the saved setup, not from the connector.
            txtUsername.Text = .Username
            txtPassword.Text = .Password
            txtPath.Text = .Path
        End With


        ' Replaces the designer's heading text with resource strings.
        ctlLnkIndexFields.SourceHeadingText = My.Resources.LBL_TAP_LNK_SRC
        ctlLnkIndexFields.DestinationHeadingText = My.Resources.LBL_TAP_LNK_DST

        ' Loads the stored links into the new rows. This must run before the deleted destination's
        ' row is focused, because that row only exists afterwards.
        ConstructTAPLinkRows(True)
        If (Not m_DeletedDestinationID Is Nothing) Then
            Dim row As Control = ctlLnkIndexFields.GetRowByID(m_DeletedDestinationID)
            If (Not row Is Nothing) Then
                Me.ActiveControl = row
                row.Focus()
            End If
        End If
        ' Set last so that the text box, combo box and row changes made while loading do not mark
        ' the setup dirty. Every TextChanged and row handler checks this flag.
        m_bFormShown = True
    End Sub

    Private Sub SetupForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
#If DEBUG Then
        Trace.WriteLine("Entering: SetupForm.SetupForm_FormClosing")
#End If
        Try
            'if cancel and confirm that changes shouldn't be made then cancel the form close
            e.Cancel = Not ConfirmChanges()

            ' DeInitializeFax pairs with InitializeFax in SetupForm_Shown and runs only when the
            ' close is not cancelled.
            If Not e.Cancel Then
                Dim oConnectorEnum As System.Collections.IEnumerator = cboFaxServer.Items.GetEnumerator()
                While oConnectorEnum.MoveNext()
                    Dim oConnector As IConnector = DirectCast(oConnectorEnum.Current, IConnector)
                    oConnector.DeInitializeFax()
                End While
            End If
        Catch fex As FacsimileException
            MessageBox.Show(fex.Message, _
                            My.Resources.COMMON_SHORT_TITLE, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
#If DEBUG Then
            Trace.WriteLine(fex.ErrorCode.ToString())
#End If
        Catch ex As Exception
            UnexpectedExceptionForm.HandleUnexpectedException(ex)
        End Try
#If DEBUG Then
        Trace.WriteLine("Leaving: SetupForm.SetupForm_FormClosing")
#End If
    End Sub

    ''' <summary>
    ''' F1 on the form is routed through the Help button's handler.
    ''' </summary>
    Private Sub SetupForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Me.cmdHelp_Click(Me.cmdHelp, New EventArgs())
    End Sub

    ''' <summary>
    ''' cmdOK is the form's AcceptButton, so Enter runs this too. Closing raises FormClosing, which
    ''' asks the user again only if the setup is still dirty.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            'Try the save data and if sucessful then close the form.
            If (Me.IsDirty = True) Then
                'If not add new field, save data as usual.
                If (SaveSetupData()) Then
                    Me.Close()
                End If
            Else
                'User just deleted the field from releated tab and doesn't change anything else
                If (m_bFieldsDirty = True) Then
                    'VerifyIndexFieldsUsage Need to return true otherwise that function will 
                    'close the form when user press OK to save the fields 
                    If (VerifyIndexFieldsUsage()) Then
                        Me.Close()
                    End If
                Else
                    'User just close the form.

                    Me.Close()
                End If
            End If
        Catch ex As Exception
            UnexpectedExceptionForm.HandleUnexpectedException(ex)
        End Try

    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        If m_bFormShown Then IsDirty = True
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        If m_bFormShown Then IsDirty = True
    End Sub

    Private Sub txtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave
        txtName.Text = txtName.Text.Trim
    End Sub

    Private Sub txtUsername_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsername.TextChanged
        ' Test Connection needs a non-blank path and username; the password may be empty.
        ' txtPath_TextChanged applies the same rule, so both handlers must stay in step.
        If (String.IsNullOrEmpty(txtPath.Text.Trim())) Or (String.IsNullOrEmpty(txtUsername.Text.Trim())) Then
            cmdTestConnection.Enabled = False
        Else
            cmdTestConnection.Enabled = True
        End If
        If m_bFormShown Then
            IsDirty = True
        End If
    End Sub

    Private Sub txtUsername_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsername.Leave
        txtUsername.Text = txtUsername.Text.Trim
    End Sub

    Private Sub txtFaxServerName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_bFormShown Then IsDirty = True
    End Sub

    ''' <summary>
    ''' Both dirty flags are cleared only after a successful save. A failed save keeps Apply
    ''' enabled.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            If SaveSetupData() Then
                Me.IsDirty = False
                'status set to false to ensure fields save again after cancel selected.
                If m_bFieldsDirty Then m_bFieldsDirty = False
            End If
        Catch ex As Exception
            UnexpectedExceptionForm.HandleUnexpectedException(ex)


        End Try


    End Sub

    Private Sub cmdTestConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTestConnection.Click
#If DEBUG Then
        Trace.WriteLine("Entering: SetupForm.cmdTestConnection_Click")
#End If

        Dim connector As IConnector = GetCurrentConnectorFromComboBox()
        Dim strErrorMessage As String = String.Empty

        Try
            If (connector IsNot Nothing) Then

                With connector
                    'Set up Names and encrypted Passwords
                    m_oSetup.ClsFaxServerSetup.Verify()
                    .Path = txtPath.Text.Trim()
                    .Username = txtUsername.Text.Trim()
                    .Password = txtPassword.Text

                    .StartFax()
                End With

                ' StartFax has already run at this point, so the Finally block may need to shut
                ' the fax down even if the client check throws.
                connector.VerifyClientInstalled()

                Dim result As WaitingForm = New WaitingForm(connector)

                ' OK from WaitingForm means the connection succeeded. A forced stop, or no
                ' exception, ends the test without a message.
                If (result.ShowDialog() = DialogResult.OK) Then
                    strErrorMessage = String.Format(My.Resources.MSG_INFORMATION_CONNECTION_SUCCESS, connector.ToString())
                    MessageBox.Show(strErrorMessage, _
                                    My.Resources.COMMON_SHORT_TITLE, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                ElseIf Not result.IsForceStop And result.Exception IsNot Nothing Then
                    Throw result.Exception
                End If


            End If

        Catch ex As FacsimileException
            strErrorMessage = ex.Message
#If DEBUG Then
            Trace.WriteLine([String].Format("FacsimileException Message: {0}, Error Code:{1}", ex.Message, ex.ErrorCode))
#End If
            ' A missing client takes precedence over the per-server error codes. The literals
            ' below must equal the connectors' InternalName values. For any other connector, the
            ' exception's own message is shown.
            Dim errorCode As Integer = ex.ErrorCode

            If (TypeOf (ex) Is RequireClientMissingException) Then
                strErrorMessage = My.Resources.MSG_ERROR_CLIENT_MISSING_PROBLEM
            ElseIf ("GALTARIX_COMMUNICATION_SERVER_FAX".Equals(connector.InternalName)) Then
#If DEBUG Then
                Trace.Write("Error Code: ")
                Trace.WriteLine(errorCode.ToString("X"))
#End If
                'Username and Password failed
                If (errorCode = &H22F00D05) Then
                    ' Specific codes map to their own messages. Any other code for this server
                    ' gives MSG_ERROR_SERVICE_PROBLEM without the original message.
                    strErrorMessage = My.Resources.MSG_ERROR_INVALID_USERNAME
                ElseIf (errorCode = &H22F00D06) Then
                    strErrorMessage = My.Resources.MSG_ERROR_INVALID_PASSWORD
                ElseIf (errorCode = &H21500206) Then
                    strErrorMessage = My.Resources.MSG_ERROR_NETWORK_HOST_OR_SERVICE_PROBLEM
                Else
                    strErrorMessage = My.Resources.MSG_ERROR_SERVICE_PROBLEM
                End If
            ElseIf ("CAPTARIS_RIGHTFAX_FAX".Equals(connector.InternalName)) Then
#If DEBUG Then
                Trace.Write("Error Code: ")
                Trace.WriteLine(errorCode.ToString("X"))
#End If
                'Username and Password failed
                If (errorCode = &H22F0250D) Then
                    strErrorMessage = My.Resources.MSG_ERROR_NETWORK_OR_CREDENTIAL_PROBLEM
                ElseIf (errorCode = &H2010250D) Then
                    strErrorMessage = My.Resources.MSG_ERROR_INVALID_HOST_IP
                Else
                    ' An unrecognised code wraps the exception's message in
                    ' MSG_ERROR_CONNECT_UNEXPECTED_ERROR.
                    strErrorMessage = String.Format(My.Resources.MSG_ERROR_CONNECT_UNEXPECTED_ERROR, strErrorMessage)
                End If


            ElseIf ("BISCOM_FAXCOM_FAX".Equals(connector.InternalName)) Then
#If DEBUG Then
                Trace.Write("Error Code: ")
                Trace.WriteLine(errorCode.ToString("X"))
#End If
                'Username and Password failed
                If (errorCode = &H22F0270E) Then
                    strErrorMessage = My.Resources.MSG_ERROR_NETWORK_HOST_CREDS_OR_SERVER_PROBLEM
                Else
                    strErrorMessage = String.Format(My.Resources.MSG_ERROR_CONNECT_UNEXPECTED_ERROR, strErrorMessage)
                End If
            End If

            MessageBox.Show(strErrorMessage, _
                            My.Resources.COMMON_SHORT_TITLE, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)

        Catch ex As Exception
            UnexpectedExceptionForm.HandleUnexpectedException(ex)
        Finally
            ' Shutdown runs only when the fax was started. A failure during shutdown is ignored so
            ' it cannot replace the message already shown.
            If connector IsNot Nothing AndAlso connector.IsFaxStarted Then
                Try
                    connector.ShutdownFax()
                Catch ex As Exception
                    ' We should ignore it when shutdown failed
                End Try
            End If
        End Try

#If DEBUG Then
        Trace.WriteLine("Leaving: SetupForm.cmdTestConnection_Click")
#End If
    End Sub
    Private Sub ctlLnkIndexFields_RowChanged(ByVal row As TAPLinksRow) Handles ctlLnkIndexFields.RowChanged
        If m_bFormShown Then IsDirty = True
    End Sub

    Private Sub ctlLnkIndexFields_RowTextChanged(ByVal row As TAPLinksRow) Handles ctlLnkIndexFields.RowTextChanged
        If m_bFormShown Then IsDirty = True
    End Sub


    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        ' The two tabs open their own pages; any other index opens the welcome page.
        If ctlTabSetup.SelectedIndex = Constants.TabPageIndexEnum.FaxServerTab Then
            Process.Start(GeneralUtil.GetHelpFilePath("KCECFax_help\KECFax\KECFax_help\c_faxxerverstab.html"))
        ElseIf ctlTabSetup.SelectedIndex = Constants.TabPageIndexEnum.FaxSettingsTab Then
            Process.Start(GeneralUtil.GetHelpFilePath("KCECFax_help\KECFax\KECFax_help\c_faxsettingstab.html"))
        Else
            Process.Start(GeneralUtil.GetHelpFilePath("KCECFax_help\KECFax\KECFax_help\c_welcome.html"))
        End If
    End Sub

#End Region

#Region "Context Sensitive Help"
    Private Sub ctlTbPgFaxServer_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ctlTbPgFaxServer.HelpRequested
        Help.ShowHelp(Me, m_strHelpPath, HelpNavigator.Topic, "Fax_Server_Tab.htm")
    End Sub

    Private Sub ctlTbPgFields_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ctlTbPgFields.HelpRequested
        Help.ShowHelp(Me, m_strHelpPath, HelpNavigator.Topic, "Fax_Settings_Tab.htm")
    End Sub

    Private Sub ctlTabSetup_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ctlTabSetup.HelpRequested
        If ctlTabSetup.SelectedIndex = Constants.TabPageIndexEnum.FaxServerTab Then
            Help.ShowHelp(Me, m_strHelpPath, HelpNavigator.Topic, "Fax_Server_Tab.htm")
        ElseIf ctlTabSetup.SelectedIndex = Constants.TabPageIndexEnum.FaxSettingsTab Then
            Help.ShowHelp(Me, m_strHelpPath, HelpNavigator.Topic, "Fax_Settings_Tab.htm")
        End If

    End Sub
#End Region

#Region "Path and Name"


    Private Sub txtPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath.TextChanged
        If (String.IsNullOrEmpty(txtPath.Text.Trim())) Or (String.IsNullOrEmpty(txtUsername.Text.Trim())) Then
            cmdTestConnection.Enabled = False
        Else
            cmdTestConnection.Enabled = True
        End If

        If m_bFormShown Then
            IsDirty = True
        End If
    End Sub
    Private Sub txtPath_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath.Leave
        txtPath.Text = txtPath.Text.Trim
    End Sub


#End Region

#Region "LinkRow Class"
    ''' <summary>
    ''' A plain copy of a grid row's source text, source type and destination ID.
    ''' </summary>
    Public Class LinkRow

        Private m_strText As String

        Private m_eSourceType As KfxLinkSourceType

        Private m_strID As String

        Public Sub New(ByVal strText As String, ByVal eSourceType As KfxLinkSourceType, ByVal strID As String)
            Me.Text = strText
            Me.SourceType = eSourceType
            Me.ID = strID
        End Sub

        Public Property Text() As String
            Get
                Return m_strText
            End Get
            Set(ByVal value As String)
                m_strText = value
            End Set
        End Property

        Public Property SourceType() As KfxLinkSourceType
            Get
                Return m_eSourceType
            End Get
            Set(ByVal value As KfxLinkSourceType)
                m_eSourceType = value
            End Set
        End Property

        Public Property ID() As String
            Get
                Return m_strID
            End Get
            Set(ByVal value As String)
                m_strID = value
            End Set
        End Property

    End Class
#End Region

End Class
End Namespace
