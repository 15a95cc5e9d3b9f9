' Holds name/value custom properties in a working list and in a second, stored list used as a
' snapshot. Callers add to the working list, look properties up by name or 1-based position,
' remove them and enumerate them. Apply replaces the snapshot with the working list's current
' contents, and Load replaces the working list with the snapshot. A test can therefore call Apply,
' change the working list, then call Load to go back. Both lists share the same property objects,
' so a Value changed after Apply also shows in the snapshot; Load only undoes additions and
' removals.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' The .NET implementation of the ICustomProperties interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class CustomPropertiesMock
        Implements ICustomPropertiesNet

        Private _list As New List(Of ICustomProperty)
        ''' <summary>
        ''' Only Apply writes this list and only Load reads it. It starts empty, so calling Load
        ''' before any Apply empties the working list.
        ''' </summary>
        Private _storedList As New List(Of ICustomProperty)

        ''' <summary>
        ''' Stored and returned exactly as set; Add, Remove and RemoveAll do not consult it.
        ''' </summary>
        Private _readOnly As Integer

        Public Sub Add(ByVal Name As String, ByVal Value As String) Implements ICustomPropertiesNet.Add

            If Not (FindByName(Name) Is Nothing) Then

                Throw New ArgumentException("Item already in collection.", Name)

            End If

            ' Each property object is built here from the name and value, so callers never hand in
            ' property objects of their own.
            Dim prop As ICustomProperty = New CustomPropertyMock

            prop._Init(Nothing, Nothing, Name, Value)

            _list.Add(prop)

        End Sub

        Public ReadOnly Property Count() As Integer Implements ICustomPropertiesNet.Count

            Get

                Return _list.Count

            End Get

        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements ICustomPropertiesNet.GetEnumerator

            Return _list.GetEnumerator

        End Function

        Public ReadOnly Property Item(ByVal Key As Object) As ICustomProperty

            Get

                Dim foundItem As ICustomProperty

                foundItem = FindByNameOrIndex(Key)

                If foundItem Is Nothing Then

                    Throw New ArgumentException("Key not found in collection", "Key")

                End If

                Return foundItem

            End Get

        End Property


        Public Property [ReadOnly]() As Integer

            Get

                Return _readOnly

            End Get
            Set(ByVal value As Integer)

                _readOnly = value

            End Set

        End Property

        Public Sub Remove(ByVal Key As Object) Implements ICustomPropertiesNet.Remove

            Dim item As ICustomProperty

            item = FindByNameOrIndex(Key)

            If item Is Nothing Then

                Throw New ArgumentException("Key not found in collection", Key.ToString)

            End If

            _list.Remove(item)

        End Sub

        Public Sub RemoveAll() Implements ICustomPropertiesNet.RemoveAll

            _list.Clear()

        End Sub

        Private Function FindByName(ByVal name As String) As ICustomProperty

            For Each item As ICustomProperty In _list

                If item.Name = name Then

                    Return item

                End If

            Next

            Return Nothing

        End Function

        Private Function FindByNameOrIndex(ByVal Key As Object) As ICustomProperty

            Dim item As ICustomProperty = Nothing

            If TypeOf Key Is String Then

                item = FindByName(CStr(Key))

            ElseIf TypeOf Key Is Integer Or _
              TypeOf Key Is Long Or _
              TypeOf Key Is Short Or _
              TypeOf Key Is ULong Or _
              TypeOf Key Is UInteger Or _
              TypeOf Key Is UShort Then

                ' The Decimal comparison turns an unsigned key above Integer.MaxValue into a miss
                ' before CInt is reached.
                Dim index As Decimal = CDec(Key)

                If index > Integer.MaxValue Then

                    ' too big to apply to a collection;
                    Return Nothing

                End If

                Dim i As Integer = CInt(Key)
                ' Converts the 1-based key to a list position. With two properties, key 2 reads
                ' _list(1) and key 3 returns Nothing.
                i -= 1
                If (i < 0) Or (i >= _list.Count) Then

                    Return Nothing

                End If

                item = CType(_list(i), ICustomProperty)

            Else

                ' Keys of any other type, Nothing included, raise a general Exception instead of a
                ' miss, so Item and Remove never reach their ArgumentException for them.
                Throw New Exception("Unexpected type in FindByNameOrIndex")

            End If

            Return item

        End Function

        ''' <summary>
        ''' Copies the items in the main _list to the stored list.
        ''' </summary>
        Public Sub Apply()

            ' Clearing first makes the snapshot an exact copy of the working list rather than a
            ' build-up of earlier Apply calls.
            _storedList.Clear()
            For Each listItem As ICustomProperty In _list
                _storedList.Add(listItem)
            Next

        End Sub

        ''' <summary>
        ''' Set the main list _list to contain the items in the stored list.
        ''' </summary>
        Public Sub Load()

            ' The working list gets the snapshot's own objects back, not new copies.
            _list.Clear()
            For Each listItem As ICustomProperty In _storedList
                _list.Add(listItem)
            Next

        End Sub

    End Class

    ''' <summary>
    ''' The .NET implementation of the ICustomProperty interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class CustomPropertyMock
        Implements ICustomProperty

        Private _name As String
        Private _value As String
        ''' <summary>
        ''' Backs _Property; nothing else in the class reads or writes it.
        ''' </summary>
        Private _propertyMember As Integer


        ''' <summary>
        ''' pProperty and pRelSetup are ignored. Only the name and value are kept, and the result is
        ''' always KFX_REL_SUCCESS.
        ''' </summary>
        Public Function _Init(ByVal pProperty As Object, ByVal pRelSetup As Object, ByVal Name As String, ByVal Value As String) As KfxReturnValue Implements ICustomProperty._Init

            _name = Name
            _value = Value
            Return KfxReturnValue.KFX_REL_SUCCESS

        End Function

        Public Property _Property() As Integer Implements ICustomProperty._Property
            Get
                Return _propertyMember
            End Get
            Set(ByVal Value As Integer)
                _propertyMember = Value
            End Set
        End Property


        Public ReadOnly Property Name() As String Implements ICustomProperty.Name

            Get

                Return _name

            End Get

        End Property


        Public Property Value() As String Implements ICustomProperty.Value

            Get

                Return _value

            End Get
            Set(ByVal value As String)

                _value = value

            End Set

        End Property


    End Class
End Namespace
