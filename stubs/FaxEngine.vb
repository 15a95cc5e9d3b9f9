' Stand-in for the fax engine's library (tna_fax_COMLib), which can't be had here. It stands for
' the engine and its fax server: the server is a folder on this machine, and a fax is queued as
' one record in that folder's outbox beside a copy of its image. It sends nothing.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace tna_fax_COMLib

    ''' <summary>
    ''' The engine's error codes.
    ''' </summary>
    Public Enum FaxGlobalError
        FAXERROR_LINE_NOT_READY = &H20100101
        FAXERROR_NO_DIALTONE = &H20100102
        FAXERROR_BUSY = &H20100103
        FAXERROR_NO_LOCKER_AVAILABLE = &H20100104
        FAXERROR_LOCKER_FAILURE = &H20100105
        FAXERROR_NO_FAX_SERVER = &H20100106
        FAXERROR_FAX_SERVER_FAILURE = &H20100107
        FAXERROR_NO_NETWORK_CONVERTER = &H20100108
        FAXERROR_NETWORK_CONVERTER_FAILURE = &H20100109
        E_KCS_FATAL_ERROR = &H2010010A
        E_KCS_NETWORK_CONVERTER_ERROR = &H2010010B
        INTERFACE_ERROR_RETRYFAX = &H2010010C
        LINES_FULL_ERROR = &H2010010D
        INTERFACE_ERROR_INTERNAL_ERROR = &H2010010E
        INVALID_TIFF_FORMAT = &H20100B01
        ENGINE_STATE_ERROR = &H2010010F
    End Enum

    ''' <summary>
    ''' What the fax server tells of itself.
    ''' </summary>
    Public Interface IServerProperties
    End Interface

    Public Class FaxInterface
        Implements IServerProperties

        Private m_bInitialized As Boolean
        Private m_strServerFolder As String
        Private m_strServerKind As String
        Private m_nFaxCount As Integer

        Public Sub InitializeFax()
            If m_bInitialized Then Throw New COMException("The fax engine is already initialized.", FaxGlobalError.ENGINE_STATE_ERROR)
            m_bInitialized = True
        End Sub

        Public Sub DeInitializeFax()
            If Not m_bInitialized Then Throw New COMException("The fax engine is not initialized.", FaxGlobalError.ENGINE_STATE_ERROR)
            m_bInitialized = False
            m_strServerFolder = Nothing
        End Sub

        ''' <summary>
        ''' Reads the server path and the server kind from the configuration.
        ''' </summary>
        Public Sub Start(ByVal strHome As String, ByVal strConfig As String, ByVal strXslt As String)
            If Not m_bInitialized OrElse m_strServerFolder IsNot Nothing Then Throw New COMException("The fax engine can't start now.", FaxGlobalError.ENGINE_STATE_ERROR)
            Dim oConfig As XElement = XElement.Parse(strConfig)
            m_strServerKind = CStr(oConfig.Descendants("ServerKind").First())
            m_strServerFolder = CStr(oConfig.Descendants("Path").First())
        End Sub

        Public Sub Shutdown(ByVal nTimeout As Integer)
            RequireStarted()
            m_strServerFolder = Nothing
        End Sub

        ''' <summary>
        ''' Fails as an unreachable server does when the server folder is missing.
        ''' </summary>
        Public Function GetFaxServerProperties(ByVal strUserName As String, ByVal strPassword As String) As IServerProperties
            RequireStarted()
            Select Case m_strServerKind
                Case "RightFax"
                    RequireServerFolder(&H2010250D)
                Case "Biscom FAXCOM"
                    RequireServerFolder(&H22F0270E)
                Case Else
                    RequireServerFolder(&H21500206)
            End Select
            Return Me
        End Function

        Public Sub SendFaxFromFile(ByVal strUser As String, ByVal strPassword As String, ByVal strImage As String, ByVal strFaxNumber As String, ByVal strCoverPage As String, ByVal strTo As String, ByVal strFromFaxNumber As String, ByVal strFrom As String, ByVal strSubject As String)
            Queue(strImage, "User", strUser, "Password", strPassword, "FaxNumber", strFaxNumber, "CoverPage", strCoverPage, "To", strTo, "FromFaxNumber", strFromFaxNumber, "From", strFrom, "Subject", strSubject)
        End Sub

        Public Sub SendFaxFromFileExt(ByVal strUser As String, ByVal strPassword As String, ByVal strImage As String, ByVal strFaxNumber As String, ByVal strCoverPage As String, ByVal strTo As String, ByVal strFromFaxNumber As String, ByVal strFrom As String, ByVal strSubject As String, ByVal strCoversheetMode As String, ByVal strOwner As String, ByVal strBilling1 As String, ByVal strBilling2 As String, ByVal strDeliveryMode As String, ByVal strSecurePassword As String)
            Queue(strImage, "User", strUser, "Password", strPassword, "FaxNumber", strFaxNumber, "CoverPage", strCoverPage, "To", strTo, "FromFaxNumber", strFromFaxNumber, "From", strFrom, "Subject", strSubject,
                  "CoversheetMode", strCoversheetMode, "Owner", strOwner, "Billing1", strBilling1, "Billing2", strBilling2, "DeliveryMode", strDeliveryMode, "SecurePassword", strSecurePassword)
        End Sub

        ''' <summary>
        ''' Writes one record with every field given, beside a copy of the image, into the outbox. A
        ''' missing server folder is a server that is not there.
        ''' </summary>
        Private Sub Queue(ByVal strImage As String, ByVal ParamArray arrFields As String())
            RequireStarted()
            RequireServerFolder(FaxGlobalError.FAXERROR_NO_FAX_SERVER)
            Dim arrHeader(3) As Byte
            Using oStream As FileStream = File.OpenRead(strImage)
                oStream.Read(arrHeader, 0, 4)
            End Using
            Dim strHeader As String = Text.Encoding.ASCII.GetString(arrHeader)
            If strHeader <> "II*" & ChrW(0) AndAlso strHeader <> "MM" & ChrW(0) & "*" Then
                Throw New COMException("Not a TIFF file: " & strImage, FaxGlobalError.INVALID_TIFF_FORMAT)
            End If
            Dim strOutbox As String = Path.Combine(m_strServerFolder, "outbox")
            Directory.CreateDirectory(strOutbox)
            m_nFaxCount += 1
            Dim strName As String = String.Format("fax-{0:yyyyMMddHHmmssfff}-{1:0000}", DateTime.Now, m_nFaxCount)
            Dim oRecord As New XElement("Fax", New XAttribute("ServerKind", m_strServerKind), New XAttribute("Image", strName & ".tif"))
            For i As Integer = 0 To arrFields.Length - 1 Step 2
                oRecord.Add(New XElement(arrFields(i), If(arrFields(i + 1), "")))
            Next
            File.Copy(strImage, Path.Combine(strOutbox, strName & ".tif"))
            oRecord.Save(Path.Combine(strOutbox, strName & ".xml"))
        End Sub

        ''' <summary>
        ''' Fails with the given code, as an unreachable server does, when the server folder is missing.
        ''' </summary>
        Private Sub RequireServerFolder(ByVal nCode As Integer)
            If Not Directory.Exists(m_strServerFolder) Then Throw New COMException("No fax server answers at " & m_strServerFolder, nCode)
        End Sub

        Private Sub RequireStarted()
            If m_strServerFolder Is Nothing Then Throw New COMException("The fax engine is not started.", FaxGlobalError.ENGINE_STATE_ERROR)
        End Sub
    End Class

End Namespace
