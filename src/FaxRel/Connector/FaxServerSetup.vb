' Holds the fax server credentials, path and internal connector name, and moves them between its
' properties and the release setup data. LoadSetupData prefers custom properties, falls back to
' the setup data's own UserName and Password, and then decrypts them. SaveSetupData encrypts the
' credentials into the setup data and writes PATH and CONNECTOR as custom properties. Verify
' inspects the form's text boxes directly and throws a specific exception for the first empty
' required field.
Imports Galtarix.TAPCommon.TAPEncryption
Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
Friend Class FaxServerSetup
    Private m_frmSetup As SetupForm
    Private m_oSetupDataNet As IReleaseSetupDataNet
    Private m_strFaxServerName As String
    Private m_strUsername As String
    ''' <summary>
    ''' Starts as an empty string, while the other string fields start as Nothing until loaded or
    ''' set.
    ''' </summary>
    Private m_strPassword As String = String.Empty
    Private m_strPath As String
    Private m_oConnector As IConnector
    Private m_strInternalConnectorName As String

    Public Sub New(ByVal setupForm As SetupForm, ByVal setupDataNet As IReleaseSetupDataNet)
        m_frmSetup = setupForm
        m_oSetupDataNet = setupDataNet
    End Sub

    ''' <summary>
    ''' Filled only by LoadSetupData from FAX_SERVER_NAME; SaveSetupData never writes it back.
    ''' </summary>
    Public ReadOnly Property FaxServerName() As String
        Get
            Return m_strFaxServerName
        End Get
    End Property

    Public Property Connector() As IConnector
        Get
            Return m_oConnector
        End Get
        Set(ByVal value As IConnector)
            m_oConnector = value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return m_strUsername
        End Get
        Set(ByVal value As String)
            m_strUsername = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_strPassword
        End Get
        Set(ByVal value As String)
            m_strPassword = value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return m_strPath
        End Get
        Set(ByVal value As String)
            m_strPath = value
        End Set
    End Property

    Public Property InternalConnectorName() As String
        Get
            Return m_strInternalConnectorName
        End Get
        Set(ByVal value As String)
            m_strInternalConnectorName = value
        End Set
    End Property

    Public Sub SaveSetupData()

        Dim oCrypto As New AscentDataCrypto(m_oSetupDataNet)

        m_oSetupDataNet.UserName = oCrypto.Encrypt(Username)

        ' An empty password leaves the stored one unchanged, so clearing the password cannot erase
        ' it. The username, by contrast, is overwritten every time, even with an empty value.
        If String.IsNullOrEmpty(Password) = False Then
            m_oSetupDataNet.Password = oCrypto.Encrypt(Password)
        End If

        ' Called after both Encrypt calls; keep any new Encrypt call above it to preserve this
        ' order.
        oCrypto.SaveObjectID()

        ' Only the credentials are encrypted; PATH and CONNECTOR are written as given.
        CustomPropsUtil.WriteCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "PATH", Path)
        CustomPropsUtil.WriteCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "CONNECTOR", m_strInternalConnectorName)

    End Sub

    Public Sub LoadSetupData()

        Dim oCrypto As New AscentDataCrypto(m_oSetupDataNet)

        ' SaveSetupData never writes FAX_SERVER_NAME, USER_NAME or PASSWORD as custom properties,
        ' so these values come only from data that already exists.
        m_strFaxServerName = CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "FAX_SERVER_NAME")
        Username = CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "USER_NAME")
        Password = CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "PASSWORD")

        ' Falls back to the setup data fields that SaveSetupData fills with encrypted values.
        If String.IsNullOrEmpty(Username) = True Then
            Username = m_oSetupDataNet.UserName
        End If

        If String.IsNullOrEmpty(Password) = True Then
            Password = m_oSetupDataNet.Password
        End If

        ' Both sources go through the same Decrypt, so a custom-property value must already be
        ' encrypted. When both sources are empty, the result is String.Empty and Decrypt is not
        ' called.
        If String.IsNullOrEmpty(Username) = True Then
            Username = String.Empty
        Else
            Username = oCrypto.Decrypt(Username)
        End If

        If String.IsNullOrEmpty(Password) = True Then
            Password = String.Empty
        Else
            Password = oCrypto.Decrypt(Password)
        End If

        m_strPath = CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "PATH")

        m_strInternalConnectorName = CustomPropsUtil.ReadCustomProperty(m_oSetupDataNet.ICustomPropertiesNet, "CONNECTOR")

    End Sub

    ''' <summary>
    ''' Checks the form controls, not the properties. Path is checked first, so when both fields are
    ''' empty only InvalidPathException is thrown.
    ''' </summary>
    Public Sub Verify()
        If String.IsNullOrEmpty(m_frmSetup.txtPath.Text) Then
            Dim strLbl As String = m_frmSetup.lblPath.Text
            ' Only the label is cleaned here, before formatting. In the username branch the whole
            ' formatted message is cleaned, so any & or : in that resource text is stripped as
            ' well.
            RemoveMnemonicAndUnderscore(strLbl)
            Dim strMessage As String = String.Format(My.Resources.ERROR_INVALID_PATH, strLbl)

            Throw New InvalidPathException(strMessage)
        End If

        If String.IsNullOrEmpty(m_frmSetup.txtUsername.Text) Then
            Dim strMessage As String = String.Format(My.Resources.ERROR_EMPTY_FIELD, m_frmSetup.lblUsername.Text)

            RemoveMnemonicAndUnderscore(strMessage)

            Throw New InvalidUsernameException(strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Removes every &amp; and : character; for example, "&amp;Path:" becomes "Path". A null or
    ''' empty string is left as is.
    ''' </summary>
    Private Sub RemoveMnemonicAndUnderscore(ByRef strStringToRemove As String)

        If String.IsNullOrEmpty(strStringToRemove) = False Then
            strStringToRemove = strStringToRemove.Replace("&", String.Empty)
            strStringToRemove = strStringToRemove.Replace(":", String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Marked obsolete as an error, so any code that references it fails to compile; the connector
    ''' is set through the Connector property instead.
    ''' </summary>
    <Obsolete("Do not use", True)>
    Public Sub OnFaxServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim oCmb As ComboBox = CType(sender, ComboBox)
        m_oConnector = CType(oCmb.SelectedItem, IConnector)
    End Sub

End Class
End Namespace
