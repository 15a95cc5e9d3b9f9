Imports Galtarix.TAPCommon.TAPLib.Mockup


Namespace TAPCommon.TAPLib
Friend Class CustomPropsUtilTests

    Private propsUtil As New CustomPropsUtil
    Private propsMock As New CustomPropertiesMock
    ''' <summary>
    ''' Declared without a value, so it is Nothing until a test assigns it.
    ''' </summary>
    Private props As ICustomPropertiesNet

    Private Const valueSuffix As String = "Value"
    Private propStrings As String() = New String() {"One", "Two", "Three", "Four", "Five"}


End Class
End Namespace
