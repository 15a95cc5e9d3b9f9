' Wraps a single COM Value and exposes its destination, source name, source type and value as
' read-only. IValueNet must carry IDisposable, since Dispose implements IDisposable.Dispose, and
' ValuesAdapter relies on that to dispose each wrapper it creates.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
Friend Class ValueAdapter
    Implements IValueNet

    Private _value As Galtarix.ReleaseLib.Value

    Private _disposed as Boolean

    ''' <summary>
    ''' StackFrame(1) names the calling getter in the message, for example 'ValueAdapter.get_Value'.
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
    ''' Releases the COM Value at most once; after that, every getter throws through CheckDisposed.
    ''' The False path logs instead of releasing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ComDisposer.Release(_value)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    ''' <summary>
    ''' The wrapper owns the passed COM object from this point on.
    ''' </summary>
    Public Sub New(ByVal value As Galtarix.ReleaseLib.Value)
        _value = value
    End Sub

    Public ReadOnly Property Destination() As String Implements IValueNet.Destination
        Get
            CheckDisposed()
            Return _value.Destination
        End Get
    End Property

    Public ReadOnly Property SourceName() As String Implements IValueNet.SourceName
        Get
            CheckDisposed()
            Return _value.SourceName
        End Get
    End Property

    Public ReadOnly Property SourceType() As Galtarix.ReleaseLib.KfxLinkSourceType Implements IValueNet.SourceType
        Get
            CheckDisposed()
            Return _value.SourceType
        End Get
    End Property

    ''' <summary>
    ''' Returns the COM value as a String; no conversion is done here.
    ''' </summary>
    Public ReadOnly Property Value() As String Implements IValueNet.Value
        Get
            CheckDisposed()
            Return _value.Value
        End Get
    End Property
End Class
End Namespace
