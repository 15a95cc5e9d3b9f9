' Keeps an in-memory list of index fields. Callers can count it, enumerate it, look fields up and
' remove them by field name or 1-based position, and add a field only under a name not already
' present. Item and Remove share FindByNameOrIndex, which gives Nothing on a miss so that each can
' raise ArgumentException. RemoveAll empties the list between tests.
Imports System.Runtime.InteropServices

Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' The .NET implementation of the IIndexFields interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class IndexFieldsMock
        Implements IIndexFieldsNet

        ''' <summary>
        ''' Fields stay in insertion order, which sets the 1-based positions used by index keys.
        ''' </summary>
        Private _list As New List(Of ReleaseLib.IIndexField)

#Region "Implementation of the IIndexFields interface"
        Public ReadOnly Property Count() As Integer Implements IIndexFieldsNet.Count

            Get

                Return _list.Count

            End Get

        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements IIndexFieldsNet.GetEnumerator

            ' The enumerator is over the live list, so changing the collection during a For Each
            ' makes the next step throw InvalidOperationException.
            Return _list.GetEnumerator

        End Function

        Public ReadOnly Property Item(ByVal key As Object) As ReleaseLib.IIndexField Implements IIndexFieldsNet.Item

            Get

                Dim foundItem As IIndexField

                foundItem = FindByNameOrIndex(key)

                If foundItem Is Nothing Then

                    Throw New ArgumentException("Key not found in collection", "Key")

                End If

                Return foundItem

            End Get

        End Property

        Public Sub Add(ByVal field As ReleaseLib.IIndexField)

            ' Rejects a name already held. For example, a second "InvoiceNo" field throws
            ' ArgumentException with that name as the parameter name, and Count stays the same.
            If Not (FindByName(field.Name)) Is Nothing Then

                Throw New ArgumentException("Item already in collection.", field.Name)

            End If

            _list.Add(field)

        End Sub

        Public Sub Remove(ByVal key As Object)

            Dim item As IIndexField

            item = FindByNameOrIndex(key)

            If item Is Nothing Then

                Throw New ArgumentException("Key not found in collection", key.ToString)

            End If

            _list.Remove(item)

        End Sub
#End Region

#Region "Private helper methods"

        Private Function FindByName(ByVal name As String) As ReleaseLib.IIndexField

            For Each item As ReleaseLib.IIndexField In _list

                If item.Name = name Then

                    Return item

                End If

            Next

            Return Nothing

        End Function

        Private Function FindByNameOrIndex(ByVal Key As Object) As ReleaseLib.IIndexField

            Dim item As IIndexField = Nothing

            If TypeOf Key Is String Then

                item = FindByName(CStr(Key))

            ElseIf TypeOf Key Is Integer Or _
              TypeOf Key Is Long Or _
              TypeOf Key Is Short Or _
              TypeOf Key Is ULong Or _
              TypeOf Key Is UInteger Or _
              TypeOf Key Is UShort Then

                Dim index As Decimal = CDec(Key)

                ' Comparing as Decimal lets an unsigned key above Integer.MaxValue be treated as a
                ' miss before CInt could overflow.
                If index > Integer.MaxValue Then

                    ' too big to apply to a collection;
                    Return Nothing

                End If

                Dim i As Integer = CInt(Key)
                ' Shifts the 1-based key to a list position. With two fields, key 2 reads
                ' _list(1), while 0 or 3 return Nothing.
                i -= 1
                If (i < 0) Or (i >= _list.Count) Then

                    Return Nothing

                End If

                item = CType(_list(i), IIndexField)

            Else

                ' Other key types, Nothing included, raise a general Exception instead of a miss.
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
