Imports Galtarix.TAPCommon.TAPLib.Mockup


Namespace TAPCommon.TAPLib
Public Class CustomPropsUtilTests

    Private propsUtil As New CustomPropsUtil
    Private propsMock As New CustomPropertiesMock
    ''' <summary>
    ''' Declared without a value, so it is Nothing until a test assigns it.
    ''' </summary>
    Private props As ICustomPropertiesNet

    Private Const valueSuffix As String = "Value"
    ''' <summary>
    ''' Seed names; the constructor stores each as name plus valueSuffix, so "Three" reads back as
    ''' "ThreeValue".
    ''' </summary>
    Private propStrings As String() = New String() {"One", "Two", "Three", "Four", "Five"}

    ''' <summary>
    ''' Runs for each test instance, so every test starts from the same five seeded properties.
    ''' </summary>
    Public Sub New()
        For Each name As String In propStrings
            propsMock.Add(name, name & valueSuffix)
        Next
        ' Reads and writes through the interface land in the mock filled above.
        props = propsMock
    End Sub

    <Fact>
    Public Sub ReadFindsTheValueByNameAndGivesEmptyForAMissingName()
        Assert.Equal("ThreeValue", CustomPropsUtil.ReadCustomProperty(props, "Three"))
        ' A name never added reads back as an empty string, not an error.
        Assert.Equal("", CustomPropsUtil.ReadCustomProperty(props, "Six"))
    End Sub

    <Fact>
    Public Sub WriteReplacesAnExistingValueAndAddsAMissingOne()
        CustomPropsUtil.WriteCustomProperty(props, "Two", "Changed")
        CustomPropsUtil.WriteCustomProperty(props, "Six", "Added")
        Assert.Equal("Changed", CustomPropsUtil.ReadCustomProperty(props, "Two"))
        Assert.Equal("Added", CustomPropsUtil.ReadCustomProperty(props, "Six"))
        ' Five seeded plus the new "Six" gives six; replacing "Two" must not add an entry.
        Assert.Equal(propStrings.Length + 1, props.Count)
    End Sub

End Class
End Namespace
