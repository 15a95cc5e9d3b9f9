' Shared string keys for stored settings, help file names and topics, and codes for the cover page
' and delivery mode choices.
Namespace FaxRel.Connector
Friend Class Constants
    Public Const c_strKeyFaxServerName As String = "FAX_SERVER_NAME"
    Public Const c_strKeyConnector As String = "CONNECTOR"
    Public Const c_strKeyPath As String = "PATH"
    Public Const c_strKeyConnectorName As String = "CONNECTOR_NAME"
    Public Const c_strKeyUsername As String = "USER_NAME"
    Public Const c_strKeyPassword As String = "PASSWORD"
    Public Const c_strHelpFileName As String = "KCEC-Fax.chm"
    Public Const c_strHelpIDFaxServerTab As String = "156256"
    Public Const c_strHelpIDSettingsTab As String = "156257"
    Public Const c_strHelpTopicFaxServerTab As String = "Fax_Server_Tab.htm"
    Public Const c_strHelpTopicSettingsTab As String = "Fax_Settings_Tab.htm"

    Public Const c_strHelpFileFaxSettingTab As String = "KCECFax_help\KECFax\KECFax_help\c_faxsettingstab.html"
    Public Const c_strHelpFileFaxServerTab As String = "KCECFax_help\KECFax\KECFax_help\c_faxxerverstab.html"
    Public Const c_strHelpFileDefault As String = "KCECFax_help\KECFax\KECFax_help\c_welcome.html"

    ''' <summary>
    ''' These codes are kept as the strings "0" to "2", so compare them as text, not as numbers.
    ''' </summary>
    Public Const COVER_NEVER As String = "0"
    Public Const COVER_SERVER_DEP As String = "1"
    Public Const COVER_ALWAYS As String = "2"

    ''' <summary>
    ''' Kept as strings in the same way as the cover codes above.
    ''' </summary>
    Public Const DM_FAX As String = "0"
    Public Const DM_SECURE_DOC As String = "1"
    Public Const DM_CERTIFIED_DELIVERY As String = "2"

    ''' <summary>
    ''' Zero-based tab indexes.
    ''' </summary>
    Enum TabPageIndexEnum
        FaxServerTab = 0
        FaxSettingsTab = 1
    End Enum

End Class
End Namespace
