' Declares the .NET-side contracts for release work: an image type enum, collections for image
' files, text files, custom properties, index fields, batch fields, links and values, and two
' top-level interfaces for document release data and release setup data. Code reaches each
' collection through a property on one of the two top-level interfaces and walks it with
' GetEnumerator, which is enough for For Each to work on it. The two exception interfaces let a
' handler pull log text and an offending item from an error without knowing its concrete class.
Imports Galtarix.ReleaseLib


Namespace TAPCommon.TAPLib
' internal type definitions

    Enum AC_IMAGE_TYPE
        ''' <summary>
        ''' NONE is the default for the optional ImageType argument of IImageFilesNet.Copy. The
        ''' other values match TAP_IMAGE_FORMAT in TAPConstants one for one (0 to 15, 200, 995 to
        ''' 999), so a CType between the two enums keeps the meaning; only the none value differs,
        ''' -1 here against 10000 there.
        ''' </summary>
        NONE = -1
        MTIFF_G4 = 0
        MTIFF_G31D = 1
        MTIFF_RAW = 2
        MTIFF_G32D = 3
        MTIFF_TIFF2 = 4
        MTIFF_JPEG = 5
        TIFF_G4 = 6
        TIFF_G31D = 7
        TIFF_RAW = 8
        TIFF_G32D = 9
        TIFF_TIFF2 = 10
        TIFF_JPEG = 11
        PCX_PACKBYTES = 12
        BMP_PACKDIB = 13
        JPG_JPEG = 14
        CALS_G4 = 15

        GALTARIX_PDF = 200

        PDF_SINGLE = 995
        PDF_MULTI = 996
        PDF_JPEG = 997
        PDF_PCX = 998
        PDF = 999
    End Enum

' interface for the imagefiles collection
    Interface IImageFilesNet

        Sub Add(ByVal Item As IImageFile, ByVal Key As String)
        ''' <summary>
        ''' ContainsNonImageFile, IsReadOnly and ReleasedToDirectory are typed Integer rather than
        ''' Boolean, so implementers return numbers and callers have to compare numbers.
        ''' </summary>
        ReadOnly Property ContainsNonImageFile() As Integer
        ''' <summary>
        ''' Both arguments are optional; a call with neither passes an empty directory string and
        ''' AC_IMAGE_TYPE.NONE.
        ''' </summary>
        Sub Copy(Optional ByVal Directory As String = "", Optional ByVal ImageType As AC_IMAGE_TYPE = AC_IMAGE_TYPE.NONE)
        ReadOnly Property Count() As Integer
        Sub Delete(Optional ByVal Directory As String = "")

        ' net additions 
        Function GetEnumerator() As IEnumerator

        ReadOnly Property NonImageFilesReleasedDirectory() As String
        Property IsReadOnly() As Integer
        ReadOnly Property ReleasedDirectory() As String
        ReadOnly Property ReleasedToDirectory() As Integer
        Sub Remove(ByVal Key As Object)

    End Interface

