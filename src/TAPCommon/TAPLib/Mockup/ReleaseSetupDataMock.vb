Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' Test double for export setup settings. Writable settings can be snapshotted with Apply and
    ''' restored with Load, which mimics saving the setup and reopening it. Read-only values are
    ''' seeded through ...Test setters.
    ''' </summary>
    Friend Class ReleaseSetupDataMock
        Implements IReleaseSetupDataNet

        ''' <summary>
        ''' This property is part of the Apply/Load snapshot.
        ''' </summary>
        Public Property _Separators() As Integer Implements IReleaseSetupDataNet._Separators
            Get
                ' The value read here is the live one. For example, set 5, call Apply, set 9, call
                ' Load, and this returns 5 again.
                Return __separators
            End Get
            Set(ByVal value As Integer)
                ' No range check is made, so any Integer, negative values included, is kept and
                ' read back unchanged.
                __separators = value
            End Set
        End Property

        ''' <summary>
        ''' Restores the values captured by the last Apply. Before any Apply, it resets them to
        ''' their defaults: empty strings, zero, False. Test-seeded read-only values, links, index
        ''' fields and batch fields are not touched. Every field listed here must also be listed in
        ''' Apply, or a round trip will lose or reset it.
        ''' </summary>
        Public Sub Load()
            ' Load is not part of IReleaseSetupDataNet, so tests must call it on the concrete
            ' mock. Each assignment copies one independent pair, so the order of these lines does
            ' not matter.
            __separators = __separatorsStored
            ' The stored strings start as String.Empty, so a restored string is Nothing only if
            ' Nothing was assigned to the live property before the last Apply.
            _connectString = _connectStringStored
            _imageFilePath = _imageFilePathStored
            ' Enum fields restore to the enum's zero value when no Apply has run, whether or not
            ' AC_IMAGE_TYPE names a member for zero.
            _imageType = _imageTypeStored
            _galtarixPDFPath = _galtarixPDFPathStored
            ' The Boolean pair restores to False when no Apply has run.
            _galtarixPDFReleaseScriptEnabled = _galtarixPDFReleaseScriptEnabledStored
            _name = _nameStored
            _password = _passwordStored
            _skipFirstPage = _skipFirstPageStored
            _storageType = _storageTypeStored
            _tableName = _tableNameStored
            _textFilePath = _textFilePathStored
            _userName = _userNameStored

            ' Redisplay the values as they were last stored.
            _customPropertiesMock.Load()
        End Sub

        ''' <summary>
        ''' Snapshots the writable settings. Keep this list in step with Load.
        ''' </summary>
        Public Sub Apply() Implements IReleaseSetupDataNet.Apply
            ' Strings are immutable, so a later setter call replaces the live reference and leaves
            ' the stored copy unchanged. A second Apply overwrites the previous snapshot; only one
            ' snapshot is kept.
            __separatorsStored = __separators
            _connectStringStored = _connectString
            _imageFilePathStored = _imageFilePath
            _imageTypeStored = _imageType
            _galtarixPDFPathStored = _galtarixPDFPath
            _galtarixPDFReleaseScriptEnabledStored = _galtarixPDFReleaseScriptEnabled
            _nameStored = _name
            _passwordStored = _password
            _skipFirstPageStored = _skipFirstPage
            _storageTypeStored = _storageType
            _tableNameStored = _tableName
            _textFilePathStored = _textFilePath
            _userNameStored = _userName

            ' Custom properties keep their own snapshot, so they are saved and restored with the
            ' rest.
            _customPropertiesMock.Apply()
        End Sub

        ''' <summary>
        ''' Reads the value seeded by BatchClassDescriptionTest, or String.Empty from the field
        ''' initializer if no test has seeded it, so it never returns Nothing unless Nothing was
        ''' seeded.
        ''' </summary>
        Public ReadOnly Property BatchClassDescription() As String Implements IReleaseSetupDataNet.BatchClassDescription
            Get
                Return _batchClassDescription
            End Get
        End Property

        ''' <summary>
        ''' Write-only, so a test seeds the value here and reads it back through
        ''' BatchClassDescription.
        ''' </summary>
        Public WriteOnly Property BatchClassDescriptionTest() As String
            Set(ByVal value As String)
                _batchClassDescription = value
            End Set
        End Property

        Public ReadOnly Property BatchClassID() As Integer Implements IReleaseSetupDataNet.BatchClassID
            Get
                ' Returns 0 until BatchClassIDTest seeds it.
                Return _batchClassID
            End Get
        End Property

        Public WriteOnly Property BatchClassIDTest() As Integer
            Set(ByVal value As Integer)
                _batchClassID = value
            End Set
        End Property

        Public ReadOnly Property BatchClassName() As String Implements IReleaseSetupDataNet.BatchClassName
            Get
                Return _batchClassName
            End Get
        End Property

        Public WriteOnly Property BatchClassNameTest() As String
            Set(ByVal value As String)
                _batchClassName = value
            End Set
        End Property

        ''' <summary>
        ''' Typed Integer, not Boolean, and returned as seeded. No value is mapped to True or False
        ''' here.
        ''' </summary>
        Public ReadOnly Property BatchClassSupportsNonImageFiles() As Integer Implements IReleaseSetupDataNet.BatchClassSupportsNonImageFiles
            Get
                Return _batchClassSupportsNonImageFiles
            End Get
        End Property

        Public WriteOnly Property BatchClassSupportsNonImageFilesTest() As Integer
            Set(ByVal value As Integer)
                _batchClassSupportsNonImageFiles = value
            End Set
        End Property

        Public ReadOnly Property IBatchFieldsNet() As Galtarix.TAPCommon.TAPLib.IBatchFieldsNet Implements IReleaseSetupDataNet.IBatchFieldsNet
            Get
                ' Returns the BatchFieldsMock created with this mock unless IBatchFieldsNetTest
                ' replaced it. The same instance comes back on every call, so changes made through
                ' it persist.
                Return _batchFields
            End Get
        End Property

        Public WriteOnly Property IBatchFieldsNetTest() As Galtarix.TAPCommon.TAPLib.IBatchFieldsNet
            Set(ByVal value As Galtarix.TAPCommon.TAPLib.IBatchFieldsNet)
                ' Replaces the reference outright. Nothing is accepted, and IBatchFieldsNet then
                ' returns Nothing.
                _batchFields = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to an empty VB Collection, not Nothing.
        ''' </summary>
        Public ReadOnly Property BatchVariableNames() As Object Implements IReleaseSetupDataNet.BatchVariableNames
            Get
                ' Returns the same object on each read, so items a caller adds to the default
                ' Collection are seen by later reads.
                Return _batchVariableNames
            End Get
        End Property

        Public WriteOnly Property BatchVariableNamesTest() As Object
            Set(ByVal value As Object)
                ' Typed Object, so any value is accepted, including Nothing or a value that is not
                ' a collection.
                _batchVariableNames = value
            End Set
        End Property

        Public Property ConnectString() As String Implements IReleaseSetupDataNet.ConnectString
            Get
                ' Part of the Apply/Load snapshot, together with the other read-write settings.
                Return _connectString
            End Get
            Set(ByVal value As String)
                _connectString = value
            End Set
        End Property

        Public ReadOnly Property ICustomPropertiesNet() As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet Implements IReleaseSetupDataNet.ICustomPropertiesNet
            Get
                ' Always the mock's own CustomPropertiesMock, which no setter replaces, so edits
                ' made by the code under test persist and are captured by the next Apply.
                Return _customPropertiesMock
            End Get
        End Property

        ''' <summary>
        ''' Copies entries rather than keeping the argument, and clears existing properties first.
        ''' Properties added this way join the Apply/Load snapshot only once Apply is called.
        ''' </summary>
        Public WriteOnly Property ICustomPropertiesNetTest() As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet
            Set(value As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet)
                ' Clears through the getter, which returns _customPropertiesMock, so the same
                ' object is emptied and then refilled by the loop.
                ICustomPropertiesNet.RemoveAll()
                ' A Nothing argument throws at the For Each, after the existing properties have
                ' already been removed.
                For Each cp As Galtarix.ReleaseLib.ICustomProperty In value
                    ' Only Name and Value are copied from each entry; the argument's entries
                    ' themselves are not kept.
                    _customPropertiesMock.Add(cp.Name, cp.Value)
                Next
            End Set
        End Property

        Public ReadOnly Property DocClassID() As Integer Implements IReleaseSetupDataNet.DocClassID
            Get
                ' Returns 0 until DocClassIDTest seeds it.
                Return _docClassID
            End Get
        End Property

        Public WriteOnly Property DocClassIDTest() As Integer
            Set(ByVal value As Integer)
                _docClassID = value
            End Set
        End Property

        Public ReadOnly Property DocClassName() As String Implements IReleaseSetupDataNet.DocClassName
            Get
                ' String.Empty until DocClassNameTest seeds it.
                Return _docClassName
            End Get
        End Property

        Public WriteOnly Property DocClassNameTest() As String
            Set(ByVal value As String)
                _docClassName = value
            End Set
        End Property

        Public ReadOnly Property ExternalBatchClassID() As Integer Implements IReleaseSetupDataNet.ExternalBatchClassID
            Get
                ' Returns 0 until ExternalBatchClassIDTest seeds it.
                Return _externalBatchClassID
            End Get
        End Property

        Public WriteOnly Property ExternalBatchClassIDTest() As Integer
            Set(ByVal value As Integer)
                _externalBatchClassID = value
            End Set
        End Property

        Public Property ImageFilePath() As String Implements IReleaseSetupDataNet.ImageFilePath
            Get
                ' Part of the Apply/Load snapshot. No check is made that the path exists.
                Return _imageFilePath
            End Get
            Set(ByVal value As String)
                _imageFilePath = value
            End Set
        End Property

        Public Property ImageType() As AC_IMAGE_TYPE Implements IReleaseSetupDataNet.ImageType
            Get
                ' Holds the enum's zero value until it is set. Part of the snapshot.
                Return _imageType
            End Get
            Set(ByVal value As AC_IMAGE_TYPE)
                _imageType = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until ImageTypesTest is set.
        ''' </summary>
        Public ReadOnly Property ImageTypes() As Object Implements IReleaseSetupDataNet.ImageTypes
            Get
                Return _imageTypes
            End Get
        End Property

        Public WriteOnly Property ImageTypesTest() As Object
            Set(ByVal value As Object)
                _imageTypes = value
            End Set
        End Property

        Public ReadOnly Property IIndexFieldsNet() As Galtarix.TAPCommon.TAPLib.IIndexFieldsNet Implements IReleaseSetupDataNet.IIndexFieldsNet
            Get
                ' Exposed through the interface type, but the field is the concrete mock, so tests
                ' can keep a typed reference to the same object.
                Return _indexFieldsMock
            End Get
        End Property

        ''' <summary>
        ''' Typed as the concrete IndexFieldsMock rather than the interface. The reference is stored
        ''' as given.
        ''' </summary>
        Public WriteOnly Property IIndexFieldsNetTest() As IndexFieldsMock
            Set(ByVal value As IndexFieldsMock)
                ' Nothing is accepted, after which IIndexFieldsNet returns Nothing.
                _indexFieldsMock = value
            End Set
        End Property

        Public ReadOnly Property GaltarixPDFDocClassEnabled() As Integer Implements IReleaseSetupDataNet.GaltarixPDFDocClassEnabled
            Get
                ' Typed Integer and outside the snapshot, unlike GaltarixPDFReleaseScriptEnabled,
                ' which is Boolean and included.
                Return _galtarixPDFDocClassEnabled
            End Get
        End Property

        Public WriteOnly Property GaltarixPDFDocClassEnabledTest() As Integer
            Set(ByVal value As Integer)
                _galtarixPDFDocClassEnabled = value
            End Set
        End Property

        Public Property GaltarixPDFPath() As String Implements IReleaseSetupDataNet.GaltarixPDFPath
            Get
                ' Part of the Apply/Load snapshot.
                Return _galtarixPDFPath
            End Get
            Set(ByVal value As String)
                _galtarixPDFPath = value
            End Set
        End Property

        Public Property GaltarixPDFReleaseScriptEnabled() As Boolean Implements IReleaseSetupDataNet.GaltarixPDFReleaseScriptEnabled
            Get
                ' False until set. Part of the snapshot.
                Return _galtarixPDFReleaseScriptEnabled
            End Get
            Set(ByVal value As Boolean)
                _galtarixPDFReleaseScriptEnabled = value
            End Set
        End Property

        Public ReadOnly Property ILinksNet() As Galtarix.TAPCommon.TAPLib.ILinksNet Implements IReleaseSetupDataNet.ILinksNet
            Get
                ' Returns the same LinksMock on each call unless LinksTest replaced it.
                Return _links
            End Get
        End Property

        ''' <summary>
        ''' Replaces the whole collection reference. A LinksMock is used until then.
        ''' </summary>
        Public WriteOnly Property LinksTest() As Galtarix.TAPCommon.TAPLib.ILinksNet
            Set(ByVal value As Galtarix.TAPCommon.TAPLib.ILinksNet)
                _links = value
            End Set
        End Property

        ''' <summary>
        ''' Target of LogError. Tests can point it somewhere writable to capture error output.
        ''' </summary>
        Public Property LogFilePathTest() As String
            Get
                ' The default is fixed in the field initializer, so every instance logs to the
                ' same file unless a test changes it.
                Return _logFilePath
            End Get
            Set(ByVal value As String)
                ' Not validated, so a bad path only fails when LogError runs.
                _logFilePath = value
            End Set
        End Property

        ''' <summary>
        ''' For example, (1, 2, 3, "Bad", "Mod", 10) yields "Exception(1, 2, 3, Message: Bad,
        ''' Module: Mod, Line: 10.".
        ''' </summary>
        Public Function FormatExceptionTest(ByVal Err1 As Integer, ByVal Err2 As Integer, ByVal Err3 As Integer, ByVal ErrorMessage As String, ByVal CodeModule As String, ByVal LineNumber As Integer) As String
            ' String.Format renders a Nothing argument as empty, so (0, 0, 0, Nothing, "M", 1)
            ' yields "Exception(0, 0, 0, Message: , Module: M, Line: 1.".
            Return String.Format("Exception({0}, {1}, {2}, Message: {3}, Module: {4}, Line: {5}.", Err1, Err2, Err3, ErrorMessage, CodeModule, LineNumber)
        End Function

        Public Sub LogError(ByVal Err1 As Integer, ByVal Err2 As Integer, ByVal Err3 As Integer, ByVal ErrorMessage As String, ByVal CodeModule As String, ByVal LineNumber As Integer) Implements IReleaseSetupDataNet.LogError
            ' Appends with no line break, so consecutive entries run together in the file.
            ' AppendAllText creates the file if it is absent and throws if the directory cannot be
            ' written.
            System.IO.File.AppendAllText(_logFilePath, FormatExceptionTest(Err1, Err2, Err3, ErrorMessage, CodeModule, LineNumber))
        End Sub

        Public Property Name() As String Implements IReleaseSetupDataNet.Name
            Get
                ' Part of the Apply/Load snapshot.
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        ''' <summary>
        ''' Bracketed because New is a keyword. It is read-only and seeded through NewTest.
        ''' </summary>
        Public ReadOnly Property [New]() As Integer Implements IReleaseSetupDataNet.[New]
            Get
                ' Returns 0 until NewTest seeds it.
                Return _new
            End Get
        End Property

        Public WriteOnly Property NewTest() As Integer
            Set(ByVal value As Integer)
                _new = value
            End Set
        End Property

        Public Property Password() As String Implements IReleaseSetupDataNet.Password
            Get
                ' Held as plain text in both the live and the stored field. Part of the snapshot.
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        ''' <summary>
        ''' No-op. The DoTransaction argument is ignored and nothing is reloaded.
        ''' </summary>
        Public Sub Refresh(Optional ByVal DoTransaction As Integer = 1) Implements IReleaseSetupDataNet.Refresh

        End Sub

        Public ReadOnly Property RowSeparator() As String Implements IReleaseSetupDataNet.RowSeparator
            Get
                ' Read-only and outside the snapshot, unlike _Separators. String.Empty until
                ' RowSeparatorTest seeds it.
                Return _rowSeparator
            End Get
        End Property

        Public WriteOnly Property RowSeparatorTest() As String
            Set(ByVal value As String)
                _rowSeparator = value
            End Set
        End Property

        Public ReadOnly Property ServicePackVersion() As Integer Implements IReleaseSetupDataNet.ServicePackVersion
            Get
                ' Returns 0 until ServicePackVersionTest seeds it.
                Return _servicePackVersion
            End Get
        End Property

        Public WriteOnly Property ServicePackVersionTest() As Integer
            Set(ByVal value As Integer)
                _servicePackVersion = value
            End Set
        End Property

        Public Property SkipFirstPage() As Integer Implements IReleaseSetupDataNet.SkipFirstPage
            Get
                ' Typed Integer, not Boolean. Any value is kept. Part of the snapshot.
                Return _skipFirstPage
            End Get
            Set(ByVal value As Integer)
                _skipFirstPage = value
            End Set
        End Property

        Public Property StorageType() As Galtarix.ReleaseLib.KfxStorageType Implements IReleaseSetupDataNet.StorageType
            Get
                ' Holds the enum's zero value until set. Part of the snapshot.
                Return _storageType
            End Get
            Set(ByVal value As Galtarix.ReleaseLib.KfxStorageType)
                _storageType = value
            End Set
        End Property

        Public Property TableName() As String Implements IReleaseSetupDataNet.TableName
            Get
                ' Part of the Apply/Load snapshot.
                Return _tableName
            End Get
            Set(ByVal value As String)
                _tableName = value
            End Set
        End Property

        Public ReadOnly Property TextFileEnabled() As Integer Implements IReleaseSetupDataNet.TextFileEnabled
            Get
                ' Typed Integer and outside the snapshot. Returns 0 until TextFileEnabledTest
                ' seeds it.
                Return _textFileEnabled
            End Get
        End Property

        Public WriteOnly Property TextFileEnabledTest() As Integer
            Set(value As Integer)
                _textFileEnabled = value
            End Set
        End Property

        Public Property TextFilePath() As String Implements IReleaseSetupDataNet.TextFilePath
            Get
                ' Part of the snapshot; it is unrelated to TextFileEnabled, which is seeded
                ' separately.
                Return _textFilePath
            End Get
            Set(ByVal value As String)
                _textFilePath = value
            End Set
        End Property

        Public ReadOnly Property UseOriginalFileNames() As Integer Implements IReleaseSetupDataNet.UseOriginalFileNames
            Get
                ' Returns 0 until UseOriginalFileNamesTest seeds it.
                Return _useOriginalFileNames
            End Get
        End Property

        Public WriteOnly Property UseOriginalFileNamesTest() As Integer
            Set(value As Integer)
                _useOriginalFileNames = value
            End Set
        End Property

        Public Property UserName() As String Implements IReleaseSetupDataNet.UserName
            Get
                ' Part of the Apply/Load snapshot, like Password and ConnectString.
                Return _userName
            End Get
            Set(ByVal value As String)
                _userName = value
            End Set
        End Property

        ''' <summary>
        ''' Named with a double underscore because the property it backs, _Separators, already
        ''' starts with one; the other live fields use a single underscore before the property name.
        ''' </summary>
        Private __separators As Integer
        ''' <summary>
        ''' Each field ending in Stored is the snapshot twin of the live field above it; Apply
        ''' writes it and Load reads it, and nothing else touches it.
        ''' </summary>
        Private __separatorsStored As Integer
        Private _batchClassDescription As String = String.Empty
        Private _batchClassID As Integer
        Private _batchClassName As String = String.Empty
        Private _batchClassSupportsNonImageFiles As Integer
        ''' <summary>
        ''' A fresh BatchFieldsMock is built for each mock instance, so instances do not share batch
        ''' fields.
        ''' </summary>
        Private _batchFields As Galtarix.TAPCommon.TAPLib.IBatchFieldsNet = New BatchFieldsMock()
        ''' <summary>
        ''' A Microsoft.VisualBasic.Collection, whose items are indexed from 1, not 0.
        ''' </summary>
        Private _batchVariableNames As Object = New Microsoft.VisualBasic.Collection()
        Private _connectString As String = String.Empty
        Private _connectStringStored As String = String.Empty
        ''' <summary>
        ''' Declared As New and never reassigned, so it is never Nothing; ICustomPropertiesNetTest
        ''' can only empty and refill it.
        ''' </summary>
        Private _customPropertiesMock As New CustomPropertiesMock()
        Private _docClassID As Integer
        Private _docClassName As String = String.Empty
        Private _externalBatchClassID As Integer
        Private _imageFilePath As String = String.Empty
        Private _imageFilePathStored As String = String.Empty
        Private _imageType As AC_IMAGE_TYPE
        Private _imageTypeStored As AC_IMAGE_TYPE
        ''' <summary>
        ''' Has no initializer, unlike the other Object field, so ImageTypes starts as Nothing.
        ''' </summary>
        Private _imageTypes As Object
        ''' <summary>
        ''' Declared As New, but IIndexFieldsNetTest can replace it, including with Nothing.
        ''' </summary>
        Private _indexFieldsMock As New IndexFieldsMock()
        Private _galtarixPDFDocClassEnabled As Integer
        Private _galtarixPDFPath As String = String.Empty
        Private _galtarixPDFPathStored As String = String.Empty
        Private _galtarixPDFReleaseScriptEnabled As Boolean
        Private _galtarixPDFReleaseScriptEnabledStored As Boolean
        ''' <summary>
        ''' Typed as the interface so LinksTest can install any ILinksNet implementation.
        ''' </summary>
        Private _links As Galtarix.TAPCommon.TAPLib.ILinksNet = New LinksMock()
        Private _logFilePath As String = "C:\\ReleaseSetupDataMockLogging.log"
        Private _name As String = String.Empty
        Private _nameStored As String = String.Empty
        ''' <summary>
        ''' Backs the bracketed [New] property; it is seeded only through NewTest.
        ''' </summary>
        Private _new As Integer
        Private _password As String = String.Empty
        Private _passwordStored As String = String.Empty
        Private _rowSeparator As String = String.Empty
        Private _servicePackVersion As Integer
        ''' <summary>
        ''' Integer like its stored twin below, so a round trip keeps any Integer exactly.
        ''' </summary>
        Private _skipFirstPage As Integer
        Private _skipFirstPageStored As Integer
        ''' <summary>
        ''' Holds the enum's zero value, the same as its stored twin, so Load before Apply changes
        ''' nothing here.
        ''' </summary>
        Private _storageType As Galtarix.ReleaseLib.KfxStorageType
        Private _storageTypeStored As Galtarix.ReleaseLib.KfxStorageType
        Private _tableName As String = String.Empty
        Private _tableNameStored As String = String.Empty
        Private _textFileEnabled As Integer
        Private _textFilePath As String = String.Empty
        Private _textFilePathStored As String = String.Empty
        Private _useOriginalFileNames As Integer
        Private _userName As String = String.Empty
        ''' <summary>
        ''' Last stored field. A new read-write setting needs a live field, a stored field, and a
        ''' line in both Apply and Load.
        ''' </summary>
        Private _userNameStored As String = String.Empty
    End Class
End Namespace
