Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup

Friend Class ValuesMock
    Implements IValuesNet

    Private _list As New List(Of IValueNet)

    ''' <summary>
    ''' add the value, perhaps some enforcement can be added
    ''' </summary>
    ''' <param name="sourceName"></param>
    ''' <param name="destination"></param>
    ''' <param name="value"></param>
    ''' <param name="sourceType"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal sourceName As String, ByVal destination As String, ByVal value As String, ByVal sourceType As KfxLinkSourceType)
        ' No duplicate check. With a repeated destination, FindByName returns the first one added.
        _list.Add(New ValueMock(sourceName, destination, value, sourceType))
    End Sub

    Public ReadOnly Property Count() As Integer Implements IValuesNet.Count
        Get
            Return _list.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IValuesNet.GetEnumerator
        Return _list.GetEnumerator
    End Function

    ' this needs to handle name or index
    ' allow index as number, or long, or ulong, or uint, or ushort, or short
    Public Default ReadOnly Property Item(ByVal key) As IValueNet Implements IValuesNet.Item
        Get
            Dim ret As IValueNet = FindByNameOrIndex(key)
            If ret Is Nothing Then
                ' A missing name and an out-of-range index both end here as ArgumentException.
                Throw New ArgumentException("Key not found in collection", "Key")
            End If
            Return ret
        End Get
    End Property

    Public Sub RemoveAll()
        _list.Clear()
    End Sub

#Region "Private Helper"
    Private Function FindByName(ByVal name As String) As IValueNet
        For Each val As IValueNet In _list
            ' Names match on Destination, not SourceName.
            If val.Destination = name Then
                Return val
            End If
        Next
        Return Nothing
    End Function

    ' light on the error detection for things like index out of bound
    Private Function FindByNameOrIndex(ByVal key As Object) As IValueNet
        Dim ret As IValueNet

        If TypeOf key Is String Then
            ret = FindByName(CStr(key))
        ElseIf TypeOf key Is Integer _
        Or TypeOf key Is Long _
        Or TypeOf key Is Short _
        Or TypeOf key Is ULong _
        Or TypeOf key Is UInteger _
        Or TypeOf key Is UShort Then

            ' Widened to Decimal first so one range test covers every accepted integer type.
            Dim index As Decimal = CType(key, Decimal)
            ' sigh max is exclusive for Integer.maxvalue 
            If index > Integer.MaxValue Then
                Return Nothing
            End If
            ' Narrowing cannot overflow, since the check above bounds the value to
            ' Integer.MaxValue.
            Dim intIndex As Integer = CType(key, Integer)
            ' the key is 1 based
            intIndex -= 1
            ' For example, with 3 items, keys 1 to 3 map to indexes 0 to 2, and key 0 or 4 returns
            ' Nothing.
            If intIndex < 0 Or intIndex >= _list.Count Then
                Return Nothing
            End If
            ret = _list.Item(intIndex)
        Else
            ' this is not an elegant way to go out this alley, but this is test support code and it would be a programmer error to do this.
            ' so we just let it crash in a meaningful way
            Throw New Exception("Unexpected type in FindByNameOrIndex")
        End If
        Return ret
    End Function
#End Region
End Class
End Namespace
