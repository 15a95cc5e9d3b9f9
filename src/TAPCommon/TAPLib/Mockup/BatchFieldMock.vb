Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' The .NET implementation of the IBatchField interface.  This class is used by the automatic unit test harness
    ''' to simulate the COM objects retrieved from the framework.
    ''' </summary>
    Friend Class BatchFieldMock
        Implements Galtarix.ReleaseLib.IBatchField

        Private _name As String
        Private _type As KfxIndexFieldType

        ''' <summary>
        ''' Stores the values as given, with no checks. BatchFieldsMock treats Name as the unique
        ''' key when the field is added.
        ''' </summary>
        Public Sub _Init(ByVal Name As String, ByVal Type As KfxIndexFieldType) Implements IBatchField._Init

            _name = Name
            _type = Type

        End Sub

        Public ReadOnly Property Name() As String Implements IBatchField.Name

            Get

                Return _name

            End Get

        End Property

        Public ReadOnly Property Type() As KfxIndexFieldType Implements IBatchField.Type

            Get

                Return _type

            End Get

        End Property

    End Class
End Namespace
