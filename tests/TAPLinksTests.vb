Namespace TAPCommon.TAPControls

Friend Class TAPLinksTests
    Dim _setupDataMock As TAPLib.Mockup.ReleaseSetupDataMock
    Private _missingRequired As Boolean = False
    Private _rowCount As Integer = 10

    ''' <summary>
    ''' Rows built on this take width, spacing and edit length from it.
    ''' </summary>
    Private _testTAPLinks As TAPLinks
    Private _customProperties As TAPLib.ICustomPropertiesNet
End Class
End Namespace
