Namespace TAPCommon.TAPLib
Friend Class GeneralUtilTests

    ''' <summary>
    ''' Stays Nothing until a test assigns a working directory.
    ''' </summary>
    Private _releaseWorkingDir As String

End Class
End Namespace
