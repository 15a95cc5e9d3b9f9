' Stand-in for the capture host's type library (Galtarix.ReleaseLib), which can't be had here.
' It declares the host's types that the plug-in calls, and implements them with plain managed
' objects that do the host's work on this machine. Not the host's code.

Namespace Galtarix.ReleaseLib

    ''' <summary>
    ''' Names the plug-in uses for one source kind share one value.
    ''' </summary>
    Public Enum KfxLinkSourceType
        KFX_LINK_SOURCE_NONE = -1
        NONE = -1
        KFX_TEXT_SOURCE = 0
        KFX_REL_TEXTCONSTANT = 0
        KFX_LINK_SOURCE_CONSTANT = 0
        TEXT_CONSTANT = 0
        KFX_REL_INDEXFIELD = 1
        KFX_FIELD_LINK = 1
        KFXLINK_INDEXFIELD = 1
        KFX_LINK_SOURCE_IFLD = 1
        KTE_SRC_INDEXFIELD = 1
        kfxLinkSourceDocument = 1
        KFX_REL_BATCHFIELD = 2
        KFX_XML_LINK = 2
        KFXLINK_BATCHFIELD = 2
        KFX_LINK_SOURCE_BATCH_FIELD = 2
        KTE_SRC_FROMBATCHCLASS = 2
        BATCH_INDEX_FIELD = 2
        KFX_REL_VARIABLE = 3
        KFX_DOC_PROP_LINK = 3
        KFXLINK_BATCHVARIABLE = 3
        KFX_LINK_SOURCE_SCRIPTED = 3
        KTE_SRC_FROMDOCCLASS = 3
        ASCENT_CAPTURE_FIELD = 3
        KFX_LINK_SOURCE_PICKLIST = 4
        kfxLinkSourceAPI = 5
        UNKNOWN = 6
    End Enum

    Public Enum KfxReturnValue
        KFX_REL_SUCCESS = 0
        KFX_REL_CMP_SUCCESS = 0
        kfxReturnOK = 0
        kfxReturnCheckFailed = 1
        kfxReturnIllegalRequest = 2
        KFX_REL_ERR_UNEXPECTED_COMPONENT_ERROR = 3
        KFX_REL_INDEX_CONSISTENCY_CHECK_ERR = 4
    End Enum

    Public Enum KfxActionValue
        kfxActionPostLoad = 1
        kfxActionPreUnload = 2
        kfxActionPreSave = 3
        kfxActionUpgrade = 4
        kfxActionFieldInsert = 5
        kfxActionFieldDelete = 6
        kfxActionFieldRename = 7
        kfxActionCopyFieldAdd = 8
        kfxActionCopyFieldDelete = 9
        kfxActionCopyFieldRename = 10
        kfxActionDestinationFieldInsert = 11
        kfxActionDestinationFieldDelete = 12
        kfxActionDestinationFieldRename = 13
    End Enum

    Public Enum KfxInfoReturnValue
        KFX_ERROR = 1
    End Enum

    Public Enum KfxStorageType
        KFX_STORAGE_NONE = 0
    End Enum

    Public Enum KfxIndexFieldType
        KFX_STRING = 0
    End Enum

    Public Enum KfxTextFileType
        KFX_TEXT = 0
    End Enum

#Region "Items"

    Public Interface ICustomProperty
        Function _Init(ByVal pProperty As Object, ByVal pRelSetup As Object, ByVal Name As String, ByVal Value As String) As KfxReturnValue
        Property _Property() As Integer
        ReadOnly Property Name() As String
        Property Value() As String
    End Interface

    Public Interface IIndexField
        Function _Init(ByVal Name As String, ByVal Type As KfxIndexFieldType, ByVal FieldID As Integer, ByVal bstrFieldTypeName As String, ByVal bstrFieldTypeDescription As String, ByVal nFieldTypeLength As Short, ByVal nFieldTypePrecision As Short, ByVal nFieldTypeScale As Short, ByVal TableName As String, ByVal FolderClassName As String, ByVal FolderIndexFieldName As String) As KfxReturnValue
        ReadOnly Property FieldID() As Integer
        ReadOnly Property FieldTypeDescription() As String
        ReadOnly Property FieldTypeLength() As Short
        ReadOnly Property FieldTypeName() As String
        ReadOnly Property FieldTypePrecision() As Short
        ReadOnly Property FieldTypeScale() As Short
        ReadOnly Property FolderClassName() As String
        ReadOnly Property FolderIndexFieldName() As String
        ReadOnly Property Name() As String
        ReadOnly Property TableName() As String
        ReadOnly Property Type() As KfxIndexFieldType
    End Interface

    Public Interface IBatchField
        Sub _Init(ByVal Name As String, ByVal Type As KfxIndexFieldType)
        ReadOnly Property Name() As String
        ReadOnly Property Type() As KfxIndexFieldType
    End Interface

    Public Interface ILink
        Function _Init(ByVal AbsLink As Object, ByVal Source As String, ByVal SourceType As KfxLinkSourceType, ByVal Destination As String) As KfxReturnValue
        Property _Link() As Object
        ReadOnly Property Destination() As String
        Property Source() As String
        Property SourceType() As KfxLinkSourceType
    End Interface

    Public Interface Link
        Inherits ILink
    End Interface

    Public Interface IImageFile
        Property CopiedFileName() As String
        Sub _Init(ByVal Name As String, ByVal Type As Integer, Optional ByVal Directory As String = "", Optional ByVal DestName As String = "", Optional ByVal Extension As String = "")
        Sub Copy(Optional ByVal Directory As String = "")
        Sub Delete(Optional ByVal Directory As String = "")
        ReadOnly Property FileName() As String
        ReadOnly Property ImageType() As Integer
        ReadOnly Property NonImageFileExtension() As String
        ReadOnly Property RawOriginalFileName() As String
    End Interface

    Public Interface ITextFile
        Sub _Init(ByVal FileName As String, ByVal FileType As KfxTextFileType, Optional ByVal Directory As String = "", Optional ByVal UID As Integer = -1)
        Sub Copy(Optional ByVal Directory As String = "")
        Sub Delete(Optional ByVal Directory As String = "")
        ReadOnly Property FileName() As String
        ReadOnly Property FileType() As KfxTextFileType
    End Interface

    Public Interface TextFile
        Inherits ITextFile
    End Interface

    ''' <summary>
    ''' One item class serves every item kind the host hands out: a name with a value, a field,
    ''' a link or a page.
    ''' </summary>
    Public Class HostItem
        Implements ICustomProperty, IIndexField, IBatchField, Link, IImageFile

        Private m_strName As String
        Private m_strValue As String
        Private m_strFolderClass As String
        Private m_strFolderField As String
        Private m_eSourceType As KfxLinkSourceType
        Private m_strCopiedFileName As String

        Public Sub New(ByVal strName As String, ByVal strValue As String, Optional ByVal strFolderClass As String = "", Optional ByVal eSourceType As KfxLinkSourceType = KfxLinkSourceType.NONE, Optional ByVal strFolderField As String = "")
            m_strName = strName
            m_strValue = strValue
            m_strFolderClass = strFolderClass
            m_strFolderField = strFolderField
            m_eSourceType = eSourceType
        End Sub

        Public ReadOnly Property Name() As String Implements ICustomProperty.Name, IIndexField.Name, IBatchField.Name, ILink.Destination, IImageFile.FileName, IImageFile.RawOriginalFileName
            Get
                Return m_strName
            End Get
        End Property

        Public Property Value() As String Implements ICustomProperty.Value, ILink.Source
            Get
                Return m_strValue
            End Get
            Set(ByVal strValue As String)
                m_strValue = strValue
            End Set
        End Property

        Public ReadOnly Property FolderClassName() As String Implements IIndexField.FolderClassName
            Get
                Return m_strFolderClass
            End Get
        End Property

        Public ReadOnly Property FolderIndexFieldName() As String Implements IIndexField.FolderIndexFieldName
            Get
                Return m_strFolderField
            End Get
        End Property

        Public Property SourceType() As KfxLinkSourceType Implements ILink.SourceType
            Get
                Return m_eSourceType
            End Get
            Set(ByVal eValue As KfxLinkSourceType)
                m_eSourceType = eValue
            End Set
        End Property

        Public Property CopiedFileName() As String Implements IImageFile.CopiedFileName
            Get
                Return m_strCopiedFileName
            End Get
            Set(ByVal strValue As String)
                m_strCopiedFileName = strValue
            End Set
        End Property

        ''' <summary>
        ''' Copies this page into the folder and keeps the copy's path.
        ''' </summary>
        Public Sub Copy(Optional ByVal Directory As String = "") Implements IImageFile.Copy
            m_strCopiedFileName = IO.Path.Combine(Directory, IO.Path.GetFileName(m_strName))
            IO.File.Copy(m_strName, m_strCopiedFileName, True)
        End Sub

        Public Sub Delete(Optional ByVal Directory As String = "") Implements IImageFile.Delete
            IO.File.Delete(IO.Path.Combine(Directory, IO.Path.GetFileName(m_strName)))
        End Sub

