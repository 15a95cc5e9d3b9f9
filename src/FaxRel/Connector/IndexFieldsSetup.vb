' Builds the rows of the setup form's index-field link control, one per fax destination, and loads
' saved links into them, saves them back and verifies them. ConstructTAPLinkRows reads the
' connector held by the form's FaxServerSetup and builds nothing while it is Nothing. Until
' ConstructTAPLinkRows runs with a connector, the row control field stays Nothing, which
' LoadTAPLinksRow, SaveSetupData and Verify all depend on. The class is marked obsolete as an
' error, so any code that references it fails to compile.
Imports Galtarix.TAPCommon.TAPControls
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.ReleaseLib

Namespace FaxRel.Connector
<Obsolete("Do not use", True)>
Friend Class IndexFieldsSetup
    Private m_frmSetup As SetupForm
    Private m_oSetupDataNet As IReleaseSetupDataNet

    Public Sub New(ByVal setupForm As SetupForm, ByVal setupDataNet As IReleaseSetupDataNet)
        m_frmSetup = setupForm
        m_oSetupDataNet = setupDataNet
    End Sub

    Public Sub InitFormData()
        With m_frmSetup
            .ctlLnkIndexFields.SourceHeadingText = My.Resources.LBL_TAP_LNK_SRC
            .ctlLnkIndexFields.DestinationHeadingText = My.Resources.LBL_TAP_LNK_DST
        End With


        ConstructTAPLinkRows(True)
    End Sub

    ''' <summary>
    ''' Assigned only in ConstructTAPLinkRows, after the connector check passes.
    ''' </summary>
    Private m_oCtlLnkIndexFields As TAPLinks

    Public Sub LoadTAPLinksRow()
        ' Each saved link fills the first row whose destination ID matches. Links with no matching
        ' row are ignored, and when two links share a destination, the later one overwrites the
        ' earlier.
        For Each i_oLink As Galtarix.ReleaseLib.Link In m_oSetupDataNet.ILinksNet
            For Each i_oTapLinkRow As TAPLinksRow In m_oCtlLnkIndexFields.Rows
                If i_oTapLinkRow.Destination.ID.Equals(i_oLink.Destination) Then
                    i_oTapLinkRow.Source.SourceType = i_oLink.SourceType
                    i_oTapLinkRow.SourceText = i_oLink.Source
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Row order is fax number (the only required row), fax from, To if supported, sender, then
    ''' Subject if supported. For example, a connector that supports Subject but not To gets four
    ''' rows. Only a True argument copies the saved links into the new rows.
    ''' </summary>
    Public Sub ConstructTAPLinkRows(Optional ByVal bLoadFromKCDatabase As Boolean = False)
        Dim oFaxConnector As IConnector = m_frmSetup.ClsSetup.ClsFaxServerSetup.Connector
        If oFaxConnector Is Nothing Then
            Exit Sub
        End If

        m_oCtlLnkIndexFields = m_frmSetup.ctlLnkIndexFields

        'build new link rows
        m_oCtlLnkIndexFields.Init(m_oSetupDataNet)
        ' Clears earlier rows so that rebuilding after a connector change does not duplicate them.
        m_oCtlLnkIndexFields.RemoveAllRows()

        ' The first two rows use the base Destination type and the rest use FaxDestination; either
        ' way, the IDs come from FaxDestination.
        Dim oDest As IDestination = New Destination()

        With oDest
            .DisplayName = My.Resources.LBL_TAP_FAX_NUMBER_FIELD
            .ID = FaxDestination.c_IdFaxNumberField
            .Required = True
        End With

        m_oCtlLnkIndexFields.AddRow(oDest, String.Empty)

        'build new link rows
        oDest = New Destination()

        With oDest
            .DisplayName = My.Resources.LBL_TAP_FAX_FROM_FIELD
            .ID = FaxDestination.c_IdFaxFromField
            .Required = False
        End With

        m_oCtlLnkIndexFields.AddRow(oDest, String.Empty)

        ' The To and Subject rows exist only when the connector supports them. The Galtarix
        ' Communication Server connector gets no To row.
        If oFaxConnector.IsToFieldSupported = True Then
            'build new link rows
            oDest = New FaxDestination()

            With oDest
                .DisplayName = My.Resources.LBL_TAP_FAX_TO_FIELD
                .ID = FaxDestination.c_IdToField
                .Required = False
            End With

            m_oCtlLnkIndexFields.AddRow(oDest, String.Empty)
        End If

        'build new link rows
        oDest = New FaxDestination()

        With oDest
            .DisplayName = My.Resources.LBL_TAP_FAX_SENDER
            .ID = FaxDestination.c_IdSenderField
            .Required = False
        End With

        m_oCtlLnkIndexFields.AddRow(oDest, String.Empty)

        If oFaxConnector.IsSubjectFieldSupported = True Then
            'build new link rows
            oDest = New FaxDestination()

            With oDest
                .DisplayName = My.Resources.LBL_TAP_FAX_SUBJECT_FIELD
                .ID = FaxDestination.c_IdSubjectField
                .Required = False
            End With

            m_oCtlLnkIndexFields.AddRow(oDest, String.Empty)
        End If

        If (bLoadFromKCDatabase = True) Then
            LoadTAPLinksRow()
        End If
    End Sub

    Public Sub SaveSetupData()
        'add links... 
        m_oSetupDataNet.ILinksNet.RemoveAll()

        For Each i_oTAPLinkRow As TAPLinksRow In m_oCtlLnkIndexFields.Rows
            m_oSetupDataNet.ILinksNet.Add(i_oTAPLinkRow.Source.Text, i_oTAPLinkRow.Source.SourceType, i_oTAPLinkRow.Destination.ID)
        Next
    End Sub

    Public Sub Verify()
        m_oCtlLnkIndexFields.Verify()
    End Sub

    ''' <summary>
    ''' Rebuilds without loading the saved links, so any mappings entered in the rows are discarded
    ''' when the fax server changes.
    ''' </summary>
    Public Sub OnFaxServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ConstructTAPLinkRows()
    End Sub
End Class
End Namespace
