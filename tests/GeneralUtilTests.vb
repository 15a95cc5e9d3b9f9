Namespace TAPCommon.TAPLib
Public Class GeneralUtilTests

    ''' <summary>
    ''' Stays Nothing until a test assigns a working directory.
    ''' </summary>
    Private _releaseWorkingDir As String

    <Fact>
    Public Sub UniqueSubfoldersAreNewAndRemovedWithTheirFiles()
        _releaseWorkingDir = GeneralUtil.TAPCreateUniqueSubDir(Path.GetTempPath())
        ' Nests a second unique folder inside the first, so the two paths must differ.
        Dim strSecond As String = GeneralUtil.TAPCreateUniqueSubDir(_releaseWorkingDir)
        Assert.NotEqual(_releaseWorkingDir, strSecond)
        Assert.True(Directory.Exists(strSecond))
        ' A file inside the nested folder means removing the outer folder must also delete its
        ' contents.
        File.WriteAllText(Path.Combine(strSecond, "page.tif"), "x")
        GeneralUtil.TAPRemoveDirectory(_releaseWorkingDir)
        Assert.False(Directory.Exists(_releaseWorkingDir))
    End Sub

End Class
End Namespace
