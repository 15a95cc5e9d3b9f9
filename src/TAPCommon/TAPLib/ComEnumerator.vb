Namespace TAPCommon.TAPLib
''' <summary>
''' Wraps an enumerator over host items and releases it when disposed, if it is a COM object.
''' </summary>
Friend Class ComEnumerator
    Implements IEnumerator, IDisposable

    Private m_oEnumerator As IEnumerator

    Public Sub New(ByVal enumerator As IEnumerator)
        m_oEnumerator = enumerator
    End Sub

    Public ReadOnly Property Current() As Object Implements IEnumerator.Current
        Get
            Return m_oEnumerator.Current
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        Return m_oEnumerator.MoveNext()
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        m_oEnumerator.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ComDisposer.Release(m_oEnumerator)
        m_oEnumerator = Nothing
    End Sub
End Class
End Namespace