#Region "Members the host sets up itself"
        Private Function InitProperty(ByVal pProperty As Object, ByVal pRelSetup As Object, ByVal Name As String, ByVal Value As String) As KfxReturnValue Implements ICustomProperty._Init
            m_strName = Name
            m_strValue = Value
            Return KfxReturnValue.KFX_REL_SUCCESS
        End Function
        Private Function InitField(ByVal Name As String, ByVal Type As KfxIndexFieldType, ByVal FieldID As Integer, ByVal bstrFieldTypeName As String, ByVal bstrFieldTypeDescription As String, ByVal nFieldTypeLength As Short, ByVal nFieldTypePrecision As Short, ByVal nFieldTypeScale As Short, ByVal TableName As String, ByVal FolderClassName As String, ByVal FolderIndexFieldName As String) As KfxReturnValue Implements IIndexField._Init
            m_strName = Name
            m_strFolderClass = FolderClassName
            m_strFolderField = FolderIndexFieldName
            Return KfxReturnValue.KFX_REL_SUCCESS
        End Function
        Private Sub InitBatchField(ByVal Name As String, ByVal Type As KfxIndexFieldType) Implements IBatchField._Init
            m_strName = Name
        End Sub
        Private Function InitLink(ByVal AbsLink As Object, ByVal Source As String, ByVal SourceType As KfxLinkSourceType, ByVal Destination As String) As KfxReturnValue Implements ILink._Init
            m_strName = Destination
            m_strValue = Source
            m_eSourceType = SourceType
            Return KfxReturnValue.KFX_REL_SUCCESS
        End Function
        Private Sub InitImage(ByVal Name As String, ByVal Type As Integer, Optional ByVal Directory As String = "", Optional ByVal DestName As String = "", Optional ByVal Extension As String = "") Implements IImageFile._Init
            m_strName = Name
        End Sub
        Private Property ItemID() As Integer Implements ICustomProperty._Property
        Private Property LinkID() As Object Implements ILink._Link
        Private ReadOnly Property FieldID() As Integer Implements IIndexField.FieldID
            Get
                Return 0
            End Get
        End Property
        Private ReadOnly Property FieldText() As String Implements IIndexField.FieldTypeDescription, IIndexField.FieldTypeName, IIndexField.TableName, IImageFile.NonImageFileExtension
            Get
                Return String.Empty
            End Get
        End Property
        Private ReadOnly Property FieldSize() As Short Implements IIndexField.FieldTypeLength, IIndexField.FieldTypePrecision, IIndexField.FieldTypeScale
            Get
                Return 0
            End Get
        End Property
        Private ReadOnly Property FieldType() As KfxIndexFieldType Implements IIndexField.Type, IBatchField.Type
            Get
                Return KfxIndexFieldType.KFX_STRING
            End Get
        End Property
        Private ReadOnly Property ImageType() As Integer Implements IImageFile.ImageType
            Get
                Return 0
            End Get
        End Property
