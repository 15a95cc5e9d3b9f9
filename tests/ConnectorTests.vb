Namespace FaxRel.Connector
Public Class ConnectorTests

    <Fact>
    Public Sub EachConnectorPutsThePathIntoItsOwnTemplate()
        ' Puts the host's registry values in place before the factory is asked for connectors.
        CaptureHost.CaptureHost.SetRegistryValues()
        For Each oConnector As IConnector In ConnectorFactory.GetConnectors()
            Dim strConfig As String = oConnector.BuildConfiguration("/srv/fax", "user", "secret")
            ' Every connector must place the given path and its own ToString text in its
            ' configuration, so this check depends on ToString naming the server kind.
            Assert.Contains("<Path>/srv/fax</Path>", strConfig)
            Assert.Contains("<ServerKind>" & oConnector.ToString() & "</ServerKind>", strConfig)
        Next
    End Sub

    <Fact>
    Public Sub TheConnectorsAreMadeWithoutThePlugInsRegistryKey()
        CaptureHost.CaptureHost.SetRegistryValues()
        ' The registry is shared across the whole machine, so the Finally block rewrites the
        ' values for the tests that run after this one.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Galtarix Image Products\Release Scripts\KCEC Fax")
        Try
            ' Three connectors still come back without the key, the same three the setup dialog
            ' lists.
            Assert.Equal(3, ConnectorFactory.GetConnectors().Count)
        Finally
            CaptureHost.CaptureHost.SetRegistryValues()
        End Try
    End Sub

End Class
End Namespace
