' Wraps one COM FaxInterface object and drives it through a fixed life cycle: InitializeFax, then
' StartFax, then Connect or SendFax, then ShutdownFax and DeInitializeFax. Two flags,
' m_bFaxInitialized and m_bFaxStarted, record that state. Each public step checks them and throws
' FacsimileException when called out of order, while repeated Initialize or Start calls return at
' once. Subclasses supply the name, the supported fields and the configuration string that
' StartFax hands to the engine, together with the engine home and XSLT setting that the
' constructor reads from the registry. COM failures are written to the trace log and the event log
' and rethrown as FacsimileException types carrying the absolute HRESULT.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Security
Imports tna_fax_COMLib
Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
Friend MustInherit Class BaseFaxConnector
    Implements IConnector

#Region "Consts"


    ''' <summary>
    ''' The key name starts with the hive, as Registry.GetValue expects; both values below are read
    ''' once, in the constructor.
    ''' </summary>
    Protected Const cm_strRegKeyPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Galtarix Image Products\Release Scripts\KCEC Fax"
    Protected Const cm_strDllPathValue As String = "DllPath"
    Protected Const cm_strXsltCreateConfigValue As String = "XsltCreateConfig"

    ''' <summary>
    ''' Retry limits for SendFax: a retriable failure is retried after a 200 ms pause until the
    ''' attempt counter passes 5 or 2 minutes have gone by since the first attempt, so at most six
    ''' attempts are made.
    ''' </summary>
    Protected Const cm_nMaxRetriesCount As Integer = 5
    Protected Const cm_nMaxRetriesInterval As Integer = 2 'in minutes
    Protected Const cm_nMaxRetriesSleepInterval As Integer = 200 'in milliseconds

#End Region

#Region "Protected members"

    ''' <summary>
    ''' Created in InitializeFax, and released with FinalReleaseComObject and set to Nothing both on
    ''' a failed initialize and in DeInitializeFax, so it is Nothing whenever m_bFaxInitialized is
    ''' False.
    ''' </summary>
    Protected m_oFaxInterface As FaxInterface


    ''' <summary>
    ''' Ends with a backslash whenever the constructor found a non-empty value; Nothing when the
    ''' registry read threw.
    ''' </summary>
    Protected m_strDllPath As String
    ''' <summary>
    ''' Passed as the first argument of FaxInterface.Start; empty when DllPath is unset.
    ''' </summary>
    Protected m_strTNAHomeDir As String
    Protected m_strXsltCreateConfig As String
    ''' <summary>
    ''' Set only after the COM initialize call succeeds and cleared only by DeInitializeFax;
    ''' m_bFaxStarted can be True only while this is True.
    ''' </summary>
    Protected m_bFaxInitialized As Boolean = False
    Protected m_bFaxStarted As Boolean = False
    ''' <summary>
    ''' Used by subclasses in BuildConfiguration to load their embedded configuration templates.
    ''' </summary>
    Protected m_oFaxConfigUtil As FaxConfigUtil = New FaxConfigUtil()

#End Region

