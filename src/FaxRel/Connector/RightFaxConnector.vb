' Fax connector for a RightFax server. It takes its default server path from the registry, checks
' the client install the same way, and sends faxes through m_oFaxInterface with extra owner,
' billing, delivery and cover-sheet settings. Release sets these settings through the properties,
' whose coversheet and delivery setters turn text into numeric codes. SendFax checks the fax state
' and number, then retries InternalSendFax on a copy of the image list until it succeeds, hits a
' non-retriable error, or exceeds the count or time limit.
Imports System.IO
Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
Friend Class RightFaxConnector
    Inherits BaseFaxConnector

    ''' <summary>
    ''' Extra RightFax settings, empty until Release assigns them. The coversheet and delivery
    ''' fields hold mapped codes rather than the text given.
    ''' </summary>
    Private m_Owner As String = String.Empty
    Private m_CoversheetMode As String = String.Empty
    Private m_Billing1 As String = String.Empty
    Private m_Billing2 As String = String.Empty
    Private m_DeliveryMode As String = String.Empty
    Private m_SecurePassword As String = String.Empty

    Public Overrides ReadOnly Property InternalName() As String
        Get
            Return NAME
        End Get
    End Property

    ''' <summary>
    ''' InternalName returns this value, and Release compares InternalName with the stored CONNECTOR
    ''' property.
    ''' </summary>
    Public Shared NAME As String = "CAPTARIS_RIGHTFAX_FAX"

    Public Overrides Function ToString() As String
        Return My.Resources.CONNECTOR_RIGHTFAX
    End Function

    Public Overrides ReadOnly Property IsPathRequired() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsToFieldSupported() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsSubjectFieldSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub New()
        ' A non-empty RFServerName from the registry becomes the default Path.
        Dim rfServer As String = GetRegistryValue(
                    "HKEY_LOCAL_MACHINE\SOFTWARE\RightFax\Install",
                    "RFServerName",
                    String.Empty)
        If Not String.IsNullOrEmpty(rfServer) Then
            Path = rfServer
        End If
    End Sub

    Public Overrides Function BuildConfiguration(strPath As String, strUsername As String, strPassword As String) As String
        Dim strConfigName As String = m_oFaxConfigUtil.CONFIG_CAPTARIS
        Dim strConfig As String = m_oFaxConfigUtil.GetConfig(strConfigName)
        If Not String.IsNullOrEmpty(strConfig) Then
            strConfig = strConfig.Replace("<Path>0.0.0.0</Path>", String.Format("<Path>{0}</Path>", strPath))
        End If

        Return strConfig
    End Function

    Public Overrides Sub VerifyClientInstalled()
        ' Makes two checks: the InstallDir registry value must be non-empty, and that folder must
        ' exist. The second failure is raised inside the Try, so the Catch converts it, like any
        ' other error there, into RequireClientMissingException with the RightFax message.
        Dim rfInstallDir As String = GetRegistryValue(
            "HKEY_LOCAL_MACHINE\SOFTWARE\RightFax\Install",
            "InstallDir",
            String.Empty)

        If String.IsNullOrEmpty(rfInstallDir) Then
            Throw New RequireClientMissingException(My.Resources.ERROR_FAXCOM_CLIENT_MISSING)
        End If

        'Now verify the COM client is accessible on the system on which Fax Export is being set up.
        Try
            Dim oDir As DirectoryInfo = New DirectoryInfo(rfInstallDir)
            If Not oDir.Exists Then
                Throw New FileNotFoundException(
                "Rightfax install directory: " & rfInstallDir & " doesn't exist!"
                )
            Else
                Return
            End If
        Catch ex As Exception
            Throw New RequireClientMissingException(My.Resources.ERROR_RIGHTFAX_CLIENT_MISSING)
        End Try
    End Sub

    ''' <summary>
    ''' Each image is sent to the same number in its own call, and leaves the list once sent, so a
    ''' retry from SendFax after an error on a later image sends only the images not yet sent.
    ''' </summary>
    Protected Overrides Sub InternalSendFax(oListImages As IList)
        ' No cover page file is passed, and a missing From fax number is sent as an empty string.
        Dim strCoverPage As String = String.Empty

        Dim strFrom As String = IIf(String.IsNullOrEmpty(FromFaxNumberField), "", FromFaxNumberField)
        ' The loop enumerates a copy because each sent image is removed from oListImages, and
        ' removing items from the list being enumerated would break the enumerator.
        Dim e As IEnumerator = New ArrayList(oListImages).GetEnumerator
        Try
            While e.MoveNext()
                Dim strImageFile As String = CStr(e.Current)
                m_oFaxInterface.SendFaxFromFileExt(
                    Username,
                    Password,
                    strImageFile,
                    FaxNumberField,
                    strCoverPage,
                    ToField,
                    strFrom,
                    FromField,
                    SubjectField,
                    CoversheetMode,
                    Owner,
                    Billing1,
                    Billing2,
                    DeliveryMode,
                    SecurePassword)
                ' Removal happens only after SendFaxFromFileExt returns, so an image whose send
                ' throws stays in the list for the next attempt.
                oListImages.Remove(strImageFile)
            End While
        Catch COMEx As System.Runtime.InteropServices.COMException
            Logger.Log(COMEx, False, Logger.TraceLevel.Error)
            WriteToEventLog(COMEx.ToString(), InternalName, EventLogEntryType.Error, "Application")
            ' COM error codes are HRESULTs and usually negative, so the absolute value is matched;
            ' for example, an ErrorCode of -2 gives 2 and a RetriableException.
            Dim errorCode As Integer = Math.Abs(COMEx.ErrorCode)
            Dim errorMsg As String = COMEx.Message

            ' SendFax retries codes 2, 4, 5 and 6 and the three large codes listed below. Codes 1,
            ' 3 and 7, the invalid TIFF code and every other code are not retried.
            Select Case errorCode
                Case &H2, &H4, &H5, &H6
                    Throw New RetriableException(errorCode, errorMsg)
                Case &H1, &H3, &H4, &H7
                    Throw New UnRetriableException(errorCode, errorMsg)
                Case &H21500206
                    Throw New RetriableException(errorCode, errorMsg)
                Case &H22F0250D
                    Throw New RetriableException(errorCode, errorMsg)
                Case &H22F0270E
                    Throw New RetriableException(errorCode, errorMsg)
                ' Keeps the error code but replaces the COM message with a resource text.
                Case &H20100B01 'Invalid TIFF file
                    Logger.Log(errorMsg, errorCode, False, Logger.TraceLevel.Error)
                    Throw New UnRetriableException(errorCode, My.Resources.ERROR_INVALID_TIFF_FORMAT)
                Case Else
                    Throw New UnRetriableException(errorCode, errorMsg)
            End Select
        Catch ex As Exception
            ' Exceptions thrown from the COM Catch above do not reach this Catch. It only turns
            ' other failures into UnRetriableException with code Int32.MaxValue.
            WriteToEventLog(ex.ToString(), InternalName, EventLogEntryType.Error, "Application")
            Throw New UnRetriableException(Int32.MaxValue, ex.Message)
        End Try
    End Sub

    Public Property CoversheetMode() As String
        Get
            Return m_CoversheetMode
        End Get
        Set(value As String)
            ' Stores the mapped code, so the getter returns 0, 1 or 2 rather than the text that
            ' was assigned.
            m_CoversheetMode = MapCoversheetMode(value)
        End Set
    End Property

    Public Property Owner() As String
        Get
            Return m_Owner
        End Get
        Set(value As String)
            m_Owner = value
        End Set
    End Property

    Public Property Billing1() As String
        Get
            Return m_Billing1
        End Get
        Set(value As String)
            m_Billing1 = value
        End Set
    End Property

    Public Property Billing2() As String
        Get
            Return m_Billing2
        End Get
        Set(value As String)
            m_Billing2 = value
        End Set
    End Property

    Public Property SecurePassword() As String
        Get
            Return m_SecurePassword
        End Get
        Set(value As String)
            m_SecurePassword = value
        End Set
    End Property

    Public Property DeliveryMode() As String
        Get
            Return m_DeliveryMode
        End Get
        Set(value As String)
            ' Stores the mapped code; SendFax treats code 0, plain fax, as the only mode that
            ' needs a valid fax number.
            m_DeliveryMode = MapDeliveryMode(value)
        End Set
    End Property

    ''' <summary>
    ''' Case-insensitive: No, SystemDefault and Yes map to 0, 1 and 2. Any other text, including
    ''' empty, raises NoMappedValue naming the input.
    ''' </summary>
    Private Function MapCoversheetMode(ByVal strInputValue As String) As String
        Try
            Select Case UCase(strInputValue)
                Case "NO"
                    Return "0"
                Case "SYSTEMDEFAULT"
                    Return "1"
                Case "YES"
                    Return "2"
                Case Else
                    Throw New NoMappedValue(
                        My.Resources.ERROR_RIGHTFAX_NO_MAPPED_VALUE &
                        ", Input: " & strInputValue
                    )
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Case-insensitive: Fax, SecureDoc and CertifiedDoc map to 0, 1 and 3. Any other text raises
    ''' NoMappedValue.
    ''' </summary>
    Private Function MapDeliveryMode(ByVal strInputValue As String) As String
        Try
            Select Case UCase(strInputValue)
                Case "FAX"
                    Return "0"
                Case "SECUREDOC"
                    Return "1"
                Case "CERTIFIEDDOC"
                    Return "3"
                Case Else
                    Throw New NoMappedValue(
                        My.Resources.ERROR_RIGHTFAX_NO_MAPPED_VALUE &
                        ", Input: " & strInputValue
                    )
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requires both the initialized and started flags from the base class to be set.
    ''' </summary>
    Public Overrides Sub SendFax(oListImages As IList)
        WriteToEventLog(
            String.Format("SendFax: FaxNumberField={0}; FromFaxNumberField={1}",
                          FaxNumberField,
                          FromFaxNumberField),
            InternalName,
            EventLogEntryType.Information,
            "Application")

        If Not m_bFaxInitialized Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been initialized.")
        End If

        If Not m_bFaxStarted Then
            Throw New FacsimileException("Illegal Fax's state operation: Fax environment has not been started.")
        End If

        ' Only plain fax delivery needs a fax number; secure and certified delivery skip these
        ' checks.
        If DeliveryMode = "0" Then
            If String.IsNullOrEmpty(FaxNumberField) Then
                Throw New FacsimileException(My.Resources.ERROR_FAX_NUMBER_NOT_SPECIFIED)
            ElseIf Not IsValidFaxNumber(FaxNumberField) Then
                Throw New FacsimileException(My.Resources.ERROR_INVALID_FAX_NUMBER)
            End If
        End If

        Dim dtStart As DateTime = DateTime.Now
        Dim dtEnd As DateTime = dtStart.AddMinutes(cm_nMaxRetriesInterval)
        Dim nLoopCount As Integer = 0
        Dim needSendFax As Boolean = True
        ' The caller's list is copied, so retries shrink only oPending and the caller's list is
        ' left unchanged.
        Dim oPending As New ArrayList(oListImages)
        While needSendFax
            'First success or exceed the time to wait, stop the loop
            nLoopCount += 1
            Try
                WriteToEventLog(String.Format("Sending fax with loop #{0}", nLoopCount),
                                InternalName,
                                EventLogEntryType.Information,
                                "Application")
                InternalSendFax(oPending)
                needSendFax = False
            Catch ex As Exception
                If TypeOf ex Is RetriableException Then
                    ' Retries stop once the deadline of cm_nMaxRetriesInterval minutes has passed
                    ' or the attempt count exceeds cm_nMaxRetriesCount. With a count limit of 3, a
                    ' retriable failure on attempts 1 to 3 leads to another try, and one on
                    ' attempt 4 is rethrown.
                    If dtEnd.CompareTo(DateTime.Now) < 0 Or nLoopCount > cm_nMaxRetriesCount Then
                        Throw
                    Else
                        ' Thread.Sleep takes milliseconds, so cm_nMaxRetriesSleepInterval is the
                        ' pause between attempts in milliseconds.
                        Threading.Thread.Sleep(cm_nMaxRetriesSleepInterval)
                        Continue While
                    End If
                End If
                ' Non-retriable exceptions, and every other exception type, leave the loop at
                ' once.
                Throw
            End Try
        End While
    End Sub
End Class
End Namespace
