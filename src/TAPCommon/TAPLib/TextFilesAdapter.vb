' Wraps the COM TextFiles collection behind ITextFilesNet and forwards add, copy, count, delete,
' enumeration and removal to _textFiles. Each member first calls CheckDisposed, and Dispose
' releases the COM collection through ComDisposer, so the adapter must not be used after it is
' disposed.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
Friend Class TextFilesAdapter
    Implements ITextFilesNet, IDisposable

    Private _textFiles As Galtarix.ReleaseLib.TextFiles

    Private _disposed As Boolean

    ''' <summary>
    ''' StackFrame(1) gives the calling member, so the message names it, for example
    ''' 'TextFilesAdapter.Copy'.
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
    ''' Repeat calls do nothing because of _disposed. The True path releases the collection, while
    ''' the False path only logs the missed Dispose.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ComDisposer.Release(_textFiles)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal textFiles As Galtarix.ReleaseLib.TextFiles)
        _textFiles = textFiles
    End Sub

    Public Sub Add(ByVal Item As Galtarix.ReleaseLib.TextFile, ByVal Key As String) Implements ITextFilesNet.Add
        CheckDisposed()
        _textFiles.Add(Item, Key)

    End Sub

    ''' <summary>
    ''' An omitted Directory passes an empty string to the COM Copy; this adapter gives that value
    ''' no other meaning.
    ''' </summary>
    Public Sub Copy(Optional ByVal Directory As String = "") Implements ITextFilesNet.Copy
        CheckDisposed()
        _textFiles.Copy(Directory)
    End Sub

    Public ReadOnly Property Count() As Integer Implements ITextFilesNet.Count
        Get
            CheckDisposed()
            Return _textFiles.Count
        End Get
    End Property

    ''' <summary>
    ''' As with Copy, the default empty Directory is forwarded as it is.
    ''' </summary>
    Public Sub Delete(Optional ByVal Directory As String = "") Implements ITextFilesNet.Delete
        CheckDisposed()
        _textFiles.Delete(Directory)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements ITextFilesNet.GetEnumerator
        CheckDisposed()
        Return _textFiles.GetEnumerator()
    End Function

    Public Sub Remove(ByVal Key As Object) Implements ITextFilesNet.Remove
        CheckDisposed()
        _textFiles.Remove(Key)
    End Sub
End Class
End Namespace
