Imports Galtarix.ReleaseLib

Namespace FaxRel.Connector
Friend Class MacroBuilder
    'Name returned as macro in the {$Name}, {@Name} or {Name} format
    Public Shared Function BuildMacroName(ByVal strName As String, ByVal eIndexFieldType As KfxLinkSourceType) As String
        Dim strMacro As String = String.Empty

        ' The link source type picks the wrapper: "Total" as an index field becomes "{@Total}", as
        ' a batch field "{$Total}" and as a batch variable "{Total}". Any other type returns the
        ' name bare.
        Select Case eIndexFieldType
            Case KfxLinkSourceType.KFXLINK_BATCHFIELD
                strMacro = "{$" + strName + "}"
            Case KfxLinkSourceType.KFXLINK_INDEXFIELD
                strMacro = "{@" + strName + "}"
            Case KfxLinkSourceType.KFXLINK_BATCHVARIABLE
                strMacro = "{" + strName + "}"
            Case Else
                strMacro = strName
        End Select

        Return strMacro
    End Function
End Class
End Namespace
