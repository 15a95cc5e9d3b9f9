' Releases one document as a fax. The constructor picks and configures a connector from the stored
' custom properties. ReleaseDoc copies the document's images as TIFFs into a new working folder,
' collects the linked values and substitutes macros in the address and header fields, then sends
' the images once per fax number. InitializeFax must have run on the connector before ReleaseDoc,
' which refuses an uninitialized fax. The release data, working folder and started flag are shared
' across these steps, and ReleaseDoc's Finally deletes the folder and shuts the fax down whether
' sending succeeded or not.
Imports System.IO
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.TAPCommon.TAPEncryption
Imports kfxRel = Galtarix.ReleaseLib
Imports System.Text.RegularExpressions

Namespace FaxRel.Connector
Friend Class Release
    ''' <summary>
    ''' Matched case-insensitively against a lower-cased file extension, so both .tif and .tiff
    ''' files (for example PAGE1.TIF) are picked up from the working folder, and every other file is
    ''' ignored.
    ''' </summary>
    Private Const cm_strTiffPattern As String = "^\.tiff$|\.tif$"

    'TAP and KIC object references
    Private m_oReleaseData As IReleaseDataNet

    ''' <summary>
    ''' Decrypts the user name and password, whether they come from the custom properties or from
    ''' the release data.
    ''' </summary>
    Private m_oCrypto As AscentDataCrypto
    ''' <summary>
    ''' Set by ReleaseDoc to the subfolder holding the copied images. It stays empty until the first
    ''' folder is made, and an empty value makes RemoveRootWorkingFolder do nothing.
    ''' </summary>
    Private m_strReleaseWorkingFolder As String = String.Empty
    ''' <summary>
    ''' Connector chosen by the CONNECTOR custom property; every fax call in this class goes through
    ''' it.
    ''' </summary>
    Private m_oIConnector As IConnector

    ''' <summary>
    ''' True only between a successful StartFax and the ShutdownFax in ReleaseDoc's Finally, so
    ''' shutdown is skipped when the failure came before the fax was started.
    ''' </summary>
    Private m_bFaxStarted As Boolean

    <CLSCompliant(False)>
    Public Sub New(releaseData As IReleaseDataNet)
        ' m_oReleaseData must be set before InitializeConnector, which reads the custom properties
        ' and credentials from it. Any failure is logged and rethrown, so no instance is returned.
        Try
            m_oCrypto = New AscentDataCrypto(releaseData)
            m_oReleaseData = releaseData
            InitializeConnector()
            m_bFaxStarted = False
        Catch ex As Exception
            WriteToEventLog(ex.ToString(), "FaxRelease", EventLogEntryType.Error, "Application")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns KFX_REL_SUCCESS after one SendFax per non-empty fax number. Exceptions from the body
    ''' are not thrown to the caller: they are reported through SendMessage and turn the result into
    ''' KFX_REL_INDEX_CONSISTENCY_CHECK_ERR.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function ReleaseDoc(releaseData As IReleaseDataNet) As kfxRel.KfxReturnValue
        Dim eReturnValue As kfxRel.KfxReturnValue = kfxRel.KfxReturnValue.KFX_REL_SUCCESS
        Dim strNoImagesErrorMessage As String

        Try
            ' Fails early when the fax client is not installed; that exception lands in the Catch
            ' below like any other.
            m_oIConnector.VerifyClientInstalled()

            'Verify the fax's initialization state before releasing.
            If Not m_oIConnector.IsFaxInitialized Then
                Throw New FacsimileException(My.Resources.ERROR_FAX_NOT_INITIALIZED)
            End If

            ' The document passed in replaces the one given to the constructor, but the connector
            ' and credentials chosen at construction are kept.
            m_oReleaseData = releaseData

            'Verify that valid image yields to be exported from the batch.
            If m_oReleaseData.IImageFilesNet.Count = 0 Then
                ' A document with no images is logged here, logged again by the outer Catch, and
                ' also reported through SendMessage.
                strNoImagesErrorMessage = My.Resources.ERROR_NOPAGE_TO_EXPORT
                WriteToEventLog(strNoImagesErrorMessage, "FaxRelease", EventLogEntryType.Error, "Application")
                Throw New FacsimileException(strNoImagesErrorMessage)
            End If

            'Create the export working sub folder
            m_strReleaseWorkingFolder = CreateReleaseWorkingFolder()
            'MTIFF_G4 format is set as default.
            If CopyDocument() Then
                Dim strFaxNumbers As String = String.Empty
                Dim strFrom As String = String.Empty
                Dim strSubject As String = String.Empty
                Dim strTo As String = String.Empty
                Dim strSender As String = String.Empty
                Dim currentIndexKeyValues As Hashtable = New Hashtable()
                Dim currentBatchKeyValues As Hashtable = New Hashtable()
                Dim currentVarKeyValues As Hashtable = New Hashtable()
                Dim rightFaxFieldValues = New RightFaxCustomFields()

                ' IValuesNet is indexed from 1. Each value is tested by its Destination against
                ' the known fax fields, and when two values share a destination the later one
                ' wins.
                For i As Integer = 1 To m_oReleaseData.IValuesNet.Count
                    Using aValue As IValueNet = m_oReleaseData.IValuesNet(i)
                        If String.Equals(FaxDestination.c_IdFaxNumberField, aValue.Destination) Then
                            strFaxNumbers = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdFaxFromField, aValue.Destination) Then
                            strFrom = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdSubjectField, aValue.Destination) Then
                            strSubject = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdToField, aValue.Destination) Then
                            strTo = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdSenderField, aValue.Destination) Then
                            strSender = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdOwnerField, aValue.Destination) Then
                            rightFaxFieldValues.Owner = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdBilling1Field, aValue.Destination) Then
                            rightFaxFieldValues.BillingInfo1 = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdBilling2Field, aValue.Destination) Then
                            rightFaxFieldValues.BillingInfo2 = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdSecurePasswordField, aValue.Destination) Then
                            rightFaxFieldValues.SecurePassword = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdDeliveryModeField, aValue.Destination) Then
                            rightFaxFieldValues.DeliveryMode = aValue.Value
                        ElseIf String.Equals(FaxDestination.c_IdCoversheetModeField, aValue.Destination) Then
                            rightFaxFieldValues.CoversheetMode = aValue.Value
                        End If

                        ' Independently of the field match, every value is also filed by its
                        ' source type so that its Destination can serve as a macro key.
                        ' Hashtable.Add throws when a Destination is already present in the same
                        ' table, which ends the release through the Catch.
                        Select Case aValue.SourceType
                            Case kfxRel.KfxLinkSourceType.KTE_SRC_INDEXFIELD
                                currentIndexKeyValues.Add(aValue.Destination, aValue.Value)
                            Case kfxRel.KfxLinkSourceType.KTE_SRC_FROMDOCCLASS
                                currentVarKeyValues.Add(aValue.Destination, aValue.Value)
                            Case kfxRel.KfxLinkSourceType.KTE_SRC_FROMBATCHCLASS
                                currentBatchKeyValues.Add(aValue.Destination, aValue.Value)
                        End Select
                    End Using
                Next

                ' Each field is substituted from index values first, then batch-class values, then
                ' document-class values. For example, with an index value keyed {Invoice} holding
                ' 42, the subject Ref {Invoice} becomes Ref 42, and the later tables change
                ' nothing because no macro remains.
                strFaxNumbers = ReplaceAllMacroWithValue(strFaxNumbers,
                                                         currentIndexKeyValues,
                                                         currentBatchKeyValues,
                                                         currentVarKeyValues)
                strFrom = ReplaceAllMacroWithValue(strFrom,
                                                   currentIndexKeyValues,
                                                   currentBatchKeyValues,
                                                   currentVarKeyValues)

                strSubject = ReplaceAllMacroWithValue(strSubject,
                                                      currentIndexKeyValues,
                                                      currentBatchKeyValues,
                                                      currentVarKeyValues)

                strSender = ReplaceAllMacroWithValue(strSender,
                                                     currentIndexKeyValues,
                                                     currentBatchKeyValues,
                                                     currentVarKeyValues)
                strTo = ReplaceAllMacroWithValue(strTo,
                                                 currentIndexKeyValues,
                                                 currentBatchKeyValues,
                                                 currentVarKeyValues)

                ' The tables are only needed for substitution, so they are cleared once all five
                ' fields are resolved.
                currentIndexKeyValues.Clear()
                currentIndexKeyValues = Nothing

                currentBatchKeyValues.Clear()
                currentBatchKeyValues = Nothing

                currentVarKeyValues.Clear()
                currentVarKeyValues = Nothing

                ' These header fields go to any connector type. FromFaxNumberField takes the From
                ' value, while FromField takes the Sender value.
                m_oIConnector.FromFaxNumberField = strFrom
                m_oIConnector.SubjectField = strSubject
                m_oIConnector.FromField = strSender
                m_oIConnector.ToField = strTo

                ' Only a RightFax connector receives the extra fields. Its CoversheetMode and
                ' DeliveryMode setters translate text such as Yes or Fax into codes and throw for
                ' any other text, including a missing value, which ends the release through the
                ' Catch.
                If TypeOf m_oIConnector Is RightFaxConnector Then
                    Dim rightFaxConnector As RightFaxConnector = CType(m_oIConnector, RightFaxConnector)
                    rightFaxConnector.Owner = rightFaxFieldValues.Owner
                    rightFaxConnector.Billing1 = rightFaxFieldValues.BillingInfo1
                    rightFaxConnector.Billing2 = rightFaxFieldValues.BillingInfo2
                    rightFaxConnector.SecurePassword = rightFaxFieldValues.SecurePassword
                    rightFaxConnector.DeliveryMode = rightFaxFieldValues.DeliveryMode
                    rightFaxConnector.CoversheetMode = rightFaxFieldValues.CoversheetMode
                End If

                ' If the working folder no longer exists, nothing is faxed and the success value
                ' set at the start is returned.
                Dim oDir As DirectoryInfo = New DirectoryInfo(m_strReleaseWorkingFolder)
                If oDir.Exists Then
                    Dim arrFiles As FileInfo() = oDir.GetFiles()
                    Dim alImageFilePaths As ArrayList = New ArrayList()
                    Dim strExtension As String
                    For Each oFile As FileInfo In arrFiles
                        strExtension = oFile.Extension.ToLower
                        If Regex.IsMatch(strExtension, cm_strTiffPattern, RegexOptions.IgnoreCase) Then
                            alImageFilePaths.Add(oFile.FullName)
                        End If
                    Next

                    ' StartFax runs once per document, before the loop over recipients. The flag
                    ' is raised only after StartFax returns, so a failed start is not followed by
                    ' ShutdownFax.
                    m_oIConnector.StartFax()
                    m_bFaxStarted = True

                    ' Numbers may be separated by commas or semicolons; for 555-0101;555-0102 the
                    ' split yields two entries, and the same image list is sent twice. Empty
                    ' entries from doubled or trailing separators are skipped, but entries are not
                    ' trimmed of spaces.
                    Dim arrToFaxNumbers As String() = strFaxNumbers.Split(",;".ToCharArray())
                    If arrToFaxNumbers IsNot Nothing And arrToFaxNumbers.Length > 0 Then
                        'Send the fax to the each FaxNumber
                        For Each faxnumber As String In arrToFaxNumbers
                            If Not String.Equals(String.Empty, faxnumber) Then
                                m_oIConnector.FaxNumberField = faxnumber
                                m_oIConnector.SendFax(alImageFilePaths)
                            End If
                        Next
                    End If

                    eReturnValue = kfxRel.KfxReturnValue.KFX_REL_SUCCESS
                End If
            End If
        Catch ex As Exception
            ' The full exception goes to the event log, while only its message is shown to the
            ' operator through SendMessage.
            WriteToEventLog(ex.ToString(), "FaxRelease", EventLogEntryType.Error, "Application")
            Dim strError As String = String.Format(My.Resources.ERROR_UNEXPECTED_ERROR, ex.Message)
            m_oReleaseData.SendMessage(strError, 0, kfxRel.KfxInfoReturnValue.KFX_ERROR)

            eReturnValue = kfxRel.KfxReturnValue.KFX_REL_INDEX_CONSISTENCY_CHECK_ERR
        Finally
            ' Runs on success and failure alike: the working folder is deleted first, then the fax
            ' session is closed if one was started.
            RemoveRootWorkingFolder(m_strReleaseWorkingFolder)
            If m_bFaxStarted Then
                m_oIConnector.ShutdownFax()
                m_bFaxStarted = False
            End If
        End Try

        Return eReturnValue
    End Function

    ''' <summary>
    ''' Must be called before ReleaseDoc, which checks IsFaxInitialized. It logs the running
    ''' assembly version, then delegates to the connector; a FacsimileException is logged before
    ''' being rethrown, while other exceptions are rethrown without logging.
    ''' </summary>
    Public Sub InitializeFax()
        Try
            Dim strVersion As String = Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            WriteToEventLog("Initialize Fax, assembly version: " & strVersion,
                            "InitializeFax",
                            EventLogEntryType.Information,
                            "Application")
            m_oIConnector.InitializeFax()
        Catch facEx As FacsimileException
            WriteToEventLog(facEx.ToString(), "FaxRelease", EventLogEntryType.Error, "Application")
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when no connector was created. A FacsimileException from the connector is
    ''' logged and rethrown.
    ''' </summary>
    Public Sub DeInitializeFax()
        Try
            If m_oIConnector IsNot Nothing Then m_oIConnector.DeInitializeFax()
        Catch facEx As FacsimileException
            WriteToEventLog(facEx.ToString(), "FaxRelease", EventLogEntryType.Error, "Application")
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletion errors are swallowed so that cleanup in ReleaseDoc's Finally cannot replace the
    ''' release result with an exception.
    ''' </summary>
    Public Sub RemoveRootWorkingFolder(folderToRemove As String)
        Try
            If folderToRemove <> String.Empty Then
                GeneralUtil.TAPRemoveDirectory(folderToRemove)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies every image of the document into the working folder as multipage TIFF G4. The result
    ''' is always True, so failures arrive only as exceptions from Copy.
    ''' </summary>
    Private Function CopyDocument() As Boolean
        With m_oReleaseData
            .IImageFilesNet.Copy(m_strReleaseWorkingFolder, AC_IMAGE_TYPE.MTIFF_G4)
        End With

        Return True
    End Function

    Private Function GetRootWorkingFolder() As String
        Return m_oReleaseData.ImageFilePath
    End Function

    ''' <summary>
    ''' The working subfolder is created by GeneralUtil.TAPCreateUniqueSubDir under the release
    ''' data's ImageFilePath. The returned path is the one deleted in ReleaseDoc's Finally.
    ''' </summary>
    Private Function CreateReleaseWorkingFolder() As String
        'Creates the export working directory 
        Dim strReleasePath As String = GetRootWorkingFolder()
        Return GeneralUtil.TAPCreateUniqueSubDir(strReleasePath)
    End Function

    ''' <summary>
    ''' Returns False at the first mismatch between the stored CONNECTOR, USER_NAME, PASSWORD and
    ''' PATH properties and the connector's current values, using case-sensitive comparisons. Stored
    ''' credentials are decrypted only when non-empty, and unlike InitializeConnector there is no
    ''' fallback to the release data's own user name and password.
    ''' </summary>
    Private Function IsValidInfo() As Boolean
        'First check if it is Connector that was output by cs
        Dim strConnectorName As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                            "CONNECTOR")

        If String.Compare(m_oIConnector.InternalName, strConnectorName) <> 0 Then
            Return False
        End If
        'Check User_name, Password and Path
        Dim strUserName As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                       "USER_NAME")
        If Not String.IsNullOrEmpty(strUserName) Then
            strUserName = m_oCrypto.Decrypt(strUserName)
        End If
        If String.Compare(m_oIConnector.Username, strUserName) <> 0 Then
            Return False
        End If
        Dim strPassword As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                       "PASSWORD")
        If Not String.IsNullOrEmpty(strPassword) Then
            strPassword = m_oCrypto.Decrypt(strPassword)
        End If
        If String.Compare(m_oIConnector.Password, strPassword) <> 0 Then
            Return False
        End If
        Dim strPath As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                   "PATH")
        If String.Compare(m_oIConnector.Path, strPath) <> 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the CONNECTOR property and asks ConnectorFactory for a matching connector, throwing
    ''' FacsimileException when none comes back.
    ''' </summary>
    Private Sub InitializeConnector()
        'New and initialize the connector according to the connector chosen in the Setup
        Dim strConnectorName As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                            "CONNECTOR")
        m_oIConnector = ConnectorFactory.GetConnectorByName(strConnectorName)
        If m_oIConnector Is Nothing Then
            Throw New FacsimileException(My.Resources.ERROR_RETRIEVE_CONNECTOR)
        End If
        ' Username and Password start empty. Each is set only when its custom property, or failing
        ' that the release data's own value, is non-empty, and the value from either source is
        ' passed through Decrypt.
        m_oIConnector.Username = String.Empty
        Dim strUserName As String = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                       "USER_NAME")
        If String.IsNullOrEmpty(strUserName) Then
            strUserName = m_oReleaseData.UserName
        End If

        If Not String.IsNullOrEmpty(strUserName) Then
            m_oIConnector.Username = m_oCrypto.Decrypt(strUserName)
        End If

        m_oIConnector.Password = String.Empty
        Dim strPassword = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                             "PASSWORD")

        If String.IsNullOrEmpty(strPassword) Then
            strPassword = m_oReleaseData.Password
        End If

        If Not String.IsNullOrEmpty(strPassword) Then
            m_oIConnector.Password = m_oCrypto.Decrypt(strPassword)
        End If

        ' PATH is taken as stored, without decryption, and overwrites any default the connector
        ' set itself, such as the server name RightFaxConnector reads from the registry.
        m_oIConnector.Path = CustomPropsUtil.ReadCustomProperty(m_oReleaseData.ICustomPropertiesNet,
                                                                "PATH")
    End Sub

    ''' <summary>
    ''' Writes one entry to the given event log, first registering AppName as an event source if it
    ''' is missing. Any error inside the Try yields False instead of an exception, so logging does
    ''' not disturb the caller's own error handling.
    ''' </summary>
    Private Function WriteToEventLog(
                                 Entry As String,
                                 Optional AppName As String = "Application",
                                 Optional EventType As EventLogEntryType = EventLogEntryType.Information,
                                 Optional LogName As String = "Application"
    ) As Boolean
        Dim objEventLog As EventLog = New EventLog()

        Try
            If Not EventLog.SourceExists(AppName) Then
                EventLog.CreateEventSource(AppName, LogName)
            End If

            objEventLog.Source = AppName

            objEventLog.WriteEntry(Entry, EventType)
            Return True
        Catch Ex As Exception
            Return False
        Finally
            ' Close runs on every path, including after a failed write.
            objEventLog.Close()
        End Try
    End Function

    ''' <summary>
    ''' Replaces every occurrence of each key of oKeyValues in the text with that key's value,
    ''' following the table's enumeration order. It stops as soon as no macro pattern is left, and
    ''' text without a macro is returned untouched.
    ''' </summary>
    Private Function ReplaceMacroWithValue(ByVal strMultiMacroSubject As String,
                                           ByVal oKeyValues As Hashtable) As String
        Dim strFieldValue As String = strMultiMacroSubject

        If Not IsContainMacro(strFieldValue) Then
            Return strFieldValue
        End If

        'Replace macro with value of current keys and index values.
        Dim CurrentKeysEnum As IDictionaryEnumerator = oKeyValues.GetEnumerator
        While CurrentKeysEnum.MoveNext()
            If IsContainMacro(strFieldValue) Then
                Dim strKeyName As String = CStr(CurrentKeysEnum.Key)
                Dim strKeyValue As String = CStr(CurrentKeysEnum.Value)
                ' The key text itself is what gets replaced, so whatever delimiters a macro uses
                ' must be part of the key.
                strFieldValue = strFieldValue.Replace(strKeyName, strKeyValue)
            Else
                Return strFieldValue
            End If
        End While

        Return strFieldValue
    End Function

    Private Function IsContainMacro(ByVal strSubject As String) As Boolean
        ' Matches a brace pair whose content starts with an optional @, | or $ followed by a
        ' non-space character, so {Name} and {$Batch} count while {} and { Name} do not. Null or
        ' empty text has no macro.
        Const c_strPatternKIPSimpleMacro As String = ".*{[@|\$]?\S.*}.*"
        If String.IsNullOrEmpty(strSubject) Then
            Return False
        Else
            Return Regex.IsMatch(strSubject, c_strPatternKIPSimpleMacro, RegexOptions.IgnoreCase)
        End If
    End Function

    ''' <summary>
    ''' Applies the three tables in a fixed order, so a value that itself contains a macro can still
    ''' be resolved by a later table. For example, an index value that expands to {X} can then be
    ''' filled from the batch table.
    ''' </summary>
    Private Function ReplaceAllMacroWithValue(ByVal strMultiMacroSubject As String,
                                              ByVal oIndexKeyValues As Hashtable,
                                              ByVal oBatchKeyValues As Hashtable,
                                              ByVal oVarKeyValues As Hashtable) As String
        'Replace macro with value of current keys and index values.
        Dim replaceWithFieldValue = ReplaceMacroWithValue(strMultiMacroSubject, oIndexKeyValues)
        replaceWithFieldValue = ReplaceMacroWithValue(replaceWithFieldValue, oBatchKeyValues)
        replaceWithFieldValue = ReplaceMacroWithValue(replaceWithFieldValue, oVarKeyValues)
        Return replaceWithFieldValue
    End Function

    ''' <summary>
    ''' Holds the six RightFax-only values gathered from the linked values. Members left unset stay
    ''' Nothing and are copied to the connector as such.
    ''' </summary>
    Private Structure RightFaxCustomFields
        Public BillingInfo1 As String
        Public BillingInfo2 As String
        Public CoversheetMode As String
        Public Owner As String
        Public SecurePassword As String
        Public DeliveryMode As String
    End Structure
End Class
End Namespace
