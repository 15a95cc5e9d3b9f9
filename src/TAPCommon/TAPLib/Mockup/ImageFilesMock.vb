' Keeps a list of image-file mocks that tests fill through Add; Copy then writes those files to a
' real folder on disk and records where image and non-image files went. Add stores a fresh
' ImageFileMock built from the given one, so later changes to the caller's object do not reach the
' collection. Every stored item is an ImageFileMock, which Copy relies on when it casts. Lookups
' by file name or 1-based position go through FindItem, which returns Nothing on a miss so that
' Item and Remove can throw.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    Friend Class ImageFilesMock
        Implements IImageFilesNet

        Private _list As New List(Of IImageFile)
        ''' <summary>
        ''' Copy sets this to the full destination file path of the last image file copied, for
        ''' example "D:\Out\00000001.tif", not just the folder.
        ''' </summary>
        Private _releasedDirectory As String
        Private _containsNonImageFile As Integer
        Private _nonImageFilesReleasedDirectory As String
        Private _readOnly As Integer
        Private _releasedToDirectory As Integer
        ''' <summary>
        ''' Applies to non-image files only. It chooses between keeping the source file name and
        ''' numbering the copy by its position.
        ''' </summary>
        Private _useOriginalFileName As Boolean

        ''' <summary>
        ''' Adds a copy of the provided IImageFile into the collection, rather than the original object itself.
        ''' </summary>
        Public Sub Add(ByVal Item As Galtarix.ReleaseLib.IImageFile, ByVal Key As String) Implements IImageFilesNet.Add

            ' The key is used only for this check, which compares it with the FileName of files
            ' already held. The key is not stored, so later lookups by name match on FileName.
            If Not (FindItem(Key)) Is Nothing Then

                Throw New ArgumentException("Item already in collection.", Key)

            End If

            Dim ifObj As New ImageFileMock
            ' The item must be an ImageFileMock. Any other IImageFile fails this cast with
            ' InvalidCastException before anything is added.
            Dim ifObjMock As ImageFileMock = CType(Item, ImageFileMock)

            ' Need to make a new copy of the image file, not just add the original instance
            ifObj.Initialize(ifObjMock.FileName, ifObjMock.ImageType, ifObjMock.RawOriginalFileName, ifObjMock.NonImageFileExtension, ifObjMock.DocumentID)

            ' CopiedFileName is not carried over to the stored copy, because Initialize does not
            ' set it.
            _list.Add(ifObj)

        End Sub

        Public ReadOnly Property ContainsNonImageFile() As Integer Implements IImageFilesNet.ContainsNonImageFile

            Get

                Return _containsNonImageFile

            End Get

        End Property

        Public WriteOnly Property ContainsNonImageFileTest() As Integer
            Set(ByVal value As Integer)
                _containsNonImageFile = value
            End Set
        End Property

        Public Sub Copy(Optional ByVal Directory As String = "", _
                        Optional ByVal ImageType As AC_IMAGE_TYPE = AC_IMAGE_TYPE.NONE) Implements IImageFilesNet.Copy

            Dim strSourceFile As String = String.Empty
            Dim strDestinationFile As String = String.Empty
            Dim nFound As Integer = 0
            Dim strDestName As String = String.Empty

            For cur As Integer = 0 To _list.Count - 1

                Dim ifObj As ImageFileMock = CType(_list(cur), ImageFileMock)
                ' A folder that does not exist, including the default empty string, skips the item
                ' without error. Copy with no argument therefore copies nothing and leaves both
                ' released paths unchanged.
                If System.IO.Directory.Exists(Directory) Then

                    strSourceFile = ifObj.FileName

                    'Data file extension is blank meaning it's an image file
                    If ifObj.NonImageFileExtension = String.Empty Then

                        'if the image extension is PDF it will get the 0000X.pdf as image name
                        If (ImageType <> AC_IMAGE_TYPE.GALTARIX_PDF) Then
                            nFound = strSourceFile.LastIndexOf("\")
                            ' Takes the text after the last backslash, so "C:\Scan\00000003.tif"
                            ' gives "00000003.tif". A name with no backslash makes LastIndexOf
                            ' return -1, which keeps the whole string.
                            strDestName = strSourceFile.Substring(nFound + 1, (strSourceFile.Length - nFound - 1))
                        Else
                            ' The document ID in hex, padded to eight digits, e.g. ID 26 gives
                            ' "0000001A.pdf".
                            strDestName = Hex(ifObj.DocumentID).PadLeft(8, "0"c) & ".pdf"
                        End If
                    ElseIf (_useOriginalFileName = True) Then

                        nFound = strSourceFile.LastIndexOf("\")
                        strDestName = strSourceFile.Substring(nFound + 1, (strSourceFile.Length - nFound - 1))

                    Else

                        ' Numbers the copy by its 1-based position in the list. For example, the
                        ' third item with extension "docx" becomes "3.docx".
                        strDestName = (cur + 1).ToString
                        strDestName = strDestName & "." & ifObj.NonImageFileExtension

                    End If

                    strDestinationFile = Directory & "\" & strDestName

                    If (ifObj.NonImageFileExtension = String.Empty) Then
                        ' Each image file overwrites this, so after the loop it names the last
                        ' image file copied.
                        _releasedDirectory = strDestinationFile
                    Else
                        ' Non-image files record only the target folder, not a file name.
                        _nonImageFilesReleasedDirectory = Directory
                    End If

                    ' Overwrite is on, so an existing file of the same name in the target folder
                    ' is replaced. If two items map to the same name, only the later one remains.
                    System.IO.File.Copy(strSourceFile, strDestinationFile, True)
                End If

            Next cur

        End Sub

        Public ReadOnly Property Count() As Integer Implements IImageFilesNet.Count

            Get

                Return _list.Count

            End Get

        End Property

        ''' <summary>
        ''' Does nothing; neither the list nor any file on disk is touched.
        ''' </summary>
        Public Sub Delete(Optional ByVal Directory As String = "") Implements IImageFilesNet.Delete

        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements IImageFilesNet.GetEnumerator

            Return _list.GetEnumerator

        End Function

        Private Function FindItemByName(ByVal fileName As String) As Galtarix.ReleaseLib.IImageFile

            For Each item As IImageFile In _list

                If item.FileName = fileName Then

                    Return item

                End If

            Next

            Return Nothing

        End Function

        Private Function FindItem(ByVal Key As Object) As Galtarix.ReleaseLib.IImageFile

            Dim item As IImageFile = Nothing

            If TypeOf Key Is String Then

                item = FindItemByName(CStr(Key))

            ElseIf TypeOf Key Is Integer Or _
              TypeOf Key Is Long Or _
              TypeOf Key Is Short Or _
              TypeOf Key Is ULong Or _
              TypeOf Key Is UInteger Or _
              TypeOf Key Is UShort Then

                Dim index As Decimal = CDec(Key)

                ' The Decimal comparison turns an unsigned key above Integer.MaxValue into a miss
                ' before CInt could overflow.
                If index > Integer.MaxValue Then

                    ' too big to apply to a collection;
                    Return Nothing

                End If

                Dim i As Integer = CInt(Key)
                ' Index keys are 1-based: key 1 reads _list(0), and a key of 0 or above Count
                ' returns Nothing.
                i -= 1
                If (i < 0) Or (i >= _list.Count) Then

                    Return Nothing

                End If

                item = CType(_list(i), IImageFile)

            Else

                ' Key types not listed above, Nothing included, raise a general Exception rather
                ' than a miss.
                Throw New Exception("Unexpected type in FindItem")

            End If

            Return item

        End Function

        Public ReadOnly Property Item(ByVal key As Object) As Galtarix.ReleaseLib.IImageFile

            Get

                Dim foundItem As IImageFile

                foundItem = FindItem(key)

                If foundItem Is Nothing Then

                    Throw New ArgumentException("Key not found in collection", "Key")

                End If

                Return foundItem

            End Get

        End Property

        Public ReadOnly Property NonImageFilesReleasedDirectory() As String Implements IImageFilesNet.NonImageFilesReleasedDirectory
            Get
                Return _nonImageFilesReleasedDirectory
            End Get
        End Property

        Public WriteOnly Property NonImageFilesReleasedDirectoryTest() As String
            Set(ByVal value As String)
                _nonImageFilesReleasedDirectory = value
            End Set
        End Property

        Public Property IsReadOnly() As Integer Implements IImageFilesNet.IsReadOnly
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Integer)
                _readOnly = value
            End Set
        End Property

        Public ReadOnly Property ReleasedDirectory() As String Implements IImageFilesNet.ReleasedDirectory
            Get
                Return _releasedDirectory
            End Get
        End Property

        Public WriteOnly Property ReleasedDirectoryTest() As String
            Set(ByVal value As String)
                _releasedDirectory = value
            End Set
        End Property

        Public ReadOnly Property ReleasedToDirectory() As Integer Implements IImageFilesNet.ReleasedToDirectory
            Get
                Return _releasedToDirectory
            End Get
        End Property

        Public WriteOnly Property ReleasedToDirectoryTest() As Integer
            Set(ByVal value As Integer)
                _releasedToDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' Only Copy reads this, and only for files with a non-image extension.
        ''' </summary>
        Public Property UseOriginalFileName() As Boolean
            Get
                Return _useOriginalFileName
            End Get
            Set(ByVal value As Boolean)
                _useOriginalFileName = value
            End Set
        End Property

        Public Sub Remove(ByVal Key As Object) Implements IImageFilesNet.Remove

            Dim item As IImageFile

            item = FindItem(Key)

            If item Is Nothing Then

                Throw New ArgumentException("Key not found in collection", Key.ToString)

            End If

            _list.Remove(item)

        End Sub

        Public Sub RemoveAll()

            _list.Clear()

        End Sub

    End Class
End Namespace
