Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' Wraps the host's batch field collection, in the pattern of IndexFieldsAdapter.
''' </summary>
Friend Class BatchFieldsAdapter
    Implements IBatchFieldsNet, IDisposable

    ''' <summary>
    ''' The host's collection, owned by this adapter and released through ComDisposer on the first
    ''' Dispose.
    ''' </summary>
    Private _batchFields As Galtarix.ReleaseLib.BatchFields
    Private _disposed As Boolean

    ''' <summary>
    ''' Every member calls this first, so use after Dispose throws ObjectDisposedException instead
    ''' of reaching a released COM object.
    ''' </summary>
    Protected Sub CheckDisposed()
        If _disposed Then
            Throw New ObjectDisposedException(Me.GetType().Name)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The guard releases the collection once; later Dispose calls only set the flag again.
        If Not _disposed Then
            ComDisposer.Release(_batchFields)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal batchFields As Galtarix.ReleaseLib.BatchFields)
        Me._batchFields = batchFields
    End Sub

    Public ReadOnly Property Count() As Integer Implements IBatchFieldsNet.Count
        Get
            CheckDisposed()
            Return _batchFields.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As Object) As Galtarix.ReleaseLib.IBatchField Implements IBatchFieldsNet.Item
        Get
            CheckDisposed()
            ' The key goes to the host unchanged, and the host's field object is returned as it
            ' is, without a wrapper.
            Return _batchFields.Item(key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IBatchFieldsNet.GetEnumerator
        CheckDisposed()
        ' The enumerator comes straight from the host collection, not wrapped in ComEnumerator.
        Return _batchFields.GetEnumerator
    End Function
End Class
End Namespace
