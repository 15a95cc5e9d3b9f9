' Wraps the COM Links collection behind ILinksNet and forwards add, lookup, enumeration, the
' read-only flag and removal to _links. Every member except Remove lets the
' ObjectDisposedException from CheckDisposed reach the caller once Dispose has released the
' collection.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
Friend Class LinksAdapter
    Implements ILinksNet, IDisposable

    Private _links As Galtarix.ReleaseLib.Links

    Private _disposed As Boolean

    ''' <summary>
    ''' StackFrame(1) is the frame of the calling member, so the message reads, for example,
    ''' 'LinksAdapter.RemoveAll'.
    ''' </summary>
    Protected Sub CheckDisposed()
        If _disposed Then
            Dim stack As New System.Diagnostics.StackFrame(1, False)
            Dim strText As String = stack.GetMethod().ReflectedType.Name & "." & stack.GetMethod().Name
            Throw New ObjectDisposedException(String.Format("Attempt to access method '{0}' after disposed", strText))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Idempotent through _disposed. Only an explicit Dispose releases the COM collection; the
    ''' False path only logs.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ComDisposer.Release(_links)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal links As Galtarix.ReleaseLib.Links)
        _links = links
    End Sub

    Public Sub Add(ByVal source As String, ByVal sourceType As Galtarix.ReleaseLib.KfxLinkSourceType, ByVal destination As String) Implements ILinksNet.Add

        CheckDisposed()
        _links.Add(source, sourceType, destination)
    End Sub

    Public ReadOnly Property Count() As Integer Implements ILinksNet.Count
        Get
            CheckDisposed()
            Return _links.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the COM ILink itself; it is not wrapped or tracked, so Dispose does not release it.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As Object) As Galtarix.ReleaseLib.ILink Implements ILinksNet.Item
        Get
            CheckDisposed()
            Return _links.Item(key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements ILinksNet.GetEnumerator
        CheckDisposed()
        Return _links.GetEnumerator
    End Function

    ''' <summary>
    ''' Maps IsReadOnly onto the COM ReadOnly property and passes the Integer through unchanged.
    ''' </summary>
    Public Property IsReadOnly() As Integer Implements ILinksNet.IsReadOnly
        Get
            CheckDisposed()
            Return _links.ReadOnly
        End Get
        Set(ByVal Value As Integer)
            CheckDisposed()
            _links.ReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Any exception, including the ObjectDisposedException from CheckDisposed and whatever the COM
    ''' Remove raises, is caught and dropped, so callers cannot tell whether anything was removed.
    ''' </summary>
    Public Sub Remove(ByVal Key As Object) Implements ILinksNet.Remove
        Try
            CheckDisposed()
            _links.Remove(Key)

        Catch ex As Exception
        End Try
    End Sub

    Public Sub RemoveAll() Implements ILinksNet.RemoveAll
        CheckDisposed()
        _links.RemoveAll()
    End Sub
End Class
End Namespace