' interface for the custom properties list
    Interface ICustomPropertiesNet

        ' net additions 
        '	adding
        Sub Add(ByVal name As String, ByVal value As String)

        ReadOnly Property Count() As Integer

        ' removing
        Sub Remove(ByVal key As Object)

        Sub RemoveAll()

        ' Iterating Item
        Function GetEnumerator() As IEnumerator

    End Interface

    Interface IIndexFieldsNet

        ReadOnly Property Count() As Integer
        ''' <summary>
        ''' The key is typed Object, so this one default property can take more than one kind of key
        ''' and lets callers write fields(key) without naming Item.
        ''' </summary>
        Default ReadOnly Property Item(ByVal key As Object) As IIndexField

        ' net additions 
        Function GetEnumerator() As IEnumerator
    End Interface


    Interface IBatchFieldsNet

        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal key As Object) As IBatchField

        ' net additions 
        Function GetEnumerator() As IEnumerator

    End Interface

    Interface ILinksNet

        ''' <summary>
        ''' A link is added from three parts (source text, source type and destination name), not
        ''' from a ready-made ILink, although Item hands back ILink objects.
        ''' </summary>
        Sub Add(ByVal source As String, ByVal sourceType As KfxLinkSourceType, ByVal destination As String)
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal key As Object) As ILink
        Function GetEnumerator() As IEnumerator
        Property IsReadOnly() As Integer
        Sub Remove(ByVal key As Object)
        Sub RemoveAll()

    End Interface

    ''' <summary>
    ''' Details is the single member a logger needs, so any exception that implements this interface
    ''' can be logged the same way.
    ''' </summary>
    Interface ILoggableException

        ReadOnly Property Details() As String

    End Interface

    ''' <summary>
    ''' Inheriting ILoggableException means any offending-item exception also supplies Details.
    ''' </summary>
    Interface IOffendingItemException
        Inherits ILoggableException

        ReadOnly Property OffendingItemName() As String
        ReadOnly Property OffendingItemID() As String

    End Interface

    ''' <summary>
    ''' On this interface every value property except RepositoryDocumentID is ReadOnly, while
    ''' IReleaseSetupDataNet makes several of the same names (ConnectString, Name, Password,
    ''' TableName and others) writable.
    ''' </summary>
    Interface IReleaseDataNet

        ReadOnly Property BatchClassDescription() As String
        ReadOnly Property BatchClassID() As Integer
        ReadOnly Property BatchClassName() As String
        ReadOnly Property BatchDescription() As String
        ReadOnly Property BatchName() As String
        ReadOnly Property ConnectString() As String
        ReadOnly Property ContextID() As Integer
        Sub CopyGaltarixPDFFile()
        Sub CopyGaltarixPDFFileToPath(ByVal pathName As String)
        ReadOnly Property DocClassID() As Integer
        ReadOnly Property DocClassName() As String
        Sub DoneWithContext()
        ReadOnly Property ImageFilePath() As String
        ''' <summary>
        ''' Each collection property is named after its own interface type, so call sites read as
        ''' data.IImageFilesNet.Count; VB allows a property to share its type's name.
        ''' </summary>
        ReadOnly Property ICustomPropertiesNet() As ICustomPropertiesNet
        ReadOnly Property IImageFilesNet() As IImageFilesNet
        ReadOnly Property ITextFilesNet() As ITextFilesNet
        ReadOnly Property IValuesNet() As IValuesNet
        ReadOnly Property GaltarixPDFFileName() As String
        ReadOnly Property GaltarixPDFPath() As String
        ReadOnly Property GaltarixPDFReleaseScriptEnabled() As Boolean
        ''' <summary>
        ''' The signature matches IReleaseSetupDataNet.LogError: three integer codes, the message, a
        ''' module name and a line number.
        ''' </summary>
        Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer)
        ReadOnly Property Name() As String
        ReadOnly Property Password() As String
        Property RepositoryDocumentID() As String
        ReadOnly Property RowSeparator() As String
        Sub SendMessage(ByVal messageString As String, ByVal errorNumber As Integer, ByVal infoRet As KfxInfoReturnValue)
        ReadOnly Property ServicePackVersion() As Integer
        Sub SetContext(ByVal ContextID As Integer)
        ReadOnly Property StorageType() As KfxStorageType
        ReadOnly Property TableName() As String
        ReadOnly Property TextFilePath() As String
        ReadOnly Property UniqueDocumentID() As Integer
        ReadOnly Property UseOriginalFileNames() As Integer
        ReadOnly Property UserName() As String

    End Interface

    ''' <summary>
    ''' This is the setup-side counterpart of IReleaseDataNet; it adds writable settings, Apply and
    ''' Refresh, and access to batch fields, index fields and links.
    ''' </summary>
    Interface IReleaseSetupDataNet

        Property _Separators() As Integer
        Sub Apply()
        ReadOnly Property BatchClassDescription() As String
        ReadOnly Property BatchClassID() As Integer
        ReadOnly Property BatchClassName() As String
        ReadOnly Property BatchClassSupportsNonImageFiles() As Integer
        ReadOnly Property IBatchFieldsNet() As IBatchFieldsNet
        ''' <summary>
        ''' BatchVariableNames and ImageTypes are typed Object, so callers must cast them to the
        ''' type they expect.
        ''' </summary>
        ReadOnly Property BatchVariableNames() As Object
        Property ConnectString() As String
        ReadOnly Property ICustomPropertiesNet() As ICustomPropertiesNet
        ReadOnly Property DocClassID() As Integer
        ReadOnly Property DocClassName() As String
        ReadOnly Property ExternalBatchClassID() As Integer
        Property ImageFilePath() As String
        Property ImageType() As AC_IMAGE_TYPE
        ReadOnly Property ImageTypes() As Object
        ReadOnly Property IIndexFieldsNet() As IIndexFieldsNet
        ReadOnly Property GaltarixPDFDocClassEnabled() As Integer
        Property GaltarixPDFPath() As String
        Property GaltarixPDFReleaseScriptEnabled() As Boolean
        ReadOnly Property ILinksNet() As ILinksNet
        Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer)
        Property Name() As String
        ''' <summary>
        ''' The name is bracketed because New is a VB keyword.
        ''' </summary>
        ReadOnly Property [New]() As Integer
        Property Password() As String
        ''' <summary>
        ''' doTransaction is an Integer with default 1, not a Boolean, so a call without arguments
        ''' passes 1.
        ''' </summary>
        Sub Refresh(Optional ByVal doTransaction As Integer = 1)
        ReadOnly Property RowSeparator() As String
        ReadOnly Property ServicePackVersion() As Integer
        Property SkipFirstPage() As Integer
        Property StorageType() As KfxStorageType
        Property TableName() As String
        ReadOnly Property TextFileEnabled() As Integer
        Property TextFilePath() As String
        ReadOnly Property UseOriginalFileNames() As Integer
        Property UserName() As String

    End Interface

    Interface ITextFilesNet

        ''' <summary>
        ''' Add takes the concrete TextFile class, whereas IImageFilesNet.Add takes the IImageFile
        ''' interface.
        ''' </summary>
        Sub Add(ByVal Item As TextFile, ByVal Key As String)
        Sub Copy(Optional ByVal Directory As String = "")
        ReadOnly Property Count() As Integer
        Sub Delete(Optional ByVal Directory As String = "")
        Function GetEnumerator() As IEnumerator
        Sub Remove(ByVal Key As Object)

    End Interface

    ''' <summary>
    ''' Inheriting IDisposable lets a value be used in a Using block, and it obliges every
    ''' implementation to supply Dispose.
    ''' </summary>
    Interface IValueNet
        Inherits IDisposable

        ReadOnly Property SourceName() As String
        ReadOnly Property Destination() As String
        ReadOnly Property Value() As String
        ReadOnly Property SourceType() As KfxLinkSourceType

    End Interface

    ''' <summary>
    ''' Items are found by 1-based position or by destination name.
    ''' </summary>
    Interface IValuesNet

        ReadOnly Property Count() As Integer
        ''' <summary>
        ''' The Object key lets one default property take both kinds of key; the interface has no
        ''' Add or Remove, so callers holding only IValuesNet cannot change its contents.
        ''' </summary>
        Default ReadOnly Property Item(ByVal key As Object) As IValueNet

        Function GetEnumerator() As IEnumerator

    End Interface
End Namespace
