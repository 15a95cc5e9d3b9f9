Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' Adapter for communicating with the RL COM object CustomProperties.
''' </summary>
Friend Class CustomPropertiesAdapter
    Implements ICustomPropertiesNet, IDisposable

    ''' <summary>
    ''' The collection this wrapper owns. It is released in Dispose, so every member checks the
    ''' disposed flag before using it.
    ''' </summary>
    Private _properties As Galtarix.ReleaseLib.CustomProperties

    Private _disposed as Boolean

    ''' <summary>
    ''' Throws ObjectDisposedException once Dispose has run. Frame 1 is the member that called this
    ''' check, so the message names it; for the Count getter that is
    ''' CustomPropertiesAdapter.get_Count.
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
    ''' Only the first call has any effect. _disposed is set on both branches, so later calls return
    ''' at once.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ' After ReleaseComObject, any call through _properties would fail. That is why every
            ' member calls CheckDisposed first.
            ComDisposer.Release(_properties)
        Else
            ' With bDisposing False the COM object is not touched, and the missed Dispose is only
            ' logged with the type name.
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal properties As Galtarix.ReleaseLib.CustomProperties)
        _properties = properties
    End Sub
    ''' <summary>Adds one property to the collection.</summary>
    ''' <param name="Name">A property name.</param>
    ''' <param name="Value">A property value.</param>
    Public Sub Add(ByVal name As String, ByVal value As String) Implements ICustomPropertiesNet.Add
        CheckDisposed()
        _properties.Add(name, value)
    End Sub
    ''' <summary>The number of properties in the collection.</summary>
    ''' <returns>Returns a integer count of properties.</returns>
    Public ReadOnly Property Count() As Integer Implements ICustomPropertiesNet.Count
        Get
            CheckDisposed()
            Return _properties.Count
        End Get
    End Property
    ''' <summary>Allows you to walk through the list of properties within the collection.</summary>
    ''' <returns>Returns IEnumerator object.
    ''' A For Each...Next statement calls this method automatically.</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements ICustomPropertiesNet.GetEnumerator
        CheckDisposed()
        Return _properties.GetEnumerator
    End Function
    ''' <summary>Returns or sets whether the collection content can be changed.</summary>
    ''' <param name="value">Set to 0 (false) if the collection can be changed, or 1 (True) if it is read-only.</param>
    ''' <returns>Returns an integer value that indicates whether the collection is read-only:
    ''' 0 - no,
    ''' 1 - yes.</returns>
    Public Property [ReadOnly]() As Integer
        Get
            CheckDisposed()
            Return _properties.ReadOnly
        End Get
        Set(ByVal value As Integer)
            CheckDisposed()
            _properties.ReadOnly = value
        End Set
    End Property
    ''' <summary>Removes one custom property from the collection.</summary>
    ''' <param name="key">Either numeric index of the property or the property name.</param>
    Public Sub Remove(ByVal key As Object) Implements ICustomPropertiesNet.Remove
        CheckDisposed()
        _properties.Remove(key)
    End Sub
    ''' <summary>Deletes all properties from the collection.</summary>
    Public Sub RemoveAll() Implements ICustomPropertiesNet.RemoveAll
        CheckDisposed()
        _properties.RemoveAll()
    End Sub
End Class
End Namespace
