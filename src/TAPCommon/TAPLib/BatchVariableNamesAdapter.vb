Namespace TAPCommon.TAPLib
''' <summary>
''' The host's batch variable names, enumerable as String.
''' </summary>
Friend Class BatchVariableNamesAdapter
    Implements IEnumerable, IDisposable

    Private _names As IEnumerable
    Private _disposed As Boolean

    Public Sub New(ByVal names As Object)
        ' A value that is not enumerable throws InvalidCastException here. Nothing passes and
        ' fails only when GetEnumerator runs.
        _names = CType(names, IEnumerable)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _disposed Then
            ' Released once. ComDisposer leaves a managed array, such as the one
            ' BatchVariableNames returns, untouched.
            ComDisposer.Release(_names)
        End If
        _disposed = True
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        If _disposed Then
            Throw New ObjectDisposedException(Me.GetType().Name)
        End If
        Return _names.GetEnumerator()
    End Function
End Class
End Namespace
