' Keeps an ordered, in-memory list of LinkMock objects behind the links collection interface. Add
' builds a new LinkMock from its three arguments and appends it. Item and Remove both resolve
' their key through FindByNameOrIndex, which takes either a destination string or a 1-based
' position, and they throw ArgumentException when nothing matches.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    Friend Class LinksMock
        Implements Galtarix.TAPCommon.TAPLib.ILinksNet

        Private _list As New List(Of Galtarix.ReleaseLib.ILink)
        ''' <summary>
        ''' Stored and returned by IsReadOnly only; Add, Remove and RemoveAll never check it.
        ''' </summary>
        Private _readOnly As Integer

        Public Sub Add(ByVal source As String, ByVal sourceType As KfxLinkSourceType, ByVal destination As String) Implements Galtarix.TAPCommon.TAPLib.ILinksNet.Add
            _list.Add(New LinkMock(source, sourceType, destination))
        End Sub

        Public ReadOnly Property Count() As Integer Implements Galtarix.TAPCommon.TAPLib.ILinksNet.Count
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements Galtarix.TAPCommon.TAPLib.ILinksNet.GetEnumerator
            Return _list.GetEnumerator
        End Function

        Public Property IsReadOnly() As Integer Implements Galtarix.TAPCommon.TAPLib.ILinksNet.IsReadOnly
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Integer)
                _readOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Key 1 returns the first link added; key 0, or a key past Count, gets Nothing from the
        ''' lookup and so throws here.
        ''' </summary>
        Public ReadOnly Property Item(ByVal key As Object) As Galtarix.ReleaseLib.ILink Implements Galtarix.TAPCommon.TAPLib.ILinksNet.Item
            Get
                Dim Link As Galtarix.ReleaseLib.ILink = FindByNameOrIndex(key)
                If (Link Is Nothing) Then
                    Throw New ArgumentException("Key not found in collection", "Key")
                End If
                Return Link
            End Get
        End Property

        Public Sub Remove(ByVal Key As Object) Implements Galtarix.TAPCommon.TAPLib.ILinksNet.Remove
            Dim Link As Galtarix.ReleaseLib.ILink = FindByNameOrIndex(Key)
            If (Link Is Nothing) Then
                Throw New ArgumentException("Key not found in collection", "Key")
            End If
            ' Removes the exact instance the lookup returned; LinkMock has no Equals override, so
            ' the match is by reference.
            _list.Remove(Link)
        End Sub

        Public Sub RemoveAll() Implements Galtarix.TAPCommon.TAPLib.ILinksNet.RemoveAll
            _list.Clear()
        End Sub

        ''' <summary>
        ''' Matches on Destination, not Source, and returns the first match, so with duplicate
        ''' destinations the earliest one added wins.
        ''' </summary>
        Private Function FindByName(ByVal Name As String) As Galtarix.ReleaseLib.ILink
            For Each link As Galtarix.ReleaseLib.ILink In _list
                If link.Destination = Name Then
                    Return link
                End If
            Next link
            Return Nothing
        End Function

        Private Function FindByNameOrIndex(ByVal key As Object) As Galtarix.ReleaseLib.ILink
            Dim value As Object
            If (TypeOf key Is String) Then
                value = FindByName(CType(key, String))
            ElseIf (TypeOf key Is Integer Or TypeOf key Is Long Or TypeOf key Is Short Or TypeOf key Is UInt64 Or TypeOf key Is UInteger Or TypeOf key Is UInt16) Then
                ' Converting to Decimal first lets a value above Integer.MaxValue, such as a
                ' UInteger of 3000000000, be turned away before the Integer conversion below.
                Dim check As Decimal = key
                If (check > &H7FFFFFFF) Then
                    Return Nothing
                End If
                Dim index As Integer = key
                ' Keys are 1-based: key 3 becomes index 2, the third link.
                index -= 1
                If (index < 0 Or index >= _list.Count) Then
                    Return Nothing
                End If
                value = _list(index)
            Else
                ' Any other key type lands here, and so does Nothing, because it passes none of
                ' the TypeOf tests.
                Throw New Exception("Unexpected type in FindByNameOrIndex")
            End If
            Return value
        End Function
    End Class
End Namespace
