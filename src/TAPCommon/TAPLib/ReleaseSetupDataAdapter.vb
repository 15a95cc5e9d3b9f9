Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' Wraps IReleaseSetupData and owns five child wrappers built from it. The properties hand out
''' these owned instances, not copies. Callers should not dispose them, and should expect them to be
''' replaced when IReleaseSetupData is reassigned.
''' </summary>
Friend Class ReleaseSetupDataAdapter
    Implements IReleaseSetupDataNet, IDisposable

    ''' <summary>
    ''' This is the source of the child wrappers; assigning a new value through IReleaseSetupData
    ''' rebuilds them.
    ''' </summary>
    Private _setupData As Galtarix.ReleaseLib.IReleaseSetupData

    Private _customPropertiesAdapter As CustomPropertiesAdapter
    Private _indexFieldsAdapter As IndexFieldsAdapter
    Private _batchFieldsAdapter As BatchFieldsAdapter
    Private _batchVariableNamesAdapter As BatchVariableNamesAdapter
    Private _linksAdapter As LinksAdapter

    Private _disposed as Boolean

    Protected Sub CheckDisposed()
        If _disposed Then
            Dim stack As New System.Diagnostics.StackFrame(1, False)
            Dim strText As String = stack.GetMethod().ReflectedType.Name & "." & stack.GetMethod().Name
            Throw New ObjectDisposedException(String.Format("Attempt to access method '{0}' after disposed", strText))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' This is idempotent, as in the other adapters. With bDisposing False nothing is released and
    ''' the missed Dispose is only logged.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ' Each child releases its own COM collection in its own Dispose, so disposing the
            ' children here frees those collections.
            _customPropertiesAdapter.Dispose()
            _indexFieldsAdapter.Dispose()
            _batchFieldsAdapter.Dispose()
            _batchVariableNamesAdapter.Dispose()
            _linksAdapter.Dispose()
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    ''' <summary>
    ''' setupData must not be Nothing: the first property read throws NullReferenceException. The
    ''' five child wrappers are created eagerly, one per collection, in this order.
    ''' </summary>
    Public Sub New(ByVal setupData As Galtarix.ReleaseLib.IReleaseSetupData)
        Me._setupData = setupData
        Me._customPropertiesAdapter = New CustomPropertiesAdapter(Me._setupData.CustomProperties)
        Me._indexFieldsAdapter = New IndexFieldsAdapter(Me._setupData.IndexFields)
        Me._batchFieldsAdapter = New BatchFieldsAdapter(Me._setupData.BatchFields)
        Me._batchVariableNamesAdapter = New BatchVariableNamesAdapter(Me._setupData.BatchVariableNames)
        Me._linksAdapter = New LinksAdapter(Me._setupData.Links)
    End Sub

    ''' <summary>
    ''' Returns the raw COM interface, which bypasses the wrappers and their disposed checks.
    ''' </summary>
    Public Property IReleaseSetupData() As Galtarix.ReleaseLib.IReleaseSetupData
        Get
            CheckDisposed()
            Return _setupData
        End Get
        Set(ByVal Value As Galtarix.ReleaseLib.IReleaseSetupData)
            CheckDisposed()
            ' The field is replaced before rebuilding so the new wrappers read the new data.
            ' Nothing is not accepted: the next rebuild dereferences it after the old
            ' custom-properties wrapper has been disposed.
            _setupData = Value
            ' Disposing the old wrapper first makes earlier references to it throw
            ' ObjectDisposedException rather than read the previous setup.
            If _customPropertiesAdapter IsNot Nothing Then
                _customPropertiesAdapter.Dispose()
            End If
            _customPropertiesAdapter = New CustomPropertiesAdapter(Me._setupData.CustomProperties)
            If _indexFieldsAdapter IsNot Nothing Then
                _indexFieldsAdapter.Dispose()
            End If
            _indexFieldsAdapter = New IndexFieldsAdapter(Me._setupData.IndexFields)
            If _batchFieldsAdapter IsNot Nothing Then
                _batchFieldsAdapter.Dispose()
            End If
            _batchFieldsAdapter = New BatchFieldsAdapter(Me._setupData.BatchFields)
            If _batchVariableNamesAdapter IsNot Nothing Then
                _batchVariableNamesAdapter.Dispose()
            End If
            _batchVariableNamesAdapter = New BatchVariableNamesAdapter(Me._setupData.BatchVariableNames)
            If _linksAdapter IsNot Nothing Then
                _linksAdapter.Dispose()
            End If
            _linksAdapter = New LinksAdapter(Me._setupData.Links)
        End Set
    End Property

    ''' <summary>
    ''' The name is used as the COM interface has it. The Integer passes through unchanged in both
    ''' directions.
    ''' </summary>
    Public Property _Separators() As Integer Implements IReleaseSetupDataNet._Separators
        Get
            CheckDisposed()
            Return _setupData._Separators
        End Get
        Set(ByVal Value As Integer)
            CheckDisposed()
            _setupData._Separators = Value
        End Set
    End Property

    ''' <summary>Submits the changes made to the collections in releases setup data.</summary>
    Public Sub Apply() Implements IReleaseSetupDataNet.Apply
        ' Throws after disposal, so changes made through the child wrappers must be applied before
        ' this object is disposed.
        CheckDisposed()
        _setupData.Apply()
    End Sub
    ''' <summary>Returns a description assigned to the Batch Class.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property BatchClassDescription() As String Implements IReleaseSetupDataNet.BatchClassDescription
        Get
            CheckDisposed()
            Return _setupData.BatchClassDescription
        End Get
    End Property
    ''' <summary>Returns a unique identifier in a System Batch Class.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property BatchClassID() As Integer Implements IReleaseSetupDataNet.BatchClassID
        Get
            CheckDisposed()
            Return _setupData.BatchClassID
        End Get
    End Property
    ''' <summary>Returns a name of the System Batch Class.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property BatchClassName() As String Implements IReleaseSetupDataNet.BatchClassName
        Get
            CheckDisposed()
            Return _setupData.BatchClassName
        End Get
    End Property
    ''' <summary>Returns a value indicating whether the Batch Class supports non-image files.</summary>
    Public ReadOnly Property BatchClassSupportsNonImageFiles() As Integer Implements IReleaseSetupDataNet.BatchClassSupportsNonImageFiles
        Get
            CheckDisposed()
            Return _setupData.BatchClassSupportsNonImageFiles
        End Get
    End Property
    ''' <summary>Represents an implementation of the IBatchFields interface.</summary>
    ''' <returns>Collection which contains information about batch level fields.</returns>
    Public ReadOnly Property IBatchFieldsNet() As IBatchFieldsNet Implements IReleaseSetupDataNet.IBatchFieldsNet
        Get
            CheckDisposed()
            ' This is the owned wrapper. It is replaced when IReleaseSetupData is reassigned, so a
            ' reference taken earlier belongs to the old data.
            Return _batchFieldsAdapter
        End Get
    End Property
    ''' <summary>Returns the BatchVariableNames object.</summary>
    Public ReadOnly Property BatchVariableNames() As Object Implements IReleaseSetupDataNet.BatchVariableNames
        Get
            ' Typed as Object, so callers get no compile-time check of the members they use on it.
            CheckDisposed()
            Return _batchVariableNamesAdapter
        End Get
    End Property
    ''' <summary>Returns a database connect string or sets a database connect string. This is used
    ''' when the release process occurs in the Network Imaging Batch Control.</summary>
    Public Property ConnectString() As String Implements IReleaseSetupDataNet.ConnectString
        Get
            CheckDisposed()
            Return _setupData.ConnectString
        End Get
        Set(ByVal Value As String)
            ' The connect string reaches COM unchanged; this wrapper does not validate it.
            CheckDisposed()
            _setupData.ConnectString = Value
        End Set
    End Property
    ''' <summary>Returns a unique document class ID.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property DocClassID() As Integer Implements IReleaseSetupDataNet.DocClassID
        Get
            CheckDisposed()
            Return _setupData.DocClassID
        End Get
    End Property
    ''' <summary>Returns the name of the user-created class or document type.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property DocClassName() As String Implements IReleaseSetupDataNet.DocClassName
        Get
            CheckDisposed()
            Return _setupData.DocClassName
        End Get
    End Property
    ''' <summary>Returns a unique Batch Class ID number for every new or existing batch.</summary>
    ''' <remarks>A current Batch Class should be previously selected for a batch context.</remarks>
    Public ReadOnly Property ExternalBatchClassID() As Integer Implements IReleaseSetupDataNet.ExternalBatchClassID
        Get
            CheckDisposed()
            Return _setupData.ExternalBatchClassID
        End Get
    End Property
    ''' <summary>Represents an implementation of the ICustomProperties interface.</summary>
    Public ReadOnly Property ICustomPropertiesNet() As ICustomPropertiesNet Implements IReleaseSetupDataNet.ICustomPropertiesNet
        Get
            CheckDisposed()
            Return _customPropertiesAdapter
        End Get
    End Property
    ''' <summary>Returns or sets a path name of the folder for release images as was set in the field
    ''' setup.</summary>
    Public Property ImageFilePath() As String Implements IReleaseSetupDataNet.ImageFilePath
        Get
            CheckDisposed()
            Return _setupData.ImageFilePath
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.ImageFilePath = Value
        End Set
    End Property
    ''' <summary>Returns or sets the type of image in this batch.</summary>
    Public Property ImageType() As AC_IMAGE_TYPE Implements IReleaseSetupDataNet.ImageType
        Get
            CheckDisposed()
            ' CType to an enum does not validate. An Integer from COM with no matching
            ' AC_IMAGE_TYPE member comes back as that raw value.
            Return CType(_setupData.ImageType, AC_IMAGE_TYPE)
        End Get
        Set(ByVal Value As AC_IMAGE_TYPE)
            CheckDisposed()
            ' Stored as its Integer value, so any AC_IMAGE_TYPE value reaches COM unchecked, even
            ' one with no named member.
            _setupData.ImageType = CType(Value, Integer)
        End Set
    End Property
    ''' <summary>Returns a set of image file formats defined during the System Batch Class creation.</summary>
    ''' <remarks>A Batch Class should be previously set for a batch context.</remarks>
    Public ReadOnly Property ImageTypes() As Object Implements IReleaseSetupDataNet.ImageTypes
        Get
            ' This is the raw COM value typed as Object; it is neither wrapped nor released here.
            CheckDisposed()
            Return _setupData.ImageTypes
        End Get
    End Property
    ''' <summary>Represents an implementation of the IIndexFields interface.</summary>
    Public ReadOnly Property IIndexFieldsNet() As IIndexFieldsNet Implements IReleaseSetupDataNet.IIndexFieldsNet
        Get
            CheckDisposed()
            ' This is the owned wrapper; do not dispose it separately from this object.
            Return _indexFieldsAdapter
        End Get
    End Property
    ''' <summary>Indicates if a Document Class is associated with the Galtarix PDF file.</summary>
    ''' <remarks>The function returns 1 to indicate that the Galtarix PDF file is associated with the Document
    ''' Class. Otherwise, 0 is returned.</remarks>
    Public ReadOnly Property GaltarixPDFDocClassEnabled() As Integer Implements IReleaseSetupDataNet.GaltarixPDFDocClassEnabled
        Get
            CheckDisposed()
            Return _setupData.GaltarixPDFDocClassEnabled
        End Get
    End Property
    ''' <summary>Returns or sets the path to the Galtarix PDF File.</summary>
    Public Property GaltarixPDFPath() As String Implements IReleaseSetupDataNet.GaltarixPDFPath
        Get
            CheckDisposed()
            Return _setupData.GaltarixPDFPath
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.GaltarixPDFPath = Value
        End Set
    End Property
    ''' <summary>Returns whether a Galtarix PDF Release Script has been activated in the Galtarix PDF Activity.</summary>
    Public Property GaltarixPDFReleaseScriptEnabled() As Boolean Implements IReleaseSetupDataNet.GaltarixPDFReleaseScriptEnabled
        Get
            CheckDisposed()
            Return _setupData.GaltarixPDFReleaseScriptEnabled
        End Get
        Set(ByVal Value As Boolean)
            CheckDisposed()
            _setupData.GaltarixPDFReleaseScriptEnabled = Value
        End Set
    End Property
    ''' <summary>Represents an implementation of the ILinks interface.</summary>
    Public ReadOnly Property ILinksNet() As ILinksNet Implements IReleaseSetupDataNet.ILinksNet
        Get
            CheckDisposed()
            ' This is the owned wrapper. Note that its Remove never throws, even after disposal.
            Return _linksAdapter
        End Get
    End Property
    ''' <summary>Writes a log entry for the release process in the Viewer.</summary>
    ''' <remarks>Writes a log entry for the release process in the Viewer. This function allows
    ''' designating parameters like a message type, message line number and module name to an entry.
    ''' </remarks>
    Public Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer) Implements IReleaseSetupDataNet.LogError
        ' Skips instead of throwing after disposal, so error paths can call it without raising
        ' ObjectDisposedException. The entry is then dropped silently.
        If Not _disposed Then
            _setupData.LogError(err1, err2, err3, errorMessage, codeModule, lineNumber)
        End If
    End Sub
    ''' <summary>Returns or sets an Open/Release application name.</summary>
    Public Property Name() As String Implements IReleaseSetupDataNet.Name
        Get
            CheckDisposed()
            Return _setupData.Name
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.Name = Value
        End Set
    End Property
    ''' <summary>Specifies whether database setup is created from the beginning.</summary>
    ''' <remarks>It returns 1 if a database setup is created first time. Otherwise, 0 is returned.</remarks>
    Public ReadOnly Property [New]() As Integer Implements IReleaseSetupDataNet.[New]
        Get
            ' Brackets let the keyword New serve as the property name. The Integer comes from COM
            ' unchanged.
            CheckDisposed()
            Return _setupData.New
        End Get
    End Property
    ''' <summary>Returns or sets a password entered at Galtarix Imaging login.</summary>
    Public Property Password() As String Implements IReleaseSetupDataNet.Password
        Get
            CheckDisposed()
            Return _setupData.Password
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.Password = Value
        End Set
    End Property
    ''' <summary>Updates the set up after each release process.</summary>
    ''' <remarks>It is done for correct operations without extra reloading.</remarks>
    Public Sub Refresh(Optional ByVal doTransaction As Integer = 1) Implements IReleaseSetupDataNet.Refresh
        ' When the caller omits the argument, the default of 1 is forwarded.
        CheckDisposed()
        _setupData.Refresh(doTransaction)
    End Sub
    ''' <summary>Returns a row separator for formatting the Values collection.</summary>
    ''' <remarks>For example CommaSeperate = True returns a comma as a row separator.</remarks>
    Public ReadOnly Property RowSeparator() As String Implements IReleaseSetupDataNet.RowSeparator
        Get
            CheckDisposed()
            Return _setupData.RowSeparator
        End Get
    End Property
    ''' <summary>Returns the Galtarix Release version.</summary>
    Public ReadOnly Property ServicePackVersion() As Integer Implements IReleaseSetupDataNet.ServicePackVersion
        Get
            CheckDisposed()
            Return _setupData.ServicePackVersion
        End Get
    End Property
    ''' <summary>Sets or gets the page number from which a filetype will be picked during releasing
    ''' process.</summary>
    Public Property SkipFirstPage() As Integer Implements IReleaseSetupDataNet.SkipFirstPage
        Get
            CheckDisposed()
            Return _setupData.SkipFirstPage
        End Get
        Set(ByVal Value As Integer)
            CheckDisposed()
            ' The Integer reaches COM without any range check.
            _setupData.SkipFirstPage = Value
        End Set
    End Property
    ''' <summary>Returns or sets the Storage Type.</summary>
    ''' <remarks>The possible values are:
    ''' D KfxLogical - Logical Text Files
    ''' D KfxSequential - Sequential Text File.</remarks>
    Public Property StorageType() As Galtarix.ReleaseLib.KfxStorageType Implements IReleaseSetupDataNet.StorageType
        Get
            CheckDisposed()
            Return _setupData.StorageType
        End Get
        Set(ByVal Value As Galtarix.ReleaseLib.KfxStorageType)
            CheckDisposed()
            ' The enum value is forwarded as given, with no check that it is a named member.
            _setupData.StorageType = Value
        End Set
    End Property
    ''' <summary>Returns or sets a table name.</summary>
    ''' <remarks>This property is used when either IAEF, IDM, OCR or PLM Export activities are applied.</remarks>
    Public Property TableName() As String Implements IReleaseSetupDataNet.TableName
        Get
            CheckDisposed()
            Return _setupData.TableName
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.TableName = Value
        End Set
    End Property
    ''' <summary>Returns the Text File Enabled flag.</summary>
    ''' <remarks>
    ''' If the flag is equaled 1, the text file storage type is "logical".
    ''' </remarks>
    Public ReadOnly Property TextFileEnabled() As Integer Implements IReleaseSetupDataNet.TextFileEnabled
        Get
            CheckDisposed()
            Return _setupData.TextFileEnabled
        End Get
    End Property
    ''' <summary>Returns or sets a path name of the folder for release text files as was set in the field
    ''' setup.</summary>
    Public Property TextFilePath() As String Implements IReleaseSetupDataNet.TextFilePath
        Get
            CheckDisposed()
            Return _setupData.TextFilePath
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.TextFilePath = Value
        End Set
    End Property
    ''' <summary>Returns an original file name.</summary>
    Public ReadOnly Property UseOriginalFileNames() As Integer Implements IReleaseSetupDataNet.UseOriginalFileNames
        Get
            CheckDisposed()
            Return _setupData.UseOriginalFileNames
        End Get
    End Property
    ''' <summary>Returns user name or sets a user name at Galtarix Imaging log-in.</summary>
    Public Property UserName() As String Implements IReleaseSetupDataNet.UserName
        Get
            CheckDisposed()
            Return _setupData.UserName
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _setupData.UserName = Value
        End Set
    End Property

End Class
End Namespace
