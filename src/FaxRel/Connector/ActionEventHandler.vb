' Keeps the release setup's link sources in step with field insert, delete and rename events,
' checks the configuration before save, and opens the setup form after load when an earlier event
' asked for it. ActionEvent stores the setup data it is given in a field, and the private handlers
' read that field, so they work on the object passed with the current call. Insert and matching
' delete events set a dirty flag and a show-form flag. Post-load consumes the show-form flag, and
' pre-unload clears both flags. An exception during dispatch is reported through a form and
' returned as -1.
Option Explicit On
Option Strict On

Imports Galtarix.ReleaseLib


Namespace FaxRel.Connector
    ''' <summary>
    ''' ActionEventHandler processes the events as required.
    ''' </summary>
    Friend Class ActionEventHandler

        ''' <summary>
        ''' Replaced on every ActionEvent call; the handlers below read it rather than taking it as
        ''' a parameter.
        ''' </summary>
        Private m_oSetupDataNet As Galtarix.TAPCommon.TAPLib.IReleaseSetupDataNet
        ''' <summary>
        ''' Requests the setup form at the next post-load; it is cleared there, so one request opens
        ''' the form at most once.
        ''' </summary>
        Private m_bShowUI As Boolean
        ''' <summary>
        ''' When True, post-load still creates the form but does not show it, and the return value
        ''' stays at success.
        ''' </summary>
        Private m_bSuppressUI As Boolean
        ''' <summary>
        ''' Set to the Destination of each link that loses a macro in a delete, so after several
        ''' matches only the last one remains; pre-unload does not clear it.
        ''' </summary>
        Private m_strDeletedDestinationID As String
        ''' <summary>
        ''' Set by inserts and matching deletes and cleared only on pre-unload.
        ''' </summary>
        Private m_bDirty As Boolean

        ''' <summary>
        ''' Has configuration changed since the last load ?
        ''' </summary>
        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return m_bDirty
            End Get
        End Property

        Public ReadOnly Property DeletedDestinationID() As String
            Get
                Return m_strDeletedDestinationID
            End Get
        End Property

        ''' <summary>
        ''' Invoke the setup for mapfile for configuring the fax connector.
        ''' </summary>
        Public Function ActionEvent( _
            ByVal oSetupDataNet As Galtarix.TAPCommon.TAPLib.IReleaseSetupDataNet, _
            ByVal ActionID As KfxActionValue, _
            ByRef strData1 As String, _
            ByRef strData2 As String) _
        As KfxReturnValue
            'Default return value for calls where no return value is expected
            Dim eReturnValue As KfxReturnValue = KfxReturnValue.KFX_REL_SUCCESS

            ' Checked before the field is stored, so a Nothing argument leaves the field holding
            ' the earlier setup data.
            If (oSetupDataNet Is Nothing) Then
                Throw New ArgumentException("Null ReleaseSetupData in ActionEvent", "oSetupData")
            End If

            m_oSetupDataNet = oSetupDataNet

            Try
                ' Destination field events pass the API source type. Field and copy-field events
                ' both pass the Document source type, so a copy-field add is handled exactly like
                ' a field insert.
                Select Case ActionID

                    Case KfxActionValue.kfxActionPreUnload
                        m_bShowUI = False
                        m_bDirty = False

                    Case KfxActionValue.kfxActionDestinationFieldDelete
                        OnFieldDelete(strData1, KfxLinkSourceType.kfxLinkSourceAPI)

                    Case KfxActionValue.kfxActionDestinationFieldRename
                        OnFieldRename(strData1, strData2, KfxLinkSourceType.kfxLinkSourceAPI)

                    Case KfxActionValue.kfxActionDestinationFieldInsert
                        OnFieldInsert(strData1, KfxLinkSourceType.kfxLinkSourceAPI)

                    Case KfxActionValue.kfxActionFieldDelete
                        OnFieldDelete(strData1, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionFieldRename
                        OnFieldRename(strData1, strData2, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionFieldInsert
                        OnFieldInsert(strData1, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionCopyFieldAdd
                        OnFieldInsert(strData1, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionCopyFieldDelete
                        OnFieldDelete(strData1, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionCopyFieldRename
                        OnFieldRename(strData1, strData2, KfxLinkSourceType.kfxLinkSourceDocument)

                    Case KfxActionValue.kfxActionPreSave
                        ' The check result goes back to the caller, so a failed check is reported
                        ' for the save.
                        eReturnValue = OnPublishCheck()

                    Case KfxActionValue.kfxActionUpgrade
                        eReturnValue = OnUpgrade()

                    Case KfxActionValue.kfxActionPostLoad
                        ' Apply runs on every post-load, whether or not the form is then shown.
                        m_oSetupDataNet.Apply()

                        If m_bShowUI Then
                            ' Cleared before the form opens, so a later post-load shows it again
                            ' only if another insert or delete sets the flag.
                            m_bShowUI = False

                            Dim oSetupForm As New Setup
                            If (Not m_bSuppressUI) Then
                                ' The form's return value replaces the default success.
                                eReturnValue = oSetupForm.ShowForm(m_oSetupDataNet, Me)
                            End If
                        End If

                End Select
            Catch ex As System.Exception
                UnexpectedExceptionForm.HandleUnexpectedException(ex)
                ' The exception is not rethrown; the caller receives -1 cast to the enum instead.
                eReturnValue = CType(-1, KfxReturnValue)
            End Try

            Return eReturnValue
        End Function

        Private Function OnUpgrade() As KfxReturnValue
            ' Every upgrade request is refused.
            Return KfxReturnValue.kfxReturnIllegalRequest
        End Function


        Private Sub OnFieldInsert(ByVal strFieldName As String, ByVal eKfxLinkSourceType As KfxLinkSourceType)

            ' The field name and source type are ignored; any insert marks the configuration dirty
            ' and requests the form.
            m_bDirty = True
            m_bShowUI = True
        End Sub

        Private Sub OnFieldDelete(ByVal strFieldName As String, ByVal eKfxLinkSourceType As KfxLinkSourceType)

            ' Skips building the macro name when there are no links.
            If (m_oSetupDataNet.ILinksNet.Count > 0) Then
                Dim szMacro As String = MacroBuilder.BuildMacroName(strFieldName, eKfxLinkSourceType)

                ' The links collection is indexed from 1 to Count.
                For i As Integer = 1 To m_oSetupDataNet.ILinksNet.Count Step 1
                    Dim olink As ILink = m_oSetupDataNet.ILinksNet.Item(i)

                    ' A substring match, so the macro is removed wherever it sits inside a longer
                    ' source, and Replace removes every occurrence.
                    If (olink.Source.IndexOf(szMacro) >= 0) Then
                        olink.Source = olink.Source.Replace(szMacro, "")

                        '2 changes: 1)store it for later use by source 
                        '           2)if this is the last macro connected to the destination
                        '           then it should be removed from the summary
                        m_strDeletedDestinationID = olink.Destination
                        m_bDirty = True
                        m_bShowUI = True
                    End If

                Next
            End If

        End Sub

        Private Sub OnFieldRename(ByVal strOldValue As String, ByVal strNewValue As String, ByVal eKfxLinkSourceType As KfxLinkSourceType)

            ' String.Equals is case-sensitive, so a rename that only changes letter case still
            ' runs the loop.
            If strOldValue.Equals(strNewValue) = True Then
                Return
            End If

            For i As Integer = 1 To m_oSetupDataNet.ILinksNet.Count Step 1
                Dim olink As ILink = m_oSetupDataNet.ILinksNet.Item(i)
                ' Unlike delete, this needs the whole source to equal the old name and the source
                ' type to match. A source that only contains the name is left unchanged, and
                ' neither the dirty flag nor the form flag is set.
                If (olink.Source.Equals(strOldValue) = True And olink.SourceType.Equals(eKfxLinkSourceType) = True) Then
                    olink.Source = strNewValue
                End If
            Next

        End Sub

        ''' <summary>
        ''' Returns check failed at the first missing requirement, checked in this order: links,
        ''' PATH, user name; otherwise OK.
        ''' </summary>
        Private Function OnPublishCheck() As KfxReturnValue

            Dim bHaveFaxNumberMacro As Boolean = False
            Dim szConnector As String

            ' Check presence of fax number macro

            szConnector = Galtarix.TAPCommon.TAPLib.CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "CONNECTOR")

            ' With this connector only a link to the fax-number destination is required; any other
            ' CONNECTOR value needs links to both the fax-number and fax-from destinations.
            If szConnector.Equals(RightFaxConnector.NAME) Then
                For iIdx As Integer = 1 To m_oSetupDataNet.ILinksNet.Count
                    Dim olink As ILink = m_oSetupDataNet.ILinksNet.Item(iIdx)
                    ' The loop does not stop at the first match; it only records that one exists.
                    If olink.Destination.Equals(FaxDestination.c_IdFaxNumberField) Then
                        bHaveFaxNumberMacro = True
                    End If
                Next
                If bHaveFaxNumberMacro = False Then Return KfxReturnValue.kfxReturnCheckFailed
            Else
                Dim bHaveFaxFromMacro As Boolean = False
                For i As Integer = 1 To m_oSetupDataNet.ILinksNet.Count Step 1
                    Dim olink As ILink = m_oSetupDataNet.ILinksNet.Item(i)
                    If olink.Destination.Equals(FaxDestination.c_IdFaxNumberField) Then
                        bHaveFaxNumberMacro = True
                    End If
                    If olink.Destination.Equals(FaxDestination.c_IdFaxFromField) Then
                        bHaveFaxFromMacro = True
                    End If
                Next
                If bHaveFaxFromMacro = False Or bHaveFaxNumberMacro = False Then Return KfxReturnValue.kfxReturnCheckFailed
            End If

            ' Check presence of file to fax

            Dim szPath As String = Galtarix.TAPCommon.TAPLib.CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "PATH")
            ' A missing or empty PATH property fails the check.
            If (String.IsNullOrEmpty(szPath)) Then
                Return KfxReturnValue.kfxReturnCheckFailed
            End If

            ' Check presence of user name

            Dim szUserName As String = Galtarix.TAPCommon.TAPLib.CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "USER_NAME")
            If (String.IsNullOrEmpty(szUserName)) Then
                ' Falls back to the setup data's UserName, so the check fails only when both the
                ' property and this value are empty.
                szUserName = m_oSetupDataNet.UserName
            End If

            If (String.IsNullOrEmpty(szUserName)) Then
                Return KfxReturnValue.kfxReturnCheckFailed
            End If

            Return KfxReturnValue.kfxReturnOK

        End Function

    End Class
End Namespace
