' Keeps an in-memory list of batch fields. Callers can count it, enumerate it, look fields up and
' remove them by field name or by 1-based position, and add a field only under a name not already
' present. Item and Remove both go through FindByNameOrIndex, which returns Nothing on a miss so
' that each caller raises its own ArgumentException. RemoveAll empties the list so it can be
' reused between tests.
Imports System.Runtime.InteropServices
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib
    ''' <summary>
    ''' The .NET implementation of the IBatchFields interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class BatchFieldsMock
        Implements IBatchFieldsNet

        ''' <summary>
        ''' Fields stay in insertion order, and that order defines the 1-based positions used by
        ''' index keys.
        ''' </summary>
        Private _list As New List(Of ReleaseLib.IBatchField)

#Region "Implementation of the IBatchFields interface"
        Public ReadOnly Property Count() As Integer Implements IBatchFieldsNet.Count

            Get

                Return _list.Count

            End Get

        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements IBatchFieldsNet.GetEnumerator

            ' The enumerator walks the live list, so calling Add, Remove or RemoveAll while a For
            ' Each runs over it makes the next step throw InvalidOperationException.
            Return _list.GetEnumerator

        End Function

        Public ReadOnly Property Item(ByVal key As Object) As ReleaseLib.IBatchField Implements IBatchFieldsNet.Item

            Get

                Dim foundItem As IBatchField

                foundItem = FindByNameOrIndex(key)

                If foundItem Is Nothing Then

                    Throw New ArgumentException("Key not found in collection", "Key")

                End If

                Return foundItem

            End Get

        End Property

        Public Sub Remove(ByVal key As Object)

            Dim item As IBatchField

            item = FindByNameOrIndex(key)

            If item Is Nothing Then

                Throw New ArgumentException("Key not found in collection", key.ToString)

            End If

            _list.Remove(item)

        End Sub

        Public Sub Add(ByVal field As ReleaseLib.IBatchField)

            ' Rejects a name already held. For example, adding a second field called "Amount"
            ' throws and leaves Count unchanged.
            If Not (FindByName(field.Name)) Is Nothing Then

                Throw New ArgumentException("Item already in collection.", field.Name)

            End If

            _list.Add(field)

        End Sub
#End Region

#Region "Private helper methods"

        Private Function FindByName(ByVal name As String) As ReleaseLib.IBatchField

            For Each item As ReleaseLib.IBatchField In _list

                If item.Name = name Then

                    Return item

                End If

            Next

            Return Nothing

        End Function

        Private Function FindByNameOrIndex(ByVal Key As Object) As ReleaseLib.IBatchField

            Dim item As IBatchField = Nothing

            If TypeOf Key Is String Then

                item = FindByName(CStr(Key))

            ElseIf TypeOf Key Is Integer Or _
              TypeOf Key Is Long Or _
              TypeOf Key Is Short Or _
              TypeOf Key Is ULong Or _
              TypeOf Key Is UInteger Or _
              TypeOf Key Is UShort Then

                ' Comparing as Decimal turns a ULong or UInteger above Integer.MaxValue, such as
                ' 3000000000, into a miss before CInt could overflow on it.
                Dim index As Decimal = CDec(Key)

                If index > Integer.MaxValue Then

                    ' too big to apply to a collection;
                    Return Nothing

                End If

                Dim i As Integer = CInt(Key)
                ' Keys are 1-based. With three fields, key 1 reads _list(0) and key 3 reads
                ' _list(2), while 0 or 4 fall outside the list and return Nothing.
                i -= 1
                If (i < 0) Or (i >= _list.Count) Then

                    Return Nothing

                End If

                item = CType(_list(i), IBatchField)

            Else

                ' Any other key type, Nothing and types such as Byte or Double included, raises a
                ' general Exception rather than a miss.
                Throw New Exception("Unexpected type in FindByNameOrIndex")

            End If

            Return item

        End Function
#End Region

#Region "Testing assistance methods"

        Public Sub RemoveAll()

            _list.Clear()

        End Sub

#End Region

    End Class
End Namespace
