' Declares a class holding one custom-properties collection field and no methods.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib
    Friend Class CustomPropsMockupTests
        Private props As Galtarix.TAPCommon.TAPLib.ICustomPropertiesNet
    End Class
End Namespace
