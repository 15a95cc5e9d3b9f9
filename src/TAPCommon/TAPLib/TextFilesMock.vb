' Keeps an ordered, in-memory list of text files behind the text-files collection interface. Add
' rejects a key that already matches a stored file name, then stores a new TextFileMock built from
' the given file's name, type and document ID. Copy writes each stored file into a directory under
' a name built from its document ID. Item, Remove and Add all go through FindByNameOrIndex, which
' accepts a file name or a 1-based position.
Imports System.IO
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib
    Friend Class TextFilesMock
        Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet

        Private _list As New List(Of Galtarix.ReleaseLib.ITextFile)

        Public Sub Add(ByVal Item As Galtarix.ReleaseLib.TextFile, ByVal Key As String) Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.Add
            ' Key is used only for this check and is compared against stored FileName values, not
            ' against earlier keys; a Nothing key throws from the lookup's fallback branch.
            If (Not FindByNameOrIndex(Key) Is Nothing) Then
                Throw New ArgumentException("Item already in collection.", Key)
            End If
            Dim newTextFile As TextFileMock = New TextFileMock()
            Dim itemConcrete As TextFileMock
            ' Item must be a TextFileMock, or CType throws InvalidCastException.
            itemConcrete = CType(Item, TextFileMock)
            ' Because a new instance is stored, later FileNameTest or DocumentID changes on the
            ' caller's object are not seen by the collection.
            newTextFile._Init(itemConcrete.FileName, itemConcrete.FileType, , itemConcrete.DocumentID)
            _list.Add(newTextFile)
        End Sub

        Public Sub Copy(Optional ByVal Directory As String = "") Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.Copy
            Dim filePathSource As String = String.Empty
            Dim filePathTarget As String = String.Empty
            Dim fileNameTarget As String = String.Empty
            For Each textItem As Galtarix.ReleaseLib.TextFile In _list
                Dim textItemConcrete As TextFileMock = CType(textItem, TextFileMock)
                ' An empty or missing directory skips every file without error, so the default
                ' argument of "" copies nothing.
                If (System.IO.Directory.Exists(Directory)) Then
                    filePathSource = textItem.FileName
                    ' A DocumentID of 26 gives Hex "1A", padded to "0000001A", and a source named
                    ' "scan.txt" yields "0000001A.txt".
                    fileNameTarget = PadFileName(Hex(textItemConcrete.DocumentID)) & GetFileExtension(textItem.FileName)
                    filePathTarget = Directory & "\" & fileNameTarget
                    File.Copy(filePathSource, filePathTarget, True)
                End If
            Next
        End Sub

        Public ReadOnly Property Count() As Integer Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.Count
            Get
                Return _list.Count
            End Get
        End Property

        Public Sub Delete(Optional ByVal Directory As String = "") Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.Delete

        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.GetEnumerator
            Return _list.GetEnumerator
        End Function

        Public ReadOnly Property Item(ByVal Key As Object) As Galtarix.ReleaseLib.ITextFile
            Get
                Dim textFile As Galtarix.ReleaseLib.ITextFile = FindByNameOrIndex(Key)
                If (textFile Is Nothing) Then
                    Throw New ArgumentException("Key not found in collection", "Key")
                End If
                Return textFile
            End Get
        End Property

        Public Sub Remove(ByVal Key As Object) Implements Galtarix.TAPCommon.TAPLib.ITextFilesNet.Remove
            Dim textFile As Galtarix.ReleaseLib.ITextFile = FindByNameOrIndex(Key)
            If (textFile Is Nothing) Then
                Throw New ArgumentException("Key not found in collection", "Key")
            End If
            _list.Remove(textFile)
        End Sub

        Private Function GetFileExtension(ByVal fileName As String) As String
            Dim dotIndex As Integer = fileName.LastIndexOf(".")
            ' Needs a dot after the first character, so "notes" and ".cfg" both get Nothing, which
            ' the & in Copy turns into no extension at all.
            If dotIndex > 0 Then
                Return fileName.Substring(dotIndex)
            End If
            Return Nothing
        End Function

        Private Function PadFileName(ByVal fileName As String) As String
            Dim append As String = ""
            ' Runs from the current length up to 7, adding one zero per pass, so the result has at
            ' least eight characters; "FFFFFFFF" from a DocumentID of -1 needs none.
            For nLoop As Integer = fileName.Length To 7
                append = append & "0"
            Next
            Return append & fileName
        End Function

        Private Function FindByName(ByVal Name As String) As Galtarix.ReleaseLib.ITextFile
            For Each textFile As Galtarix.ReleaseLib.ITextFile In _list
                ' Compares the whole stored FileName, path included, and returns the first match.
                If textFile.FileName = Name Then
                    Return textFile
                End If
            Next textFile
            Return Nothing
        End Function

        Private Function FindByNameOrIndex(ByVal Key As Object) As Galtarix.ReleaseLib.ITextFile
            Dim textFile As Object
            If (TypeOf Key Is String) Then
                textFile = FindByName(CType(Key, String))
            ElseIf (TypeOf Key Is Integer Or TypeOf Key Is Long Or TypeOf Key Is Short Or TypeOf Key Is ULong Or TypeOf Key Is UInteger Or TypeOf Key Is UShort) Then
                ' Decimal can hold any of these integer types, so unsigned values above
                ' Integer.MaxValue are turned away here before the Integer conversion.
                Dim check As Decimal = Key
                If (check > &H7FFFFFFF) Then Return Nothing
                Dim index As Integer = Key
                ' Key 1 maps to the first file; 0, or anything above Count, returns Nothing, which
                ' Item and Remove turn into an ArgumentException.
                index -= 1
                If (index < 0 Or index >= _list.Count) Then Return Nothing
                textFile = _list(index)
            Else
                Throw New Exception("Unexpected type in FindByNameOrIndex")
            End If
            Return textFile
        End Function

        ''' <summary>
        ''' Outside the interface; clears the list and, unlike Remove, never throws.
        ''' </summary>
        Public Sub RemoveAll()
            _list.Clear()
        End Sub
    End Class
End Namespace
