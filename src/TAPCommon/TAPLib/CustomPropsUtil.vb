Namespace TAPCommon.TAPLib
    ''' <summary>
    ''' Reads and writes the named custom properties that a release script stores with its setup.
    ''' </summary>
    Friend Class CustomPropsUtil

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns the value of the property with this name, or "" when there is none.
        ''' </summary>
        Public Shared Function ReadCustomProperty(ByVal props As ICustomPropertiesNet, ByVal name As String) As String
            For Each oProperty As Galtarix.ReleaseLib.ICustomProperty In props
                If String.Equals(oProperty.Name, name) Then
                    Return If(oProperty.Value, String.Empty)
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Sets the value of the property with this name, adding the property when it is missing.
        ''' </summary>
        Public Shared Sub WriteCustomProperty(ByVal props As ICustomPropertiesNet, ByVal name As String, ByVal value As String)
            For Each oProperty As Galtarix.ReleaseLib.ICustomProperty In props
                If String.Equals(oProperty.Name, name) Then
                    oProperty.Value = value
                    Return
                End If
            Next
            props.Add(name, value)
        End Sub

    End Class
End Namespace
