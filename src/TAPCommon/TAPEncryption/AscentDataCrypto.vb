Imports System.Security.Cryptography
Imports System.Linq
Imports System.Text
Imports Galtarix.TAPCommon.TAPLib

Namespace TAPCommon.TAPEncryption
''' <summary>
''' Encrypts the credentials that setup stores and decrypts them at release. The key comes from an
''' object id kept in a custom property of the setup data, which the host hands on to release.
''' </summary>
Friend Class AscentDataCrypto

    Private Const cm_strObjectIDProperty As String = "CRYPTO_OBJECT_ID"

    Private m_oProperties As ICustomPropertiesNet
    Private m_strObjectID As String

    ''' <summary>
    ''' Setup: uses the stored object id, or makes a new one that SaveObjectID stores.
    ''' </summary>
    Public Sub New(ByVal setupData As IReleaseSetupDataNet)
        m_oProperties = setupData.ICustomPropertiesNet
        m_strObjectID = CustomPropsUtil.ReadCustomProperty(m_oProperties, cm_strObjectIDProperty)
        If String.IsNullOrEmpty(m_strObjectID) Then
            m_strObjectID = Guid.NewGuid().ToString()
        End If
    End Sub

    ''' <summary>
    ''' Release: uses the object id that setup stored.
    ''' </summary>
    Public Sub New(ByVal releaseData As IReleaseDataNet)
        m_oProperties = releaseData.ICustomPropertiesNet
        m_strObjectID = CustomPropsUtil.ReadCustomProperty(m_oProperties, cm_strObjectIDProperty)
    End Sub

    Public Sub SaveObjectID()
        CustomPropsUtil.WriteCustomProperty(m_oProperties, cm_strObjectIDProperty, m_strObjectID)
    End Sub

    Public Function Encrypt(ByVal text As String) As String
        Using oAes As Aes = CreateAes()
            oAes.GenerateIV()
            Dim arrPlain As Byte() = Encoding.UTF8.GetBytes(If(text, String.Empty))
            Dim arrCipher As Byte() = oAes.CreateEncryptor().TransformFinalBlock(arrPlain, 0, arrPlain.Length)
            Return Convert.ToBase64String(oAes.IV.Concat(arrCipher).ToArray())
        End Using
    End Function

    Public Function Decrypt(ByVal text As String) As String
        Dim arrData As Byte() = Convert.FromBase64String(text)
        Using oAes As Aes = CreateAes()
            oAes.IV = arrData.Take(16).ToArray()
            Dim arrPlain As Byte() = oAes.CreateDecryptor().TransformFinalBlock(arrData, 16, arrData.Length - 16)
            Return Encoding.UTF8.GetString(arrPlain)
        End Using
    End Function

    Private Function CreateAes() As Aes
        Dim oAes As Aes = Aes.Create()
        Using oHash As SHA256 = SHA256.Create()
            oAes.Key = oHash.ComputeHash(Encoding.UTF8.GetBytes(m_strObjectID))
        End Using
        Return oAes
    End Function

End Class
End Namespace
