' Forwards Count, Item and enumeration to the COM IndexFields collection held in _indexFields, and
' guards each call with CheckDisposed.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' A read-only view over IndexFields: only Count, Item and enumeration are exposed. The COM
''' collection is released on Dispose.
''' </summary>
Friend Class IndexFieldsAdapter
    Implements IIndexFieldsNet, IDisposable

    Private _indexFields As Galtarix.ReleaseLib.IndexFields

    Private _disposed As Boolean

    ''' <summary>
    ''' StackFrame(1) is the caller of this check, so the exception message names the member that
    ''' was used after disposal.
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
    ''' Repeat calls return at once. Only the True path releases the collection, while the False
    ''' path only logs.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ComDisposer.Release(_indexFields)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    ''' <summary>
    ''' The adapter takes ownership of the passed collection, which Dispose later releases.
    ''' </summary>
    Public Sub New(ByVal indexFields As Galtarix.ReleaseLib.IndexFields)
        Me._indexFields = indexFields
    End Sub

    Public ReadOnly Property Count() As Integer Implements IIndexFieldsNet.Count
        Get
            CheckDisposed()
            Return _indexFields.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the COM IIndexField as it is, without an adapter, so that object is not tracked here
    ''' and Dispose releases only the collection. The key is forwarded untouched.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As Object) As Galtarix.ReleaseLib.IIndexField Implements IIndexFieldsNet.Item
        Get
            CheckDisposed()
            Return _indexFields.Item(key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IIndexFieldsNet.GetEnumerator
        CheckDisposed()
        Return _indexFields.GetEnumerator
    End Function
End Class
End Namespace
