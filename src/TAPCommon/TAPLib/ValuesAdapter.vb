' Wraps the COM Values collection and hands out each element as a ValueAdapter. GetEnumerator
' builds its list through Item, so wrappers reached by enumeration are tracked the same way as
' those fetched directly, and all of them end when this adapter is disposed.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' Wraps the Values COM collection: Count, Item and enumeration.
''' </summary>
Friend Class ValuesAdapter
    Implements IValuesNet, IDisposable

    Private _values As Galtarix.ReleaseLib.Values
    ''' <summary>
    ''' Created lazily on the first Item call; it stays Nothing if Item is never used.
    ''' </summary>
    Private m_oArrValues As ArrayList

    Private _disposed as Boolean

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
    ''' Wrappers are disposed before the collection is released, and the list is cleared afterwards
    ''' so it holds no disposed wrappers.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            If Me.m_oArrValues IsNot Nothing Then
                For Each obj As IValueNet In Me.m_oArrValues
                    obj.Dispose()
                Next
                Me.m_oArrValues.Clear()
            End If
            ComDisposer.Release(_values)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal values As Galtarix.ReleaseLib.Values)
        _values = values
        m_oArrValues = Nothing
    End Sub

    Public ReadOnly Property Count() As Integer Implements IValuesNet.Count
        Get
            CheckDisposed()
            Return _values.Count
        End Get
    End Property

    ''' <summary>
    ''' Each value handed out is kept, so disposing this adapter disposes every wrapper it
    ''' handed out.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As Object) As IValueNet Implements IValuesNet.Item
        Get
            CheckDisposed()
            If m_oArrValues Is Nothing Then
                m_oArrValues = New ArrayList()
            End If
            ' There is no lookup of existing wrappers: asking twice for the same key makes two
            ' wrappers, and both stay in the list until Dispose.
            Dim oValue As New ValueAdapter(_values.Item(key))
            m_oArrValues.Add(oValue)
            Return oValue
        End Get
    End Property

    ''' <summary>
    ''' Builds a snapshot by fetching positions 1 to Count through Item. With Count 3, the list gets
    ''' Item(1), Item(2) and Item(3); with Count 0, it is empty. Enumerating again wraps every
    ''' element again.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IValuesNet.GetEnumerator
        CheckDisposed()
        Dim oValues As New List(Of IValueNet)
        For i As Integer = 1 To Count
            oValues.Add(Item(i))
        Next
        Return oValues.GetEnumerator()
    End Function
End Class
End Namespace
