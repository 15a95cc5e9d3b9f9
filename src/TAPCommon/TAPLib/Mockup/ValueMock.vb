' Holds one linked value for tests. The constructor stores the source name, destination, value and
' source type, and the IValueNet properties return them unchanged. Dispose only records that it
' has run, since the object holds nothing but strings and an enum.
Imports Galtarix.ReleaseLib
Namespace TAPCommon.TAPLib.Mockup


Friend Class ValueMock
    Implements IValueNet

    ''' <summary>
    ''' No argument is checked, so Nothing is stored as given and returned later by the matching
    ''' property.
    ''' </summary>
    Public Sub New(ByVal sourceName As String, ByVal destination As String, ByVal value As String, ByVal sourceType As KfxLinkSourceType)
        _sourceName = sourceName
        _destination = destination
        _sourceType = sourceType
        _value = value
    End Sub
    Private _sourceName As String
    Private _destination As String
    Private _value As String
    Private _sourceType As KfxLinkSourceType


#Region "IValueNet Members"

    Public ReadOnly Property Destination() As String Implements IValueNet.Destination
        Get
            Return _destination
        End Get
    End Property

    Public ReadOnly Property SourceName() As String Implements IValueNet.SourceName
        Get
            Return _sourceName
        End Get
    End Property

    Public ReadOnly Property SourceType() As KfxLinkSourceType Implements IValueNet.SourceType
        Get
            Return _sourceType
        End Get
    End Property

    Public ReadOnly Property Value() As String Implements IValueNet.Value
        Get
            Return _value
        End Get
    End Property


#End Region


#Region " IDisposable Support "
    ''' <summary>
    ''' Records that Dispose has already run so that later calls find the flag set.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose ' Implement IDisposable.Dispose
        ' Dispose(True) marks the object disposed, and SuppressFinalize tells the runtime not to
        ' finalize it afterward.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class

End Namespace
