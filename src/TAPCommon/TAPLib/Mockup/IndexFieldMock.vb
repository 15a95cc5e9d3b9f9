' Holds eleven descriptive attributes of one index field as plain fields, read through the
' IIndexField properties. The constructor is the only place that sets all of them together. _Init
' accepts the same values but discards them and reports success, so a mock built by the
' constructor keeps its values if _Init is called later. Every attribute also has a write-only
' ...Test setter, so a test can change one value without building a new mock.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' The .NET implementation of the IIndexField interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class IndexFieldMock
        Implements IIndexField

        ''' <summary>
        ''' Arguments are stored as given with no checks, so Nothing strings and zero or negative
        ''' sizes pass straight through to the properties.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal type As KfxIndexFieldType, ByVal fieldId As Integer, ByVal fieldTypeName As String, ByVal fieldTypeDescription As String, ByVal fieldTypeLength As Short, ByVal fieldTypePrecision As Short, ByVal fieldTypeScale As Short, ByVal tableName As String, ByVal folderClassName As String, ByVal folderIndexFieldName As String)

            _name = name
            _type = type
            _fieldId = fieldId
            _fieldTypeName = fieldTypeName
            _fieldTypeDescription = fieldTypeDescription
            _fieldTypeLength = fieldTypeLength
            _fieldTypePrecision = fieldTypePrecision
            _fieldTypeScale = fieldTypeScale
            _tableName = tableName
            _folderClassName = folderClassName
            _folderIndexFieldName = folderIndexFieldName

        End Sub
        Public Function _Init(ByVal Name As String, ByVal Type As KfxIndexFieldType, ByVal FieldID As Integer, ByVal bstrFieldTypeName As String, ByVal bstrFieldTypeDescription As String, ByVal nFieldTypeLength As Short, ByVal nFieldTypePrecision As Short, ByVal nFieldTypeScale As Short, ByVal TableName As String, ByVal FolderClassName As String, ByVal FolderIndexFieldName As String) As KfxReturnValue Implements IIndexField._Init

            ' None of the arguments are stored; values set by the constructor or the ...Test
            ' setters stay as they were.
            Return KfxReturnValue.KFX_REL_SUCCESS

        End Function

        ''' <summary>
        ''' Each backing field sits just above the pair that exposes it: a read-only property for
        ''' IIndexField and a write-only setter for tests.
        ''' </summary>
        Private _fieldId As Integer

        Public ReadOnly Property FieldID() As Integer Implements IIndexField.FieldID
            Get
                Return _fieldId
            End Get
        End Property

        ''' <summary>
        ''' Each ...Test setter writes straight into the field the interface property reads, so the
        ''' next read sees the change.
        ''' </summary>
        Public WriteOnly Property FieldIDTest() As Integer
            Set(ByVal Value As Integer)
                _fieldId = Value
            End Set
        End Property

        Private _fieldTypeDescription As String

        Public ReadOnly Property FieldTypeDescription() As String Implements IIndexField.FieldTypeDescription

            Get

                Return _fieldTypeDescription

            End Get

        End Property

        Public WriteOnly Property FieldTypeDescriptionTest() As String
            Set(ByVal Value As String)
                _fieldTypeDescription = Value
            End Set
        End Property

        Private _fieldTypeLength As Short

        ''' <summary>
        ''' Length, precision and scale are Short, so the constructor and setters accept any value
        ''' from -32768 to 32767 with no range check.
        ''' </summary>
        Public ReadOnly Property FieldTypeLength() As Short Implements IIndexField.FieldTypeLength

            Get

                Return _fieldTypeLength

            End Get

        End Property

        Public WriteOnly Property FieldTypeLengthTest() As Short
            Set(ByVal Value As Short)
                _fieldTypeLength = Value
            End Set
        End Property

        Private _fieldTypeName As String

        Public ReadOnly Property FieldTypeName() As String Implements IIndexField.FieldTypeName

            Get

                Return _fieldTypeName

            End Get

        End Property

        Public WriteOnly Property FieldTypeNameTest() As String
            Set(ByVal Value As String)
                _fieldTypeName = Value
            End Set
        End Property

        Private _fieldTypePrecision As Short

        Public ReadOnly Property FieldTypePrecision() As Short Implements IIndexField.FieldTypePrecision

            Get

                Return _fieldTypePrecision

            End Get

        End Property

        Public WriteOnly Property FieldTypePrecisionTest() As Short
            Set(ByVal Value As Short)
                _fieldTypePrecision = Value
            End Set
        End Property

        Private _fieldTypeScale As Short

        Public ReadOnly Property FieldTypeScale() As Short Implements IIndexField.FieldTypeScale

            Get

                Return _fieldTypeScale

            End Get

        End Property
        Public WriteOnly Property FieldTypeScaleTest() As Short
            Set(ByVal Value As Short)
                _fieldTypeScale = Value
            End Set
        End Property

        Private _folderClassName As String

        Public ReadOnly Property FolderClassName() As String Implements IIndexField.FolderClassName

            Get

                Return _folderClassName

            End Get

        End Property
        Public WriteOnly Property FolderClassNameTest() As String
            Set(ByVal Value As String)
                _folderClassName = Value
            End Set
        End Property

        Private _folderIndexFieldName As String

        Public ReadOnly Property FolderIndexFieldName() As String Implements IIndexField.FolderIndexFieldName

            Get

                Return _folderIndexFieldName

            End Get

        End Property
        Public WriteOnly Property FolderIndexFieldNameTest() As String
            Set(ByVal Value As String)
                _folderIndexFieldName = Value
            End Set
        End Property

        Private _name As String

        Public ReadOnly Property Name() As String Implements IIndexField.Name

            Get

                Return _name

            End Get

        End Property
        ''' <summary>
        ''' IndexFieldsMock looks fields up by this name, so renaming a stored field changes which
        ''' string key finds it.
        ''' </summary>
        Public WriteOnly Property NameTest() As String
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        Private _tableName As String

        Public ReadOnly Property TableName() As String Implements IIndexField.TableName

            Get

                Return _tableName

            End Get

        End Property
        Public WriteOnly Property TableNameTest() As String
            Set(ByVal Value As String)
                _tableName = Value
            End Set
        End Property

        ''' <summary>
        ''' Any KfxIndexFieldType value is accepted; nothing here checks it against the length,
        ''' precision or scale.
        ''' </summary>
        Private _type As KfxIndexFieldType

        Public ReadOnly Property Type() As KfxIndexFieldType Implements IIndexField.Type
            Get
                Return _type
            End Get
        End Property

        Public WriteOnly Property TypeTest() As KfxIndexFieldType
            Set(ByVal Value As KfxIndexFieldType)
                _type = Value
            End Set
        End Property

    End Class
End Namespace
