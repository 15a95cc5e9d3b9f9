' Sets up fixture data for tests of ReleaseSetupDataMock: a single mock instance plus an expected
' value for each IReleaseSetupDataNet property. Each field is named after its property with a
' leading underscore.
Imports Galtarix.TAPCommon.TAPLib.Mockup
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib
Friend Class ReleaseSetupDataMockTests

    ''' <summary>
    ''' One mock instance is created with the test object and is shared by every test method in the
    ''' class.
    ''' </summary>
    Private _rsd As ReleaseSetupDataMock = New ReleaseSetupDataMock()

    Private Const _valueSuffix As String = "Value"
    Private _propStrings As String() = New String() {"One", "Two", "Three", "Four", "Five"}

    Private Const _newVersionSuffix As String = "New"
    Private Const _newVersionIncrement As Integer = 5

    Private _BatchClassDescription As String = "BCDescription"
    ''' <summary>
    ''' The field has two underscores because the property it matches, _Separators, already starts
    ''' with one.
    ''' </summary>
    Private __Separators As Integer = 1
    Private _BatchClassID As Integer = 1234
    Private _BatchClassName As String = "BCName"
    Private _BatchClassSupportsNonImageFiles As Integer = 1
    Private _ConnectString As String = "ConnectString"
    Private _DocClassID As Integer = 1234
    Private _DocClassName As String = "DCName"
    Private _ExternalBatchClassID As Integer = 1234
    Private _ImageFilePath As String = "C:\ImageFilePath"
    Private _ImageType As AC_IMAGE_TYPE = AC_IMAGE_TYPE.MTIFF_G4
    Private _GaltarixPDFDocClassEnabled As Integer = 1
    Private _GaltarixPDFPath As String = "C:\GaltarixPDFPath"
    Private _GaltarixPDFReleaseScriptEnabled As Boolean = True
    Private _Name As String = "ReleaseScriptName"
    ''' <summary>
    ''' This field matches the property declared as [New]; the leading underscore means it needs no
    ''' brackets.
    ''' </summary>
    Private _New As Integer = 1
    Private _Password As String = "Password"
    Private _RowSeparator As String = "::"
    Private _ServicePackVersion As Integer = 1234
    Private _SkipFirstPage As Integer = 1
    ''' <summary>
    ''' The storage type is made by casting 0, so it does not depend on any named member of
    ''' KfxStorageType.
    ''' </summary>
    Private _StorageType As KfxStorageType = CType(0, KfxStorageType)
    Private _TableName As String = "TableName"
    Private _TextFileEnabled As Integer = 1
    Private _TextFilePath As String = "C:\TextFilePath"
    Private _UseOriginalFileNames As Integer = 1
    Private _UserName As String = "AUser"

End Class
End Namespace
