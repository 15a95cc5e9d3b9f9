' Stands in for one release link by holding a source, its source type and a destination, all given
' at construction. Source and SourceType can be changed afterwards, while Destination stays as
' constructed; LinksMock creates these objects and finds them by Destination.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    Friend Class LinkMock
        Implements Galtarix.ReleaseLib.ILink

        Private _destination As String
        Private _source As String
        Private _sourceType As KfxLinkSourceType

        Public Sub New(ByVal source As String, ByVal sourceType As KfxLinkSourceType, ByVal destination As String)
            _source = source
            _sourceType = sourceType
            _destination = destination
        End Sub

        ''' <summary>
        ''' Ignores every argument, leaves the fields as the constructor set them, and returns the
        ''' enum's default value.
        ''' </summary>
        Public Function _Init(ByVal AbsLink As Object, ByVal Source As String, ByVal SourceType As Galtarix.ReleaseLib.KfxLinkSourceType, ByVal Destination As String) As Galtarix.ReleaseLib.KfxReturnValue Implements Galtarix.ReleaseLib.ILink._Init
            Return Nothing
        End Function

        ''' <summary>
        ''' Each read builds a new, unrelated Object, and writes are discarded, so no link handle is
        ''' ever kept.
        ''' </summary>
        Public Property _Link() As Object Implements Galtarix.ReleaseLib.ILink._Link
            Get
                Return New Object
            End Get
            Set(ByVal value As Object)

            End Set
        End Property

        ''' <summary>
        ''' Read-only through the interface, so only the constructor ever sets it.
        ''' </summary>
        Public ReadOnly Property Destination() As String Implements Galtarix.ReleaseLib.ILink.Destination
            Get
                Return _destination
            End Get
        End Property

        Public Property Source() As String Implements Galtarix.ReleaseLib.ILink.Source
            Get
                Return _source
            End Get
            Set(ByVal value As String)
                _source = value
            End Set
        End Property

        Public Property SourceType() As Galtarix.ReleaseLib.KfxLinkSourceType Implements Galtarix.ReleaseLib.ILink.SourceType
            Get
                Return _sourceType
            End Get
            Set(ByVal value As Galtarix.ReleaseLib.KfxLinkSourceType)
                _sourceType = value
            End Set
        End Property
    End Class
End Namespace
