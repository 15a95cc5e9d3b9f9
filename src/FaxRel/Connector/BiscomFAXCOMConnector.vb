' Connector for a FAXCOM fax server that requires a server path and supports the To field but not
' Subject. The constructor preloads Path from the current user's API setting, and StartFax then
' receives the embedded template with that path filled in. VerifyClientInstalled checks that the
' client and manager programs recorded in the registry exist on disk.
Imports System.IO

Namespace FaxRel.Connector
Friend Class BiscomFAXCOMConnector
    Inherits BaseFaxConnector

    Public Sub New()
        ' The base constructor has already run, and the Path setter shuts nothing down here
        ' because the engine is not started yet.
        Dim strDefaultPath As String = GetRegistryValue("HKEY_CURRENT_USER\Software\Biscom\FaxComApi\1.0", "FaxServerName", String.Empty)
        If Not String.IsNullOrEmpty(strDefaultPath) Then
            Path = strDefaultPath
        End If
    End Sub

    Public Overrides ReadOnly Property InternalName() As String
        Get
            Return "BISCOM_FAXCOM_FAX"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return My.Resources.CONNECTOR_BISCOM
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

    Public Overrides Function BuildConfiguration(ByVal strPath As String, ByVal strUsername As String, ByVal strPassword As String) As String
        Dim strConfigFileName As String = m_oFaxConfigUtil.CONFIG_BISCOM
        Dim strConfig = m_oFaxConfigUtil.GetConfig(strConfigFileName)
        If Not String.IsNullOrEmpty(strConfig) Then
            ' Only this exact placeholder text is replaced; a template without it is returned
            ' unchanged, and a missing template gives "". Username and password are not used.
            strConfig = strConfig.Replace("<Path>0.0.0.0</Path>", String.Format("<Path>{0}</Path>", strPath))
        End If

        Return strConfig
    End Function

    Public Overrides Sub VerifyClientInstalled()
        Dim strBiscomClientPath As String = GetRegistryValue("HKEY_LOCAL_MACHINE\SOFTWARE\Biscom\FAXCOM Suite for Windows Client\Lan", "BisFMPath", String.Empty)
        Dim strFaxCOMManagerPath As String = GetRegistryValue("HKEY_LOCAL_MACHINE\SOFTWARE\Biscom\FAXCOM Manager", "FaxcomManagerPath", String.Empty)
        ' Both registry values must be present and name existing files. FileInfo.Exists is False
        ' for a directory, and any exception, such as one from an invalid path, also ends in
        ' RequireClientMissingException.
        If String.IsNullOrEmpty(strBiscomClientPath) Or String.IsNullOrEmpty(strFaxCOMManagerPath) Then
            Throw New RequireClientMissingException(My.Resources.ERROR_FAXCOM_CLIENT_MISSING)
        End If
        'check that those path exist
        Try
            Dim oFileinfo1 As System.IO.FileInfo = New System.IO.FileInfo(strBiscomClientPath)
            Dim oFileinfo2 As System.IO.FileInfo = New System.IO.FileInfo(strFaxCOMManagerPath)

            If Not oFileinfo1.Exists Or Not oFileinfo2.Exists Then
                Throw New FileNotFoundException()
            End If
        Catch ex As Exception
            Throw New RequireClientMissingException(My.Resources.ERROR_FAXCOM_CLIENT_MISSING)
        End Try

    End Sub

End Class
End Namespace
