Imports Galtarix.TAPCommon.TAPEncryption
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPEncryption
''' <summary>
''' Round-trips a value between the two adapters: it is encrypted and stored through the setup-side
''' adapter, then read back and decrypted through the release-side adapter on a fresh load of the
''' same file.
''' </summary>
Public Class AscentDataCryptoTests

    <Fact>
    Public Sub WhatSetupEncryptsReleaseDecrypts()
        Dim strFile As String = TestHost.CopySample()
        Dim strSecret As String
        Using oSetup As New ReleaseSetupDataAdapter(New BatchClassData(strFile))
            Dim oCrypto As New AscentDataCrypto(oSetup)
            strSecret = oCrypto.Encrypt("fax-user")
            ' The crypto object's ID and the encrypted user name are both stored before Apply. The
            ' release side builds its own crypto object, so decryption there can only use what was
            ' saved here.
            oCrypto.SaveObjectID()
            oSetup.UserName = strSecret
            oSetup.Apply()
        End Using
        ' This proves that encryption changed the text, so the equality below shows a real round
        ' trip.
        Assert.NotEqual("fax-user", strSecret)
        Using oRelease As New ReleaseDataAdapter(New BatchClassData(strFile, TestHost.SampleDocument))
            Assert.Equal("fax-user", New AscentDataCrypto(oRelease).Decrypt(oRelease.UserName))
        End Using
    End Sub

End Class
End Namespace