#End Region
    End Class

#End Region

#Region "Collections"

    ''' <summary>
    ''' A 1-based collection of host items, found by position or by name.
    ''' </summary>
    Public Class HostItems
        Implements IEnumerable

        Protected m_oItems As New List(Of HostItem)

        Public ReadOnly Property Count() As Integer
            Get
                Return m_oItems.Count
            End Get
        End Property

        Public Property [ReadOnly]() As Integer

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_oItems.GetEnumerator()
        End Function

        Default Public ReadOnly Property Item(ByVal key As Object) As HostItem
            Get
                If TypeOf key Is String Then
                    Dim oFound As HostItem = m_oItems.Find(Function(o) o.Name = CStr(key))
                    If oFound Is Nothing Then Throw New ArgumentException("No item named " & CStr(key))
                    Return oFound
                End If
                Return m_oItems(Convert.ToInt32(key) - 1)
            End Get
        End Property

        Public Sub Remove(ByVal key As Object)
            m_oItems.Remove(Item(key))
        End Sub

        Public Sub RemoveAll()
            m_oItems.Clear()
        End Sub

        Friend Sub AddItem(ByVal oItem As HostItem)
            m_oItems.Add(oItem)
        End Sub
    End Class

    Public Class CustomProperties
        Inherits HostItems

        Public Sub Add(ByVal name As String, ByVal value As String)
            If m_oItems.Exists(Function(o) o.Name = name) Then Throw New ArgumentException("Custom property exists: " & name)
            AddItem(New HostItem(name, value))
        End Sub
    End Class

    Public Class IndexFields
        Inherits HostItems
    End Class

    Public Class BatchFields
        Inherits HostItems
    End Class

    Public Class Links
        Inherits HostItems

        Public Sub Add(ByVal source As String, ByVal sourceType As KfxLinkSourceType, ByVal destination As String)
            AddItem(New HostItem(destination, source, eSourceType:=sourceType))
        End Sub
    End Class

    ''' <summary>
    ''' The document's pages.
    ''' </summary>
    Public Class ImageFiles
        Inherits HostItems

        Public Sub Add(ByVal Item As IImageFile, ByVal Key As String)
            AddItem(New HostItem(Item.FileName, Nothing))
        End Sub

        ''' <summary>
        ''' Writes every page into the folder as a .tif file.
        ''' </summary>
        Public Sub Copy(ByVal Directory As String, ByVal ImageType As Integer)
            For Each oPage As HostItem In m_oItems
                oPage.Copy(Directory)
            Next
        End Sub

        Public Sub Delete(ByVal Directory As String)
            For Each oPage As HostItem In m_oItems
                oPage.Delete(Directory)
            Next
        End Sub

        Public ReadOnly Property ContainsNonImageFile() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property NonImageFilesReleasedDirectory() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ReleasedDirectory() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ReleasedToDirectory() As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The document's text files: the sample batch class has none.
    ''' </summary>
    Public Class TextFiles
        Inherits HostItems

        Public Sub Add(ByVal Item As TextFile, ByVal Key As String)
            Throw New NotSupportedException("The stand-in host keeps no text files.")
        End Sub

        Public Sub Copy(ByVal Directory As String)
        End Sub

        Public Sub Delete(ByVal Directory As String)
        End Sub
    End Class

    ''' <summary>
    ''' One stored link with the document's value for its source.
    ''' </summary>
    Public Class Value
        Public ReadOnly Property SourceName() As String
        Public ReadOnly Property Destination() As String
        Public ReadOnly Property SourceType() As KfxLinkSourceType
        Public ReadOnly Property Value() As String

        Public Sub New(ByVal oLink As ILink, ByVal strValue As String)
            SourceName = oLink.Source
            Destination = oLink.Destination
            SourceType = oLink.SourceType
            Value = strValue
        End Sub
    End Class

    Public Class Values
        Implements IEnumerable

        Private m_oValues As New List(Of Value)

        Public ReadOnly Property Count() As Integer
            Get
                Return m_oValues.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As Object) As Value
            Get
                If TypeOf key Is String Then Return m_oValues.Find(Function(o) o.Destination = CStr(key))
                Return m_oValues(Convert.ToInt32(key) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_oValues.GetEnumerator()
        End Function

        Friend Sub Add(ByVal oValue As Value)
            m_oValues.Add(oValue)
        End Sub
    End Class

#End Region

End Namespace
