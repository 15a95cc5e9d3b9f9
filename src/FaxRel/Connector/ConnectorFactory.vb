' Creates a fresh instance of each connector on every call and finds a connector by its
' InternalName.
Namespace FaxRel.Connector
Friend Class ConnectorFactory
    Public Sub New()

    End Sub

    Public Shared Function GetConnectors() As IList(Of IConnector)
        Dim connectors As List(Of IConnector) = New List(Of IConnector)()

        connectors.Add(New GaltarixCommunicationServerConnector())
        connectors.Add(New RightFaxConnector())
        connectors.Add(New BiscomFAXCOMConnector())

        Return connectors
    End Function

    Public Shared Function GetConnectorByName(ByVal strConnectorName As String) As IConnector
        Dim connectors As List(Of IConnector) = GetConnectors()
        Dim res As IConnector = Nothing
        For Each oConnector In connectors
            ' The match is exact and case-sensitive; the first match is returned, or Nothing if
            ' none matches, and the other new instances are discarded.
            If String.Equals(strConnectorName, oConnector.InternalName) Then
                res = oConnector
                Exit For
            End If
        Next

        Return res
    End Function
End Class
End Namespace