#Region "Properties"
    Public MustOverride ReadOnly Property InternalName() As String Implements IConnector.InternalName

    Private m_strFaxServerName As String

    Private m_strUsername As String
    Private m_strPassword As String
    Private m_strFaxNumber As String
    Private m_strFromField As String
    Private m_strToField As String
    Private m_strSubjectField As String
    Private m_strPath As String
    Private m_strFromFaxNumberField As String


    Public MustOverride ReadOnly Property IsPathRequired() As Boolean Implements IConnector.IsPathRequired

    Public MustOverride ReadOnly Property IsToFieldSupported() As Boolean Implements IConnector.IsToFieldSupported
    Public MustOverride ReadOnly Property IsSubjectFieldSupported() As Boolean Implements IConnector.IsSubjectFieldSupported

    Public MustOverride Function BuildConfiguration(ByVal strPath As String, ByVal strUsername As String, ByVal strPassword As String) As String Implements IConnector.BuildConfiguration

    Public MustOverride Overrides Function ToString() As String Implements IConnector.ToString

    Public Property Username() As String Implements IConnector.Username
        Get
            Return m_strUsername
        End Get
        Set(ByVal strValue As String)
            m_strUsername = strValue
        End Set
    End Property

    Public Property Password() As String Implements IConnector.Password
        Get
            Return m_strPassword
        End Get
        Set(ByVal strValue As String)
            m_strPassword = strValue
        End Set
    End Property

    Public Property Path() As String Implements IConnector.Path
        Get
            Return m_strPath
        End Get
        Set(ByVal strValue As String)
            ' Clearing the path never shuts the engine down, and assigning the same text again
            ' does nothing; after a shutdown here the caller must call StartFax again so that
            ' BuildConfiguration picks up the new path.
            Dim strOldValue As String = m_strPath
            m_strPath = strValue
            'explicitly deinitialize fax interface
            'in order to be sure the path is changed
            If (Not String.IsNullOrEmpty(m_strPath)) AndAlso (IsFaxStarted) AndAlso (String.Compare(strOldValue, m_strPath) <> 0) Then
                ShutdownFax()
            End If
        End Set
    End Property


    Public Property FaxNumberField() As String Implements IConnector.FaxNumberField
        Get
            Return m_strFaxNumber
        End Get
        Set(ByVal strValue As String)
            m_strFaxNumber = strValue


            ' Whitespace is trimmed first, then any leading or trailing characters from the
            ' punctuation set; inner characters are kept, and the set holds - and # but not +.
            ' Example: "(555) 123-4567" becomes "555) 123-4567", which IsValidFaxNumber later
            ' rejects because of the ")", while "#12-" becomes "12".
            If Not String.IsNullOrEmpty(m_strFaxNumber) Then
                m_strFaxNumber = m_strFaxNumber.Trim()
                m_strFaxNumber = m_strFaxNumber.Trim(" `~!@#{}[]$%^&*-()_=|\<>/""';".ToCharArray)
            End If
        End Set
    End Property

    Public Property FromFaxNumberField() As String Implements IConnector.FromFaxNumberField
        Get
            Return m_strFromFaxNumberField
        End Get
        Set(ByVal strValue As String)
            m_strFromFaxNumberField = strValue


            ' Same normalisation as FaxNumberField, so both numbers reach SendFax in the same
            ' form.
            If Not String.IsNullOrEmpty(m_strFromFaxNumberField) Then
                m_strFromFaxNumberField = m_strFromFaxNumberField.Trim()
                m_strFromFaxNumberField = m_strFromFaxNumberField.Trim(" `~!@#{}[]$%^&*-()_=|\<>/""';".ToCharArray)
            End If
        End Set
    End Property

    Public Property FromField() As String Implements IConnector.FromField
        Get
            Return m_strFromField
        End Get
        Set(ByVal value As String)
            m_strFromField = value
        End Set
    End Property


    Public Property ToField() As String Implements IConnector.ToField
        Get
            Return m_strToField
        End Get
        Set(ByVal strValue As String)
            m_strToField = strValue
        End Set
    End Property

    Public Property SubjectField() As String Implements IConnector.SubjectField
        Get
            Return m_strSubjectField
        End Get
        Set(ByVal value As String)
            m_strSubjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Not overridable, so every connector reports the From field as supported.
    ''' </summary>
    Public ReadOnly Property IsFromFieldSupported() As Boolean Implements IConnector.IsFromFieldSupported
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsFaxInitialized() As Boolean Implements IConnector.IsFaxInitialized
        Get
            Return m_bFaxInitialized
        End Get
    End Property

    Public ReadOnly Property IsFaxStarted() As Boolean Implements IConnector.IsFaxStarted
        Get
            Return m_bFaxStarted
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Engine home is the parent of the DllPath folder with a trailing backslash, e.g. DllPath
    ''' C:\App\bin gives C:\App\. A SecurityException, or a DllPath that is missing or unreadable,
    ''' leaves the home empty.
    ''' </summary>
    Protected Sub New()
        Try
            m_strDllPath = GetRegistryValue(cm_strRegKeyPath, cm_strDllPathValue, String.Empty)
            m_strXsltCreateConfig = GetRegistryValue(cm_strRegKeyPath, cm_strXsltCreateConfigValue, String.Empty)
            m_strTNAHomeDir = String.Empty
            ' GetRegistryValue gives Nothing on a failed read and an empty string for a missing
            ' key or value; both stop here.
            If String.IsNullOrEmpty(m_strDllPath) Then Return
            If Not m_strDllPath.EndsWith("\") Then
                m_strDllPath &= "\"
            End If
            Dim oTnaDir As DirectoryInfo = New DirectoryInfo(m_strDllPath)
            m_strTNAHomeDir = oTnaDir.Parent.FullName & "\"
        Catch ex As SecurityException
            m_strTNAHomeDir = String.Empty
        End Try
    End Sub


#Region "Interface"
    Public Overridable Sub InitializeFax() Implements IConnector.InitializeFax
        ' A call after a successful initialize does nothing; a new FaxInterface is created only
        ' when none is initialized.
        If m_bFaxInitialized Then
            Return
        End If
        Try
            WriteToEventLog("InitializeFax", Me.InternalName)
            m_oFaxInterface = New FaxInterface()
            m_oFaxInterface.InitializeFax()

            m_bFaxInitialized = True

        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            ' The failed object is released, so a retry creates a new one.
            If Marshal.IsComObject(m_oFaxInterface) Then Marshal.FinalReleaseComObject(m_oFaxInterface)
            m_oFaxInterface = Nothing
            ' Callers see the absolute HRESULT: a COMException with ErrorCode -2147467259 becomes
            ' code 2147467259.
            Throw New InitializeFaxException(Math.Abs(ex.ErrorCode), ex.Message)
        End Try
    End Sub

    Public Overridable Sub DeInitializeFax() Implements IConnector.DeInitializeFax
        If Not m_bFaxInitialized Then
            Return
        End If
        WriteToEventLog("DeInitializeFax", Me.InternalName)
        ' Teardown runs in reverse order: a running engine is shut down first, and a shutdown
        ' failure is only logged so that deinitialization still goes ahead.
        Try
            If (m_bFaxStarted) Then
                ShutdownFax()
            End If
        Catch ex As FacsimileException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
        End Try

        Try
            m_oFaxInterface.DeInitializeFax()

        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Throw New DeInitializeFaxException(Math.Abs(ex.ErrorCode), ex.Message)
        Finally
            ' The Finally also runs when DeInitializeFaxException is thrown. Afterwards both flags
            ' are False and the COM object is released, so a fresh InitializeFax can follow.
            If Marshal.IsComObject(m_oFaxInterface) Then Marshal.FinalReleaseComObject(m_oFaxInterface)
            m_oFaxInterface = Nothing
            m_bFaxStarted = False
            m_bFaxInitialized = False
        End Try
    End Sub

    ''' <summary>
    ''' Tests the stored Path, Username and Password. It returns True or throws, never False,
    ''' because TestServer behaves the same way.
    ''' </summary>
    Public Overridable Function Connect() As Boolean Implements IConnector.Connect
        If Not m_bFaxInitialized Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been initialized.")
        End If

        If Not m_bFaxStarted Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been started.")
        End If

        Return TestServer(Path, Username, Password)
    End Function

    ''' <summary>
    ''' Same state checks, but it tests the given server name and credentials without changing the
    ''' stored properties.
    ''' </summary>
    Public Overridable Function Connect(ByVal strFaxServerName As String, ByVal strUsername As String, ByVal strPassword As String) As Boolean Implements IConnector.Connect
        If Not m_bFaxInitialized Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been initialized.")
        End If

        If Not m_bFaxStarted Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been started.")
        End If

        Return TestServer(strFaxServerName, strUsername, strPassword)
    End Function

    Public Overridable Sub StartFax() Implements IConnector.StartFax
        ' A call while already started does not rebuild the configuration, so a changed Username
        ' or Password takes effect only after ShutdownFax and a new StartFax.
        If m_bFaxStarted Then
            Return
        End If

        If Not m_bFaxInitialized Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been initialized.")
        End If

        Try

            ' BuildConfiguration is the subclass hook; its full result is written to the trace and
            ' event logs before the start.
            Dim strConfig As String = BuildConfiguration(Path, Username, Password)

            Logger.Log(String.Format("Start the fax interface with configuration string: {0}", strConfig), 0, False, Logger.TraceLevel.Info)
            WriteToEventLog(String.Format("StartFax: TnaHome: {0}; Xslt Config: {1}; Raw Config: {2}", m_strTNAHomeDir, m_strXsltCreateConfig, strConfig), Me.InternalName)

            m_oFaxInterface.Start(m_strTNAHomeDir, strConfig, m_strXsltCreateConfig)
            ' Set only after Start returns; on a COMException the flag stays False and the error
            ' is rethrown as FacsimileException.
            m_bFaxStarted = True

        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Throw New FacsimileException(Math.Abs(ex.ErrorCode), ex.Message)
        End Try
    End Sub

    Public Overridable Sub SendFax(ByVal oListImages As IList) Implements IConnector.SendFax
        WriteToEventLog(String.Format("SendFax: FaxNumberField={0}; FromFaxNumberField={1}", FaxNumberField, FromFaxNumberField), Me.InternalName)

        If Not m_bFaxInitialized Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been initialized.")
        End If

        If Not m_bFaxStarted Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been started.")
        End If

        ' Checks run in this order: engine state, then the recipient number is present and valid,
        ' then the sender number is present and valid. The first failing check throws its resource
        ' message and nothing is sent.
        If String.IsNullOrEmpty(FaxNumberField) Then
            Throw New FacsimileException(My.Resources.ERROR_FAX_NUMBER_NOT_SPECIFIED)
        End If

        If Not IsValidFaxNumber(FaxNumberField) Then
            Throw New FacsimileException(My.Resources.ERROR_INVALID_FAX_NUMBER)
        End If

        If String.IsNullOrEmpty(FromFaxNumberField) Then
            Throw New FacsimileException(My.Resources.ERROR_FAX_FROM_NUMBER_NOT_SPECIFIED)
        End If

        If Not IsValidFaxNumber(FromFaxNumberField) Then
            Throw New FacsimileException(My.Resources.ERROR_INVALID_FAX_FROM_NUMBER)
        End If

        Dim dtStart As Date = DateTime.Now
        ' The deadline is fixed once, cm_nMaxRetriesInterval minutes after the first attempt
        ' starts.
        Dim dtEnd As Date = dtStart.AddMinutes(cm_nMaxRetriesInterval)
        Dim nCurrentRetry As Integer = 0
        Dim bSuccess As Boolean = True
        ' Working copy, so InternalSendFax never shortens the caller's list.
        Dim oPending As New ArrayList(oListImages)
        ' bSuccess means "keep looping" here; it turns False after a send that throws nothing.
        While (bSuccess)
            nCurrentRetry += 1
            Try
                WriteToEventLog(String.Format("Sending fax with loop #{0}", nCurrentRetry), Me.InternalName)
                ' A retry passes only the images that were not sent before the failure.
                InternalSendFax(oPending)
                bSuccess = False
            Catch ex As Exception
                If TypeOf ex Is RetriableException Then
                    ' With a limit of 5, the sixth failure gives nCurrentRetry = 6 > 5 and is
                    ' rethrown, as is any failure after the deadline; Or evaluates both tests. Any
                    ' other exception type, including UnRetriableException, leaves the loop at
                    ' once.
                    If dtEnd.CompareTo(DateTime.Now) < 0 Or nCurrentRetry > cm_nMaxRetriesCount Then
                        Throw
                    Else
                        Thread.Sleep(cm_nMaxRetriesSleepInterval)
                    End If
                Else
                    Throw
                End If
            End Try
        End While
    End Sub

    Public Overridable Sub ShutdownFax() Implements IConnector.ShutdownFax
        If Not m_bFaxStarted Then
            Return
        End If

        Try
            WriteToEventLog("ShutDownFax", Me.InternalName)


            m_oFaxInterface.Shutdown(20000)
            ' On a COMException the flag stays True, so a later DeInitializeFax tries the shutdown
            ' again.
            m_bFaxStarted = False
        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Throw New FacsimileException(Math.Abs(ex.ErrorCode), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing here; BiscomFAXCOMConnector overrides it to throw
    ''' RequireClientMissingException.
    ''' </summary>
    Public Overridable Sub VerifyClientInstalled() Implements IConnector.VerifyClientInstalled
    End Sub

#End Region
#End Region

#Region "Protected Method"

    ''' <summary>
    ''' Runs inside TestServer's Try before the server query, so a COMException raised here is
    ''' handled like one from the query.
    ''' </summary>
    Protected Overridable Sub PreTestServer(ByVal strPath As String, ByVal strUserName As String, ByVal strPassword As String)

    End Sub
    Protected Overridable Function TestServer(ByVal strPath As String, ByVal strUserName As String, ByVal strPassword As String) As Boolean
        ' Arguments are checked before engine state, so a missing path throws
        ' InvalidFaxServerNameException even when the engine is not started.
        If String.IsNullOrEmpty(strPath) Then
            Throw New InvalidFaxServerNameException(My.Resources.ERROR_FAX_SERVER_NOT_SPECIFIED)
        End If

        If String.IsNullOrEmpty(strUserName) Then
            Throw New FacsimileException(My.Resources.ERROR_FAX_USER_NOT_SPECIFIED)
        End If

        If Not m_bFaxInitialized Then
            Throw New FacsimileException(My.Resources.ERROR_FAX_NOT_INITIALIZED)
        End If

        If Not m_bFaxStarted Then
            Throw New FacsimileException(My.Resources.ERROR_FAX_NOT_STARTED)
        End If


        Try
            PreTestServer(strPath, strUserName, strPassword)
            ' The path reaches only PreTestServer; the query itself takes just the credentials.
            ' Success means it returned without a COMException, and the properties object is
            ' released at once.
            Dim oServerProperties As IServerProperties = m_oFaxInterface.GetFaxServerProperties(strUserName, strPassword)
            If Marshal.IsComObject(oServerProperties) Then Marshal.FinalReleaseComObject(oServerProperties)
            Return True
        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)

            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Throw New FacsimileException(Math.Abs(ex.ErrorCode), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each image is sent as a separate fax to the same number with an empty cover page, and leaves
    ''' the list once sent. A Nothing sender number is passed as "".
    ''' </summary>
    Protected Overridable Sub InternalSendFax(ByVal oListImages As IList)
        Dim strCoverPage As String = String.Empty
        ' IIf evaluates both branches and returns Object; the result is the sender number or "".
        Dim strFromFaxNumberField As String = IIf(String.IsNullOrEmpty(FromFaxNumberField), "", FromFaxNumberField)

        Try
            ' Iterates over a copy because removing items from the list being enumerated would
            ' throw. Each removal happens only after its send returns, so after a failure the list
            ' holds the failed image and all images after it.
            For Each strImage As String In New ArrayList(oListImages)
                m_oFaxInterface.SendFaxFromFile(Username, Password, strImage, FaxNumberField, strCoverPage, ToField, strFromFaxNumberField, FromField, SubjectField)
                oListImages.Remove(strImage)
            Next

        Catch ex As COMException
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Dim nErrorCode As Integer = Math.Abs(ex.ErrorCode)
            Dim strMessage As String = ex.Message


            ' This classification drives SendFax: a RetriableException leads to another attempt
            ' with the remaining images, while an UnRetriableException ends the send. Codes not
            ' listed here are unretriable; INVALID_TIFF_FORMAT also logs the raw message and
            ' replaces it with a resource text.
            Select Case nErrorCode
                Case FaxGlobalError.FAXERROR_LINE_NOT_READY, _
                    FaxGlobalError.FAXERROR_NO_DIALTONE, _
                    FaxGlobalError.FAXERROR_BUSY, _
                    FaxGlobalError.FAXERROR_NO_LOCKER_AVAILABLE, _
                    FaxGlobalError.FAXERROR_LOCKER_FAILURE, _
                    FaxGlobalError.E_KCS_FATAL_ERROR, _
                    FaxGlobalError.E_KCS_NETWORK_CONVERTER_ERROR
                    Throw New RetriableException(nErrorCode, strMessage)

                Case FaxGlobalError.FAXERROR_NO_FAX_SERVER, _
                     FaxGlobalError.FAXERROR_FAX_SERVER_FAILURE, _
                     FaxGlobalError.FAXERROR_NO_NETWORK_CONVERTER, _
                     FaxGlobalError.FAXERROR_NETWORK_CONVERTER_FAILURE
                    Throw New UnRetriableException(nErrorCode, strMessage)

                Case FaxGlobalError.INTERFACE_ERROR_RETRYFAX, _
                     FaxGlobalError.LINES_FULL_ERROR, _
                     FaxGlobalError.INTERFACE_ERROR_INTERNAL_ERROR
                    Throw New RetriableException(nErrorCode, strMessage)

                Case FaxGlobalError.INVALID_TIFF_FORMAT
                    Logger.Log(strMessage, nErrorCode, False, Logger.TraceLevel.Error)
                    Throw New UnRetriableException(nErrorCode, My.Resources.ERROR_INVALID_TIFF_FORMAT)

                Case Else
                    Throw New UnRetriableException(nErrorCode, strMessage)
            End Select
        Catch ex As Exception
            WriteToEventLog(ex.ToString(), Me.InternalName, EventLogEntryType.Error)
            Throw New UnRetriableException(Integer.MaxValue, ex.Message)
        End Try

    End Sub

    Protected Overridable Function IsValidFaxNumber(ByVal strNumber As String) As Boolean
        ' Characters are checked on the trimmed text; only space, +, -, digits and # are allowed.
        ' A + may appear only as the first character, and a number starting with - or # fails.
        ' "+49 30-123#5" passes and "0049+30" fails. An empty string passes and Nothing throws, so
        ' callers test for empty first.
        Dim strAllowedASCII As String = " +-0123456789#"
        Dim arrNumber() As Char = strNumber.Trim.ToCharArray()
        For Each chNumber As Char In arrNumber
            If Not (strAllowedASCII.IndexOf(chNumber) >= 0) Then
                Return False
            End If
        Next
        If (strNumber.IndexOf("+") >= 0) And (Not strNumber.StartsWith("+")) Then
            Return False
        ElseIf (strNumber.IndexOf("-") >= 0) And (strNumber.StartsWith("-")) Then
            Return False
        ElseIf (strNumber.IndexOf("#") >= 0) And (strNumber.StartsWith("#")) Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

    Protected Overridable Function IsFileExist(ByVal strFileName As String) As Boolean
        Dim bResult As Boolean

        ' Nothing or empty returns False without touching the file system; a directory path also
        ' gives False, since FileInfo.Exists covers files only.
        If String.IsNullOrEmpty(strFileName) Then
            bResult = False
        Else
            Dim oFileInfo As New FileInfo(strFileName)
            bResult = oFileInfo.Exists
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' A missing key makes Registry.GetValue return Nothing, which String.Format turns into ""; a
    ''' missing value gives strDefaultValue. Any exception gives Nothing, so callers must test with
    ''' IsNullOrEmpty.
    ''' </summary>
    Protected Overridable Function GetRegistryValue(ByVal strKeyName As String, ByVal strValueName As String, ByVal strDefaultValue As String) As String
        Dim strResult As String

        Try
            strResult = String.Format("{0}", Microsoft.Win32.Registry.GetValue(strKeyName, strValueName, strDefaultValue))

        Catch ex As SecurityException
            strResult = Nothing
        Catch ex As Exception
            strResult = Nothing
        End Try

        Return strResult
    End Function

    Protected Function WriteToEventLog(ByVal strEntry As String, _
                                       Optional ByVal strAppName As String = "Application", _
                                       Optional ByVal eEventType As EventLogEntryType = EventLogEntryType.Information, _
                                       Optional ByVal strLogName As String = "Application") As Boolean

        Dim oEventLog As New EventLog()
        Try
            'Register the App as an Event Source 
            If Not EventLog.SourceExists(strAppName) Then
                EventLog.CreateEventSource(strAppName, strLogName)
            End If

            oEventLog.Source = strAppName

            oEventLog.WriteEntry(strEntry, eEventType)
            Return True
        Catch ex As Exception
            Return False
        Finally
            oEventLog.Close()
        End Try
    End Function
End Class
End Namespace
