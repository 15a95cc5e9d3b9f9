' Stands in for per-document release data, holding every value in a private field that callers
' fill in before the code under test reads it. Most interface properties are read-only, and each
' has a write-only twin ending in Test that sets the same field; RepositoryDocumentID and
' DocumentCustomStorageString are the ones that can be both read and written directly. The
' image-file and custom-property collections stay the mock's own instances and are refilled by
' their Test setters, whereas text files and values take the caller's object as is.
' CopyGaltarixPDFFileToPath is the only member that touches the disk, and the context, messaging
' and logging calls do nothing.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    Friend Class ReleaseDataMock
        Implements IReleaseDataNet

        Public ReadOnly Property BatchClassDescription() As String Implements IReleaseDataNet.BatchClassDescription
            Get
                Return _batchClassDescription
            End Get
        End Property

        ''' <summary>
        ''' This and the other Test setters are outside IReleaseDataNet, so they are reachable only
        ''' through a ReleaseDataMock reference.
        ''' </summary>
        Public WriteOnly Property BatchClassDescriptionTest() As String
            Set(ByVal value As String)
                _batchClassDescription = value
            End Set
        End Property

        Public ReadOnly Property BatchClassID() As Integer Implements IReleaseDataNet.BatchClassID
            Get
                Return _batchClassID
            End Get
        End Property

        Public WriteOnly Property BatchClassIDTest() As Integer
            Set(ByVal value As Integer)
                _batchClassID = value
            End Set
        End Property

        Public ReadOnly Property BatchClassName() As String Implements IReleaseDataNet.BatchClassName
            Get
                Return _batchClassName
            End Get
        End Property

        Public WriteOnly Property BatchClassNameTest() As String
            Set(ByVal value As String)
                _batchClassName = value
            End Set
        End Property

        Public ReadOnly Property BatchDescription() As String Implements IReleaseDataNet.BatchDescription
            Get
                Return _batchDescription
            End Get
        End Property

        Public WriteOnly Property BatchDescriptionTest() As String
            Set(ByVal value As String)
                _batchDescription = value
            End Set
        End Property

        Public ReadOnly Property BatchName() As String Implements IReleaseDataNet.BatchName
            Get
                Return _batchName
            End Get
        End Property

        Public WriteOnly Property BatchNameTest() As String
            Set(ByVal value As String)
                _batchName = value
            End Set
        End Property

        Public ReadOnly Property ConnectString() As String Implements IReleaseDataNet.ConnectString
            Get
                Return _connectString
            End Get
        End Property

        Public WriteOnly Property ConnectStringTest() As String
            Set(ByVal value As String)
                _connectString = value
            End Set
        End Property

        ''' <summary>
        ''' Only ContextIDTest changes this; SetContext leaves it as it was.
        ''' </summary>
        Public ReadOnly Property ContextID() As Integer Implements IReleaseDataNet.ContextID
            Get
                Return _contextID
            End Get
        End Property

        Public WriteOnly Property ContextIDTest() As Integer
            Set(ByVal value As Integer)
                _contextID = value
            End Set
        End Property

        ''' <summary>
        ''' Left-pads with zeros to eight characters: the loop runs from the current length up to 7,
        ''' adding one zero per pass, so "FF" (length 2) gets six zeros and becomes "000000FF".
        ''' Input of eight or more characters comes back unchanged, and a Nothing input throws on
        ''' reading Length.
        ''' </summary>
        Public Function PadFileName(ByVal fileName As String) As String
            Dim append As String = ""
            For nLoop As Integer = fileName.Length To 7
                append = append & "0"
            Next
            Return append & fileName
        End Function

        ''' <summary>
        ''' Write-only and outside the interface. When True, CopyGaltarixPDFFileToPath copies nothing.
        ''' </summary>
        Public WriteOnly Property SkipPDFQueue() As Boolean
            Set(ByVal value As Boolean)
                _skipPDFQueue = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts the call and does nothing; no file is copied.
        ''' </summary>
        Public Sub CopyGaltarixPDFFile() Implements IReleaseDataNet.CopyGaltarixPDFFile

        End Sub

        Public Sub CopyGaltarixPDFFileToPath(ByVal pathName As String) Implements IReleaseDataNet.CopyGaltarixPDFFileToPath
            If Not _skipPDFQueue Then
                ' Both names stay empty if no image file is enumerated or the directory does not
                ' exist.
                Dim filePathTarget As String = String.Empty
                Dim filenameTarget As String = String.Empty
                ' The cast holds because IImageFilesNet returns the _imageFilesMock field, which
                ' is created as an ImageFilesMock and never replaced.
                Dim imageFiles As ImageFilesMock = CType(IImageFilesNet, ImageFilesMock)
                ' With no image files the loop body never runs and nothing is copied, even when
                ' the directory exists.
                For Each imageFile As ImageFileMock In imageFiles
                    ' A missing directory skips the file without raising an error, and an empty
                    ' path counts as missing.
                    If System.IO.Directory.Exists(pathName) Then
                        ' The name depends only on UniqueDocumentID, not on the image file: an ID
                        ' of 255 gives Hex "FF" and the target "000000FF.pdf", while -1 gives
                        ' "FFFFFFFF.pdf".
                        filenameTarget = PadFileName(Hex(UniqueDocumentID)) & ".pdf"
                        filePathTarget = pathName & "\" & filenameTarget
                        ' Set on every pass and before the copy, so it holds pathName even if
                        ' File.Copy then throws.
                        imageFiles.NonImageFilesReleasedDirectoryTest = pathName
                        ' The True argument overwrites an existing target; a missing source file
                        ' still makes File.Copy throw.
                        System.IO.File.Copy(imageFile.FileName, filePathTarget, True)
                    End If
                Next
            End If
        End Sub

        Public ReadOnly Property DocClassID() As Integer Implements IReleaseDataNet.DocClassID
            Get
                Return _docClassID
            End Get
        End Property

        Public WriteOnly Property DocClassIDTest() As Integer
            Set(ByVal value As Integer)
                _docClassID = value
            End Set
        End Property

        Public ReadOnly Property DocClassName() As String Implements IReleaseDataNet.DocClassName
            Get
                Return _docClassName
            End Get
        End Property

        Public WriteOnly Property DocClassNameTest() As String
            Set(ByVal value As String)
                _docClassName = value
            End Set
        End Property

        ''' <summary>
        ''' The Name argument is not used: every name reads and writes the one shared field, which
        ''' starts as Nothing rather than an empty string.
        ''' </summary>
        Public Property DocumentCustomStorageString(ByVal Name As String) As String
            Get
                Return _documentCustomStorageString
            End Get
            Set(ByVal value As String)
                _documentCustomStorageString = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing; no context state is released or changed.
        ''' </summary>
        Public Sub DoneWithContext() Implements IReleaseDataNet.DoneWithContext

        End Sub

        ''' <summary>
        ''' Always returns the same CustomPropertiesMock, so entries added through it persist until
        ''' the next ICustomPropertiesNetTest clears them.
        ''' </summary>
        Public ReadOnly Property ICustomPropertiesNet() As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet Implements IReleaseDataNet.ICustomPropertiesNet
            Get
                Return _customPropertiesMock
            End Get
        End Property

        ''' <summary>
        ''' Keeps the mock's own CustomPropertiesMock: it clears it, then adds each name and value
        ''' pair from the given collection in enumeration order.
        ''' </summary>
        Public WriteOnly Property ICustomPropertiesNetTest() As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet
            Set(value As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet)
                ICustomPropertiesNet.RemoveAll()
                For Each cp As Galtarix.ReleaseLib.ICustomProperty In value
                    _customPropertiesMock.Add(cp.Name, cp.Value)
                Next
            End Set
        End Property

        Public ReadOnly Property ImageFilePath() As String Implements IReleaseDataNet.ImageFilePath
            Get
                Return _imageFilePath
            End Get
        End Property

        Public WriteOnly Property ImageFilePathTest() As String
            Set(ByVal value As String)
                _imageFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' Always the same ImageFilesMock, whose contents are what CopyGaltarixPDFFileToPath
        ''' enumerates.
        ''' </summary>
        Public ReadOnly Property IImageFilesNet() As Galtarix.TAPCommon.TAPLib.IImageFilesNet Implements IReleaseDataNet.IImageFilesNet
            Get
                Return _imageFilesMock
            End Get
        End Property

        ''' <summary>
        ''' Clears the held ImageFilesMock, sets its UseOriginalFileName from the current
        ''' UseOriginalFileNames value (any nonzero value means True), then adds each given image
        ''' keyed by its FileName. Set UseOriginalFileNamesTest first, because changing it
        ''' afterwards does not reach the image-files mock.
        ''' </summary>
        Public WriteOnly Property IImageFilesNetTest() As Galtarix.TAPCommon.TAPLib.IImageFilesNet
            Set(value As Galtarix.TAPCommon.TAPLib.IImageFilesNet)
                _imageFilesMock.RemoveAll()
                _imageFilesMock.UseOriginalFileName = (_useOriginalFileNames <> 0)
                For Each imageFile As Galtarix.ReleaseLib.IImageFile In value
                    _imageFilesMock.Add(imageFile, imageFile.FileName)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Separate from the name CopyGaltarixPDFFileToPath builds; that method neither reads nor
        ''' sets this value.
        ''' </summary>
        Public ReadOnly Property GaltarixPDFFileName() As String Implements IReleaseDataNet.GaltarixPDFFileName
            Get
                Return _galtarixPDFFileName
            End Get
        End Property

        Public WriteOnly Property GaltarixPDFFileNameTest() As String
            Set(ByVal value As String)
                _galtarixPDFFileName = value
            End Set
        End Property

        Public ReadOnly Property GaltarixPDFPath() As String Implements IReleaseDataNet.GaltarixPDFPath
            Get
                Return _galtarixPDFPath
            End Get
        End Property

        Public WriteOnly Property GaltarixPDFPathTest() As String
            Set(ByVal value As String)
                _galtarixPDFPath = value
            End Set
        End Property

        Public ReadOnly Property GaltarixPDFReleaseScriptEnabled() As Boolean Implements IReleaseDataNet.GaltarixPDFReleaseScriptEnabled
            Get
                Return _galtarixPDFReleaseScriptEnabled
            End Get
        End Property

        Public WriteOnly Property GaltarixPDFReleaseScriptEnabledTest() As Boolean
            Set(ByVal value As Boolean)
                _galtarixPDFReleaseScriptEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts and discards every argument; nothing is recorded, so no logged error can be
        ''' inspected afterwards.
        ''' </summary>
        Public Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer) Implements IReleaseDataNet.LogError

        End Sub

        Public ReadOnly Property Name() As String Implements IReleaseDataNet.Name
            Get
                Return _name
            End Get
        End Property

        Public WriteOnly Property NameTest() As String
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public ReadOnly Property Password() As String Implements IReleaseDataNet.Password
            Get
                Return _password
            End Get
        End Property

        Public WriteOnly Property PasswordTest() As String
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        ''' <summary>
        ''' Read-write through the interface itself, so the code under test can store a repository
        ''' ID here and read it back.
        ''' </summary>
        Public Property RepositoryDocumentID() As String Implements IReleaseDataNet.RepositoryDocumentID
            Get
                Return _repositoryDocumentID
            End Get
            Set(ByVal value As String)
                _repositoryDocumentID = value
            End Set
        End Property

        Public ReadOnly Property RowSeparator() As String Implements IReleaseDataNet.RowSeparator
            Get
                Return _rowSeparator
            End Get
        End Property

        Public WriteOnly Property RowSeparatorTest() As String
            Set(ByVal value As String)
                _rowSeparator = value
            End Set
        End Property

        ''' <summary>
        ''' Discards the message and changes no state.
        ''' </summary>
        Public Sub SendMessage(ByVal messageString As String, ByVal errorNumber As Integer, ByVal infoRet As Galtarix.ReleaseLib.KfxInfoReturnValue) Implements IReleaseDataNet.SendMessage

        End Sub

        Public ReadOnly Property ServicePackVersion() As Integer Implements IReleaseDataNet.ServicePackVersion
            Get
                Return _servicePackVersion
            End Get
        End Property

        Public WriteOnly Property ServicePackVersionTest() As Integer
            Set(ByVal value As Integer)
                _servicePackVersion = value
            End Set
        End Property

        Public Sub SetContext(ByVal ContextID As Integer) Implements IReleaseDataNet.SetContext

        End Sub

        ''' <summary>
        ''' Starts at the enum's zero value until StorageTypeTest is set.
        ''' </summary>
        Public ReadOnly Property StorageType() As Galtarix.ReleaseLib.KfxStorageType Implements IReleaseDataNet.StorageType
            Get
                Return _storageType
            End Get
        End Property

        Public WriteOnly Property StorageTypeTest() As Galtarix.ReleaseLib.KfxStorageType
            Set(ByVal value As Galtarix.ReleaseLib.KfxStorageType)
                _storageType = value
            End Set
        End Property

        Public ReadOnly Property TableName() As String Implements IReleaseDataNet.TableName
            Get
                Return _tableName
            End Get
        End Property

        Public WriteOnly Property TableNameTest() As String
            Set(ByVal value As String)
                _tableName = value
            End Set
        End Property

        Public ReadOnly Property TextFilePath() As String Implements IReleaseDataNet.TextFilePath
            Get
                Return _textFilePath
            End Get
        End Property

        Public WriteOnly Property TextFilePathTest() As String
            Set(ByVal value As String)
                _textFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing until ITextFilesNetTest is set, because _textFiles has no initializer.
        ''' </summary>
        Public ReadOnly Property ITextFilesNet() As Galtarix.TAPCommon.TAPLib.ITextFilesNet Implements IReleaseDataNet.ITextFilesNet
            Get
                Return _textFiles
            End Get
        End Property

        ''' <summary>
        ''' Stores the given collection itself, so changes later made to it show through
        ''' ITextFilesNet.
        ''' </summary>
        Public WriteOnly Property ITextFilesNetTest() As Galtarix.TAPCommon.TAPLib.ITextFilesNet
            Set(ByVal value As Galtarix.TAPCommon.TAPLib.ITextFilesNet)
                _textFiles = value
            End Set
        End Property

        ''' <summary>
        ''' Also drives the PDF target name built in CopyGaltarixPDFFileToPath.
        ''' </summary>
        Public ReadOnly Property UniqueDocumentID() As Integer Implements IReleaseDataNet.UniqueDocumentID
            Get
                Return _uniqueDocumentID
            End Get
        End Property

        Public WriteOnly Property UniqueDocumentIDTest() As Integer
            Set(ByVal value As Integer)
                _uniqueDocumentID = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as an Integer flag; IImageFilesNetTest treats any nonzero value as True.
        ''' </summary>
        Public ReadOnly Property UseOriginalFileNames() As Integer Implements IReleaseDataNet.UseOriginalFileNames
            Get
                Return _useOriginalFileNames
            End Get
        End Property

        Public WriteOnly Property UseOriginalFileNamesTest() As Integer
            Set(ByVal value As Integer)
                _useOriginalFileNames = value
            End Set
        End Property

        Public ReadOnly Property UserName() As String Implements IReleaseDataNet.UserName
            Get
                Return _userName
            End Get
        End Property

        Public WriteOnly Property UserNameTest() As String
            Set(ByVal value As String)
                _userName = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as a fresh ValuesMock, so it is Nothing only if IValuesNetTest stores Nothing.
        ''' </summary>
        Public ReadOnly Property IValuesNet() As Galtarix.TAPCommon.TAPLib.IValuesNet Implements IReleaseDataNet.IValuesNet
            Get
                Return _values
            End Get
        End Property

        ''' <summary>
        ''' Replaces the default ValuesMock with the given object, which is stored, not copied.
        ''' </summary>
        Public WriteOnly Property IValuesNetTest() As Galtarix.TAPCommon.TAPLib.IValuesNet
            Set(ByVal value As Galtarix.TAPCommon.TAPLib.IValuesNet)
                _values = value
            End Set
        End Property

        ''' <summary>
        ''' Backing fields for the properties above; strings default to empty, while IDs, flags and
        ''' the storage type start at their zero values.
        ''' </summary>
        Private _batchClassDescription As String = String.Empty
        Private _batchClassID As Integer
        Private _batchClassName As String = String.Empty
        Private _batchDescription As String = String.Empty
        Private _batchName As String = String.Empty
        Private _connectString As String = String.Empty
        Private _contextID As Integer
        Private _skipPDFQueue As Boolean
        Private _docClassID As Integer
        Private _docClassName As String = String.Empty
        Private _documentCustomStorageString As String
        ''' <summary>
        ''' Created once with the mock and kept for its lifetime; ICustomPropertiesNetTest refills
        ''' it instead of replacing it.
        ''' </summary>
        Private _customPropertiesMock As New CustomPropertiesMock()
        Private _imageFilePath As String = String.Empty
        ''' <summary>
        ''' Likewise kept for the mock's lifetime and refilled by IImageFilesNetTest;
        ''' CopyGaltarixPDFFileToPath relies on it being an ImageFilesMock.
        ''' </summary>
        Private _imageFilesMock As New ImageFilesMock()
        Private _galtarixPDFFileName As String = String.Empty
        Private _galtarixPDFPath As String = String.Empty
        Private _galtarixPDFReleaseScriptEnabled As Boolean
        Private _name As String = String.Empty
        Private _password As String = String.Empty
        Private _repositoryDocumentID As String = String.Empty
        Private _rowSeparator As String = String.Empty
        Private _servicePackVersion As Integer
        Private _storageType As Galtarix.ReleaseLib.KfxStorageType
        Private _tableName As String = String.Empty
        Private _textFilePath As String = String.Empty
        Private _textFiles As Galtarix.TAPCommon.TAPLib.ITextFilesNet
        Private _uniqueDocumentID As Integer
        Private _useOriginalFileNames As Integer
        Private _userName As String = String.Empty
        Private _values As Galtarix.TAPCommon.TAPLib.IValuesNet = New ValuesMock()
    End Class
End Namespace
