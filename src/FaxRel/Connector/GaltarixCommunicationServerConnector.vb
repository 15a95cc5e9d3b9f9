Namespace FaxRel.Connector
''' <summary>
''' Describes one fax connector to the base class: a fixed internal key, a display name from
''' resources, a required path, a supported subject, and a configuration built from a stored
''' template.
''' </summary>
Friend Class GaltarixCommunicationServerConnector
    Inherits BaseFaxConnector

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property InternalName() As String
        Get
            ' A fixed key, separate from the localized text that ToString returns for display.
            Return "GALTARIX_COMMUNICATION_SERVER_FAX"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return My.Resources.CONNECTOR_KCS
    End Function

    Public Overrides ReadOnly Property IsPathRequired() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returning False keeps the To row out of the index field grid.
    ''' </summary>
    Public Overrides ReadOnly Property IsToFieldSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsSubjectFieldSupported() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function BuildConfiguration(ByVal strPath As String, ByVal strUsername As String, ByVal strPassword As String) As String
        Dim strConfig As String = m_oFaxConfigUtil.CONFIG_KCS
        Dim strValue As String = m_oFaxConfigUtil.GetConfig(strConfig)
        If Not String.IsNullOrEmpty(strValue) Then
            ' Only this exact placeholder element is replaced. For example, strPath "C:\Fax"
            ' yields "<Path>C:\Fax</Path>". A null or empty template, or one without the
            ' placeholder, is returned unchanged.
            strValue = strValue.Replace("<Path>0.0.0.0</Path>", String.Format("<Path>{0}</Path>", strPath))
        End If
        Return strValue
    End Function

End Class
End Namespace
