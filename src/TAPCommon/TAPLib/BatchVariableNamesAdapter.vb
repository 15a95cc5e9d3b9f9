Namespace TAPCommon.TAPLib
''' <summary>
''' The host's batch variable names, enumerable as String.
''' </summary>
Friend Class BatchVariableNamesAdapter
    Implements IEnumerable

    Private _names As IEnumerable

    Public Sub New(ByVal names As Object)
        _names = CType(names, IEnumerable)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _names.GetEnumerator()
    End Function
End Class
End Namespace
