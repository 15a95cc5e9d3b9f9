Imports Galtarix.ReleaseLib
Imports Galtarix.TAPCommon.TAPLib.Mockup

Namespace TAPCommon.TAPLib
''' <summary>
''' The library's adapters over the host's data, and its mocks of it.
''' </summary>
Public Class TAPLibTests

    <Fact>
    Public Sub NewSetupDataRebuildsTheWrappersAndDisposeReleasesThemAll()
        Dim strFile As String = TestHost.CopySample()
        Dim oAdapter As New ReleaseSetupDataAdapter(New BatchClassData(strFile))
        ' Replacing the setup data rebuilds the wrappers. The count of 2 matches the two batch
        ' fields the row menu lists, SenderFax and Department.
        oAdapter.IReleaseSetupData = New BatchClassData(strFile)
        Assert.Equal(2, oAdapter.IBatchFieldsNet.Count)
        ' The names are taken before Dispose so that the test can check they are released with the
        ' adapter.
        Dim oNames As IEnumerable = CType(oAdapter.BatchVariableNames, IEnumerable)
        Assert.Equal({"Batch Name"}, oNames.Cast(Of String)().ToArray())
        oAdapter.Dispose()
        ' After Dispose, the wrapper must refuse to enumerate with ObjectDisposedException.
        Assert.Throws(Of ObjectDisposedException)(Sub() oNames.GetEnumerator())
    End Sub

    <Fact>
    Public Sub APdfCopyIsNamedByItsDocumentID()
        Dim strFolder As String = Path.GetDirectoryName(TestHost.CopySample())
        Dim strImage As String = Path.Combine(TestHost.ExampleFolder, "page1.tif")
        Dim oImage As New ImageFileMock()
        oImage.Initialize(strImage, 0, strImage, "", 26)
        Dim oImages As New ImageFilesMock()
        oImages.Add(oImage, "page1")
        ' The assertion expects the 26 passed to Initialize in the file name as eight hex digits:
        ' 26 is 1A in hex, which pads to 0000001A.
        oImages.Copy(strFolder, AC_IMAGE_TYPE.GALTARIX_PDF)
        Assert.True(File.Exists(Path.Combine(strFolder, "0000001A.pdf")))
    End Sub

End Class
End Namespace
