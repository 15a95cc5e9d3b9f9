Imports System.Xml.Linq
Imports Galtarix.ReleaseLib

Namespace FaxRel.COM
''' <summary>
''' The setup script's field events, sent as the host sends them, through the example.
''' </summary>
Public Class ScriptTests

    ''' <summary>
    ''' Passes "event", the file, the action's enum name and any extra data as the host's arguments.
    ''' The action travels by name, so renaming an enum member changes what the host receives.
    ''' </summary>
    Private Function SendEvent(ByVal strFile As String, ByVal eAction As KfxActionValue, ByVal ParamArray arrData As String()) As KfxReturnValue
        Return CType(TestHost.RunHost({"event", strFile, eAction.ToString()}.Concat(arrData).ToArray()), KfxReturnValue)
    End Function

    ''' <summary>
    ''' Writes the UserName attribute straight into the file, as given, with no encryption step.
    ''' </summary>
    Private Sub SetUserName(ByVal oClass As XElement, ByVal strUserName As String)
        oClass.Element("Release").SetAttributeValue("UserName", strUserName)
    End Sub

    Private Sub RemoveLink(ByVal oClass As XElement, ByVal strDestination As String)
        ' Removes every link to that destination, not only the first one.
        oClass.Element("Release").Elements("Link").Where(Function(l) CStr(l.Attribute("Destination")) = strDestination).Remove()
    End Sub

    Private Function LinkSource(ByVal strFile As String, ByVal strDestination As String) As String
        ' First throws when no link has that destination, so a missing link fails the test instead
        ' of returning Nothing.
        Return CStr(XElement.Load(strFile).Element("Release").Elements("Link").First(Function(l) CStr(l.Attribute("Destination")) = strDestination).Attribute("Source"))
    End Function

    <Fact>
    Public Sub PublishCheckWantsAFaxNumberLinkAndAFaxFromLinkButForRightFax()
        Dim strFile As String = TestHost.CopySample()
        ' Each later edit works on the same file, so every check builds on the edits made before
        ' it.
        TestHost.EditSample(strFile, Sub(c) SetUserName(c, "faxuser"))
        Assert.Equal(KfxReturnValue.kfxReturnOK, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
        TestHost.EditSample(strFile, Sub(c) RemoveLink(c, "FAX_FROM_FIELD"))
        ' With the default connector, removing the from link fails the check. Switching to the
        ' other connector value makes it pass again, so that connector does not need the from
        ' link. Removing the number link then fails it for that connector as well.
        Assert.Equal(KfxReturnValue.kfxReturnCheckFailed, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
        TestHost.EditSample(strFile, Sub(c) TestHost.SetProperty(c, "CONNECTOR", "CAPTARIS_RIGHTFAX_FAX"))
        Assert.Equal(KfxReturnValue.kfxReturnOK, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
        TestHost.EditSample(strFile, Sub(c) RemoveLink(c, "FAX_NUMBER_FIELD"))
        Assert.Equal(KfxReturnValue.kfxReturnCheckFailed, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
    End Sub

    <Fact>
    Public Sub PublishCheckWantsAPathAndAUserNameFromEitherPlace()
        Dim strFile As String = TestHost.CopySample()
        ' An empty UserName attribute is enough to fail the check.
        TestHost.EditSample(strFile, Sub(c) SetUserName(c, ""))
        Assert.Equal(KfxReturnValue.kfxReturnCheckFailed, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
        TestHost.EditSample(strFile, Sub(c) SetUserName(c, "faxuser"))
        Assert.Equal(KfxReturnValue.kfxReturnOK, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
        ' Passing Nothing removes the PATH property outright rather than storing an empty value.
        TestHost.EditSample(strFile, Sub(c) TestHost.SetProperty(c, "PATH", Nothing))
        Assert.Equal(KfxReturnValue.kfxReturnCheckFailed, SendEvent(strFile, KfxActionValue.kfxActionPreSave))
    End Sub

    <Fact>
    Public Sub FieldDeleteCutsTheMacroFromTheLinkSource()
        Dim strFile As String = TestHost.CopySample()
        ' Deleting the field cuts only the {@Customer} macro and keeps the text around it, spaces
        ' included: "Invoice for {@Customer} ({Batch Name})" becomes "Invoice for  ({Batch
        ' Name})".
        Assert.Equal(KfxReturnValue.kfxReturnOK, SendEvent(strFile, KfxActionValue.kfxActionFieldDelete, "Customer"))
        Assert.Equal("Invoice for  ({Batch Name})", LinkSource(strFile, "SUBJECT_FIELD"))
    End Sub

    <Fact>
    Public Sub FieldRenameRenamesTheLinkedField()
        Dim strFile As String = TestHost.CopySample()
        Assert.Equal(KfxReturnValue.kfxReturnOK, SendEvent(strFile, KfxActionValue.kfxActionFieldRename, "Customer", "Client"))
        ' The rename changes the source of the link whose destination is "{@Customer}". The
        ' destination key keeps the old macro text.
        Assert.Equal("Client", LinkSource(strFile, "{@Customer}"))
    End Sub

    <Fact>
    Public Sub AFieldChangeOpensSetupOnTheFieldsTabAtTheNextPostLoadUnlessUnloaded()
        Dim strFile As String = TestHost.CopySample()
        Dim oDialog As New SetupDialog()
        Dim bOpened As Boolean = False
        ' A single host run carries several actions in turn: the field delete, then PostLoad. The
        ' steps run once the setup form shows its server list.
        Assert.Equal(KfxReturnValue.kfxReturnOK, oDialog.RunHost({"event", strFile, "kfxActionFieldDelete", "Customer", "kfxActionPostLoad"},
                                                                 Sub(f)
                                                                     ' The dialog must open on the fields tab, with focus
                                                                     ' in the subject row, the row whose source used the
                                                                     ' deleted field.
                                                                     Assert.Same(f.ctlTbPgFields, f.ctlTabSetup.SelectedTab)
                                                                     Assert.True(f.ctlLnkIndexFields.GetRowByID("SUBJECT_FIELD").ContainsFocus)
                                                                     f.cmdOK.PerformClick()
                                                                     Assert.False(f.Visible)
                                                                 End Sub))
        ' The OK click raised exactly one message box, and its text mentions "- Region", as the
        ' unused index fields warning does in the setup form tests.
        Assert.Contains("- Region", oDialog.Messages.Single())
        Dim oClosed As New SetupDialog()
        ' A PreUnload between the field insert and PostLoad means no dialog opens, so the steps
        ' never run.
        Assert.Equal(KfxReturnValue.kfxReturnOK, oClosed.RunHost({"event", strFile, "kfxActionFieldInsert", "Notes", "kfxActionPreUnload", "kfxActionPostLoad"}, Sub(f) bOpened = True))
        Assert.False(bOpened)
    End Sub

    <Fact>
    Public Sub UpgradeIsRefused()
        ' The host must answer an upgrade request with the illegal request value.
        Assert.Equal(KfxReturnValue.kfxReturnIllegalRequest, SendEvent(TestHost.CopySample(), KfxActionValue.kfxActionUpgrade))
    End Sub

End Class
End Namespace
