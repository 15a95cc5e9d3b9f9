' Declares two contracts for linking data: a source described by its text, display text, link
' source type and field data type, and a destination with an ID, names, a required flag and a
' Verify step that takes a source.
Namespace TAPCommon.TAPControls
Interface ISource

    Property Text() As String

    ReadOnly Property DisplayText() As String

    Property SourceType() As Galtarix.ReleaseLib.KfxLinkSourceType

    Property AscentDataType() As Galtarix.ReleaseLib.KfxIndexFieldType

End Interface


Interface IDestination

    Property ID() As String

    ReadOnly Property FormattedDisplayName() As String

    Property DisplayName() As String

    Property Required() As Boolean

    Property RequiredAttributePrefix() As String

    Sub Verify(ByVal source As ISource)

End Interface
End Namespace
