Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
''' <summary>
''' Wraps IReleaseData and owns four child wrappers built from it. The properties hand out these
''' owned instances, not copies. Callers should not dispose them, and they throw once this object is
''' disposed or IReleaseData is reassigned.
''' </summary>
Friend Class ReleaseDataAdapter
    Implements IReleaseDataNet, IDisposable

    ''' <summary>
    ''' This is the source of all four child wrappers; assigning a new value through IReleaseData
    ''' rebuilds them.
    ''' </summary>
    Private _releaseData As Galtarix.ReleaseLib.IReleaseData

    Private _imageFilesAdapter As ImageFilesAdapter
    Private _valuesAdapter As ValuesAdapter
    Private _customPropertiesAdapter As CustomPropertiesAdapter
    Private _textFilesAdapter As TextFilesAdapter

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
    ''' This is idempotent. Children are disposed before the parent COM object is released, so no
    ''' child wrapper outlives the data it was read from.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            _customPropertiesAdapter.Dispose()
            _imageFilesAdapter.Dispose()
            _textFilesAdapter.Dispose()
            _valuesAdapter.Dispose()
            ComDisposer.Release(_releaseData)
        Else
            ' With bDisposing False neither the children nor the COM object are touched; the miss
            ' is only logged.
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    ''' <summary>
    ''' releaseData must not be Nothing: reading CustomProperties throws NullReferenceException
    ''' before any wrapper exists. Each child wraps the collection returned at this moment.
    ''' </summary>
    Public Sub New(ByVal releaseData As Galtarix.ReleaseLib.IReleaseData)
        Me._releaseData = releaseData
        Me._customPropertiesAdapter = New CustomPropertiesAdapter(Me._releaseData.CustomProperties)
        Me._imageFilesAdapter = New ImageFilesAdapter(Me._releaseData.ImageFiles)
        Me._textFilesAdapter = New TextFilesAdapter(Me._releaseData.TextFiles)
        Me._valuesAdapter = New ValuesAdapter(Me._releaseData.Values)
    End Sub

    ''' <summary>The underlying RL IReleaseData interface.</summary>
    Public Property IReleaseData() As Galtarix.ReleaseLib.IReleaseData
        Get
            CheckDisposed()
            Return _releaseData
        End Get
        Set(ByVal Value As Galtarix.ReleaseLib.IReleaseData)
            CheckDisposed()
            ' The field is replaced first so the rebuilt wrappers below read the new data. Passing
            ' Nothing throws at the first rebuild, after the old custom-properties wrapper has
            ' already been disposed.
            _releaseData = Value
            ' Disposing the old wrapper before replacing it makes earlier references to it throw
            ' ObjectDisposedException rather than read the previous data.
            If _customPropertiesAdapter IsNot Nothing Then
                _customPropertiesAdapter.Dispose()
            End If
            _customPropertiesAdapter = New CustomPropertiesAdapter(Me._releaseData.CustomProperties)
            If _imageFilesAdapter IsNot Nothing Then
                _imageFilesAdapter.Dispose()
            End If
            _imageFilesAdapter = New ImageFilesAdapter(Me._releaseData.ImageFiles)
            If _textFilesAdapter IsNot Nothing Then
                _textFilesAdapter.Dispose()
            End If
            _textFilesAdapter = New TextFilesAdapter(Me._releaseData.TextFiles)
            If _valuesAdapter IsNot Nothing Then
                _valuesAdapter.Dispose()
            End If
            _valuesAdapter = New ValuesAdapter(Me._releaseData.Values)
        End Set
    End Property

    ''' <summary>Returns a string that contains description of the current System Batch Class</summary>
    Public ReadOnly Property BatchClassDescription() As String Implements IReleaseDataNet.BatchClassDescription
        Get
            CheckDisposed()
            Return _releaseData.BatchClassDescription
        End Get
    End Property
    ''' <summary>Returns a unique system batch class ID.</summary>
    Public ReadOnly Property BatchClassID() As Integer Implements IReleaseDataNet.BatchClassID
        Get
            CheckDisposed()
            Return _releaseData.BatchClassID
        End Get
    End Property
    ''' <summary>Returns the current system Batch Class name.</summary>
    Public ReadOnly Property BatchClassName() As String Implements IReleaseDataNet.BatchClassName
        Get
            CheckDisposed()
            Return _releaseData.BatchClassName
        End Get
    End Property
    ''' <summary>Returns a description of the current Batch.</summary>
    Public ReadOnly Property BatchDescription() As String Implements IReleaseDataNet.BatchDescription
        Get
            CheckDisposed()
            Return _releaseData.BatchDescription
        End Get
    End Property
    ''' <summary>Returns a name of the current Batch.</summary>
    Public ReadOnly Property BatchName() As String Implements IReleaseDataNet.BatchName
        Get
            CheckDisposed()
            Return _releaseData.BatchName
        End Get
    End Property
    ''' <summary>Returns a database connect string.</summary>
    Public ReadOnly Property ConnectString() As String Implements IReleaseDataNet.ConnectString
        Get
            CheckDisposed()
            Return _releaseData.ConnectString
        End Get
    End Property
    ''' <summary>Returns value that specifies the use of multiple document sites at release.</summary>
    Public ReadOnly Property ContextID() As Integer Implements IReleaseDataNet.ContextID
        Get
            CheckDisposed()
            Return _releaseData.ContextID
        End Get
    End Property
    ''' <summary>Copies the Galtarix PDF File to the Galtarix Imaging Release Directory.</summary>
    Public Sub CopyGaltarixPDFFile() Implements IReleaseDataNet.CopyGaltarixPDFFile
        ' Throws after disposal like every other member here; only LogError is exempt.
        CheckDisposed()
        _releaseData.CopyGaltarixPDFFile()
    End Sub
    ''' <summary>Copies a Galtarix PDF File into the Path Name parameter.</summary>
    Public Sub CopyGaltarixPDFFileToPath(ByVal pathName As String) Implements IReleaseDataNet.CopyGaltarixPDFFileToPath
        CheckDisposed()
        _releaseData.CopyGaltarixPDFFileToPath(pathName)
    End Sub
    ''' <summary>An implementation of the ICustomProperties interface.</summary>
    Public ReadOnly Property ICustomPropertiesNet() As ICustomPropertiesNet Implements IReleaseDataNet.ICustomPropertiesNet
        Get
            ' Returns the owned wrapper rather than a copy. Disposing it from outside would break
            ' later use through this object.
            CheckDisposed()
            Return _customPropertiesAdapter
        End Get
    End Property
    ''' <summary>Returns a unique document class ID.</summary>
    Public ReadOnly Property DocClassID() As Integer Implements IReleaseDataNet.DocClassID
        Get
            CheckDisposed()
            Return _releaseData.DocClassID
        End Get
    End Property
    ''' <summary>Returns the current document class name.</summary>
    Public ReadOnly Property DocClassName() As String Implements IReleaseDataNet.DocClassName
        Get
            CheckDisposed()
            Return _releaseData.DocClassName
        End Get
    End Property
    ''' <summary>
    ''' Returns an xml string from the Document Custom Storage
    ''' </summary>
    ''' <param name="name">The name of the xml string to return.</param>
    ''' <returns>An xml string</returns>
    Public Property DocumentCustomStorageString(ByVal name As String) As String
        Get
            CheckDisposed()
            Return _releaseData.DocumentCustomStorageString(name)
        End Get
        Set(value As String)
            CheckDisposed()
            _releaseData.DocumentCustomStorageString(name) = value
        End Set
    End Property
    ''' <summary>This function closes reserving database connection.</summary>
    ''' <remarks>The function is for use only after calling the FileSetup function.</remarks>
    Public Sub DoneWithContext() Implements IReleaseDataNet.DoneWithContext
        ' Throws ObjectDisposedException after disposal, so the context must be closed before this
        ' object is disposed.
        CheckDisposed()
        _releaseData.DoneWithContext()
    End Sub
    ''' <summary>Returns a name of the common image file folder following database field set up.</summary>
    Public ReadOnly Property ImageFilePath() As String Implements IReleaseDataNet.ImageFilePath
        Get
            CheckDisposed()
            Return _releaseData.ImageFilePath
        End Get
    End Property
    ''' <summary>Represents an implementaion of IImageFiles interface.</summary>
    Public ReadOnly Property IImageFilesNet() As IImageFilesNet Implements IReleaseDataNet.IImageFilesNet
        Get
            CheckDisposed()
            ' This is the owned wrapper; it becomes disposed, not refreshed, when IReleaseData is
            ' reassigned.
            Return _imageFilesAdapter
        End Get
    End Property
    ''' <summary>Returns the name of the Galtarix PDF File.</summary>
    Public ReadOnly Property GaltarixPDFFileName() As String Implements IReleaseDataNet.GaltarixPDFFileName
        Get
            CheckDisposed()
            Return _releaseData.GaltarixPDFFileName
        End Get
    End Property
    ''' <summary>Returns the path to the Galtarix PDF File.</summary>
    Public ReadOnly Property GaltarixPDFPath() As String Implements IReleaseDataNet.GaltarixPDFPath
        Get
            CheckDisposed()
            Return _releaseData.GaltarixPDFPath
        End Get
    End Property
    ''' <summary>Returns true if the Galtarix PDF Release Script is enabled and false if it is not enabled. </summary>
    Public ReadOnly Property GaltarixPDFReleaseScriptEnabled() As Boolean Implements IReleaseDataNet.GaltarixPDFReleaseScriptEnabled
        Get
            CheckDisposed()
            Return _releaseData.GaltarixPDFReleaseScriptEnabled
        End Get
    End Property
    ''' <summary>Writes a log entry for the release process in the Viewer.</summary>
    ''' <remarks>This function allows designating parameters like a message type, message line number and module name
    ''' to an entry. Warning: the first parameter's name is err1, NOT err.</remarks>
    Public Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer) Implements IReleaseDataNet.LogError
        ' Skips instead of throwing after disposal, so error paths can call it without raising
        ' ObjectDisposedException. The log entry is then dropped silently.
        If Not _disposed Then
            _releaseData.LogError(err1, err2, err3, errorMessage, codeModule, lineNumber)
        End If
    End Sub
    ''' <summary>Returns an Open/Release application name.</summary>
    Public ReadOnly Property Name() As String Implements IReleaseDataNet.Name
        Get
            CheckDisposed()
            Return _releaseData.Name
        End Get
    End Property
    ''' <summary>Returns a password entered at Galtarix Imaging login.</summary>
    Public ReadOnly Property Password() As String Implements IReleaseDataNet.Password
        Get
            CheckDisposed()
            Return _releaseData.Password
        End Get
    End Property
    ''' <summary>
    ''' Returns a RepositoryDocumentID.
    ''' </summary>
    ''' <value>New RepositoryDocumentID.</value>
    Public Property RepositoryDocumentID() As String Implements IReleaseDataNet.RepositoryDocumentID
        Get
            CheckDisposed()
            Return _releaseData.RepositoryDocumentID
        End Get
        Set(ByVal Value As String)
            CheckDisposed()
            _releaseData.RepositoryDocumentID = Value
        End Set
    End Property
    ''' <summary>Returns a row separator for formatting the Values collection.</summary>
    ''' <remarks>For example CommaSeperate = True returns a comma as a row separator.</remarks>
    Public ReadOnly Property RowSeparator() As String Implements IReleaseDataNet.RowSeparator
        Get
            CheckDisposed()
            Return _releaseData.RowSeparator
        End Get
    End Property
    ''' <summary>Sends a message to Viewer while releasing a batch.</summary>
    Public Sub SendMessage(ByVal messageString As String, ByVal errorNumber As Integer, ByVal infoRet As Galtarix.ReleaseLib.KfxInfoReturnValue) Implements IReleaseDataNet.SendMessage
        ' The message, number and return-value enum are forwarded to COM unchanged.
        CheckDisposed()
        _releaseData.SendMessage(messageString, errorNumber, infoRet)
    End Sub
    Public ReadOnly Property ServicePackVersion() As Integer Implements IReleaseDataNet.ServicePackVersion
        Get
            CheckDisposed()
            Return _releaseData.ServicePackVersion
        End Get
    End Property
    ''' <summary>Specifies the screen that will be released.</summary>
    ''' <remarks>This function is needed when the multiple sites feature is used. Before any releasing process,
    ''' a site context should be set.</remarks>
    Public Sub SetContext(ByVal contextID As Integer) Implements IReleaseDataNet.SetContext
        CheckDisposed()
        ' contextID is passed to COM without any range check.
        _releaseData.SetContext(contextID)
    End Sub
    ''' <summary>Returns the Storage Type.</summary>
    ''' <remarks>The possible values are:
    ''' D KfxLogical - Logical Text Files
    ''' D KfxSequential - Sequential Text File.</remarks>
    Public ReadOnly Property StorageType() As Galtarix.ReleaseLib.KfxStorageType Implements IReleaseDataNet.StorageType
        Get
            CheckDisposed()
            Return _releaseData.StorageType
        End Get
    End Property
    ''' <summary>Returns a table name.</summary>
    ''' <remarks>This property is used when either IAEF, IDM, OCR or PLM Export activities are applied.</remarks>
    Public ReadOnly Property TableName() As String Implements IReleaseDataNet.TableName
        Get
            CheckDisposed()
            Return _releaseData.TableName
        End Get
    End Property
    ''' <summary>Returns a name of the folder for text files, following database field set up.</summary>
    Public ReadOnly Property TextFilePath() As String Implements IReleaseDataNet.TextFilePath
        Get
            CheckDisposed()
            Return _releaseData.TextFilePath
        End Get
    End Property
    ''' <summary>Represents an implementaion of ITextFiles interface.</summary>
    Public ReadOnly Property ITextFilesNet() As ITextFilesNet Implements IReleaseDataNet.ITextFilesNet
        Get
            CheckDisposed()
            ' This is the owned wrapper; reassigning IReleaseData disposes it and creates a new
            ' one.
            Return _textFilesAdapter
        End Get
    End Property
    ''' <summary>Returns a Unique Document ID number.</summary>
    Public ReadOnly Property UniqueDocumentID() As Integer Implements IReleaseDataNet.UniqueDocumentID
        Get
            CheckDisposed()
            Return _releaseData.UniqueDocumentID
        End Get
    End Property
    ''' <summary>Returns an original file name.</summary>
    Public ReadOnly Property UseOriginalFileNames() As Integer Implements IReleaseDataNet.UseOriginalFileNames
        Get
            CheckDisposed()
            Return _releaseData.UseOriginalFileNames
        End Get
    End Property
    ''' <summary>Returns a user name entered at Galtarix Imaging login.</summary>
    Public ReadOnly Property UserName() As String Implements IReleaseDataNet.UserName
        Get
            CheckDisposed()
            Return _releaseData.UserName
        End Get
    End Property
    ''' <summary>Represents an implementation of CValues interface.</summary>
    Public ReadOnly Property IValuesNet() As IValuesNet Implements IReleaseDataNet.IValuesNet
        Get
            CheckDisposed()
            ' This is the owned wrapper; disposing this object disposes it along with any value
            ' wrappers it holds.
            Return _valuesAdapter
        End Get
    End Property

End Class
End Namespace
