Imports System.Xml.Linq
Imports Galtarix.ReleaseLib

Namespace FaxRel.Connector
''' <summary>
''' Releases of the sample document, through the example as the README runs it.
''' </summary>
Public Class ReleaseTests

    ''' <summary>
    ''' Runs the example's release command and returns the host's return value. Everything the host
    ''' writes to the console is handed back through strOutput.
    ''' </summary>
    Private Function Release(ByVal strFile As String, ByVal strDocument As String, ByRef strOutput As String) As KfxReturnValue
        Dim oOut As New StringWriter()
        Dim oConsole As TextWriter = Console.Out
        ' Console redirection holds for the whole process, so the Finally block restores the
        ' previous writer even if the host throws. Otherwise later output would land in this
        ' StringWriter.
        Console.SetOut(oOut)
        Try
            Return CType(TestHost.RunHost("release", strFile, strDocument), KfxReturnValue)
        Finally
            Console.SetOut(oConsole)
            ' The output is collected in Finally, so strOutput holds the text even when RunHost
            ' throws.
            strOutput = oOut.ToString()
        End Try
    End Function

    <Fact>
    Public Sub QueuesOneFaxPerNumberAndPageWithTheResolvedFields()
        Dim strFile As String = TestHost.CopySample()
        Dim strOutput As String = Nothing
        Assert.Equal(KfxReturnValue.KFX_REL_SUCCESS, Release(strFile, TestHost.SampleDocument, strOutput))
        Dim oFaxes As List(Of XElement) = TestHost.Outbox(strFile)
        ' Four entries, with each number appearing twice, fit one fax per number and per page. The
        ' order relies on Outbox sorting files by name.
        Assert.Equal({"+1 555 0100", "+1 555 0100", "+1 555 0101", "+1 555 0101"}, oFaxes.Select(Function(f) CStr(f.Element("FaxNumber"))).ToArray())
        Assert.All(oFaxes, Sub(f)
                               Assert.Equal("Galtarix Communication Server", CStr(f.Attribute("ServerKind")))
                               Assert.Equal("+1 555 0199", CStr(f.Element("FromFaxNumber")))
                               Assert.Equal("Accounts", CStr(f.Element("From")))
                               ' This is the subject link's stored source "Invoice for {@Customer}
                               ' ({Batch Name})" with both macros replaced by the document's
                               ' values.
                               Assert.Equal("Invoice for Northwind Traders (Invoices 2026-12-16)", CStr(f.Element("Subject")))
                           End Sub)
    End Sub

    <Fact>
    Public Sub RightFaxReleaseSendsTheMappedModes()
        Dim strFile As String = TestHost.CopySample()
        TestHost.EditSample(strFile, Sub(c)
                                         ' Switches the stored connector and adds links from
                                         ' literal sources to the two mode fields. The fax must
                                         ' carry them mapped to numbers: "Yes" becomes 2 and
                                         ' "CertifiedDoc" becomes 3.
                                         TestHost.SetProperty(c, "CONNECTOR", "CAPTARIS_RIGHTFAX_FAX")
                                         c.Element("Release").Add(New XElement("Link", New XAttribute("Source", "Yes"), New XAttribute("SourceType", 0), New XAttribute("Destination", "COVERSHEET_MODE_FIELD")),
                                                                  New XElement("Link", New XAttribute("Source", "CertifiedDoc"), New XAttribute("SourceType", 0), New XAttribute("Destination", "DELIVERY_MODE_FIELD")))
                                     End Sub)
        Dim strOutput As String = Nothing
        Assert.Equal(KfxReturnValue.KFX_REL_SUCCESS, Release(strFile, TestHost.SampleDocument, strOutput))
        Dim oFax As XElement = TestHost.Outbox(strFile).First()
        Assert.Equal("RightFax", CStr(oFax.Attribute("ServerKind")))
        Assert.Equal("2", CStr(oFax.Element("CoversheetMode")))
        Assert.Equal("3", CStr(oFax.Element("DeliveryMode")))
    End Sub

    <Fact>
    Public Sub AnInvalidNumberNoPagesOrAMissingServerFailsTheDocumentWithAHostMessage()
        Dim strFile As String = TestHost.CopySample()
        ' The document is edited in memory and saved next to the copied class. Each page's File
        ' attribute is therefore combined with the example folder so the pages still resolve from
        ' the new location.
        Dim oDocument As XElement = XElement.Load(TestHost.SampleDocument)
        oDocument.Elements("IndexField").First(Function(f) CStr(f.Attribute("Name")) = "FaxNumber").SetAttributeValue("Value", "call me")
        For Each oPage As XElement In oDocument.Elements("Page")
            oPage.SetAttributeValue("File", Path.Combine(TestHost.ExampleFolder, CStr(oPage.Attribute("File"))))
        Next
        Dim strDocument As String = Path.Combine(Path.GetDirectoryName(strFile), "document.xml")
        oDocument.Save(strDocument)
        Dim strOutput As String = Nothing
        ' A failure comes back as the index consistency error, and its message is printed as "Host
        ' message: " followed by ERROR_UNEXPECTED_ERROR wrapped around the cause.
        Assert.Equal(KfxReturnValue.KFX_REL_INDEX_CONSISTENCY_CHECK_ERR, Release(strFile, strDocument, strOutput))
        Assert.Contains("Host message: " & String.Format(My.Resources.ERROR_UNEXPECTED_ERROR, My.Resources.ERROR_INVALID_FAX_NUMBER), strOutput)
        ' The fax number is still invalid here, yet the no-page message is the one expected, so a
        ' document without pages is reported before its number is checked.
        oDocument.Elements("Page").Remove()
        oDocument.Save(strDocument)
        Assert.Equal(KfxReturnValue.KFX_REL_INDEX_CONSISTENCY_CHECK_ERR, Release(strFile, strDocument, strOutput))
        Assert.Contains("Host message: " & String.Format(My.Resources.ERROR_UNEXPECTED_ERROR, My.Resources.ERROR_NOPAGE_TO_EXPORT), strOutput)
        ' Neither failed release left any fax in the outbox.
        Assert.Empty(TestHost.Outbox(strFile))
        ' CopySample(False) still points PATH at the server folder but does not create that
        ' folder.
        Dim strNoServer As String = TestHost.CopySample(False)
        Assert.Equal(KfxReturnValue.KFX_REL_INDEX_CONSISTENCY_CHECK_ERR, Release(strNoServer, TestHost.SampleDocument, strOutput))
        Assert.Contains("Host message: " & String.Format(My.Resources.ERROR_UNEXPECTED_ERROR, "No fax server answers at " & TestHost.ServerFolder(strNoServer)), strOutput)
        ' The failed release must not create the missing server folder.
        Assert.False(Directory.Exists(TestHost.ServerFolder(strNoServer)))
    End Sub

End Class
End Namespace
