Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Galtarix.ReleaseLib
Imports Galtarix.TAPCommon.TAPControls
Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
''' <summary>
''' The setup dialog's jobs, run on copies of the sample batch class as an administrator would.
''' </summary>
Public Class SetupFormTests

    ''' <summary>
    ''' Lists the link rows' destination IDs in their on-screen order, so the row set each connector
    ''' builds can be compared.
    ''' </summary>
    Private Shared Function RowIDs(ByVal oForm As SetupForm) As String()
        Return oForm.ctlLnkIndexFields.Rows.Select(Function(r) r.Destination.ID).ToArray()
    End Function

    ''' <summary>
    ''' Loads the file again on every call, so callers see only what the dialog actually saved.
    ''' </summary>
    Private Shared Function Release(ByVal strFile As String) As XElement
        Return XElement.Load(strFile).Element("Release")
    End Function

    <Fact>
    Public Sub OpensWithTheStoredSetup()
        Dim strFile As String = TestHost.CopySample()
        ' Run opens setup and plays the steps once the form's server list is filled. A failed
        ' assertion inside the steps is rethrown by SetupDialog after the host returns.
        Call New SetupDialog().Run(strFile, Sub(f)
                                           Assert.Equal("Invoices", f.lblBatchClassName.Text)
                                           Assert.Equal("Invoice", f.lblDocumentClassName.Text)
                                           Assert.Equal("Fax Export", f.txtName.Text)
                                           ' The three connectors are listed in a fixed order,
                                           ' with display text taken from resources. Index 0 is
                                           ' the connector stored in the sample.
                                           Assert.Equal({My.Resources.CONNECTOR_KCS, My.Resources.CONNECTOR_RIGHTFAX, My.Resources.CONNECTOR_BISCOM}, f.cboFaxServer.Items.Cast(Of Object).Select(Function(c) c.ToString()).ToArray())
                                           Assert.Equal(0, f.cboFaxServer.SelectedIndex)
                                           Assert.Equal(My.Resources.LBL_TXT_PATH, f.lblPath.Text)
                                           ' The path box shows the folder that CopySample pointed
                                           ' PATH at.
                                           Assert.Equal(TestHost.ServerFolder(strFile), f.txtPath.Text)
                                           Assert.Equal("faxuser", f.txtUsername.Text)
                                           ' The user name and password boxes show the sample's
                                           ' credentials as plain text.
                                           Assert.Equal("secret", f.txtPassword.Text)
                                           ' The subject row shows its source with the macros left
                                           ' unresolved.
                                           Assert.Equal("Invoice for {@Customer} ({Batch Name})", f.ctlLnkIndexFields.GetRowByID("SUBJECT_FIELD").Source.Text)
                                       End Sub)
    End Sub

    <Fact>
    Public Sub AnotherFaxServerWarnsAndRebuildsTheRows()
        Dim oDialog As New SetupDialog()
        oDialog.Run(TestHost.CopySample(), Sub(f)
                                               Assert.Equal({"FAX_NUMBER_FIELD", "FAX_FROM_FIELD", "SENDER_FIELD", "SUBJECT_FIELD"}, RowIDs(f))
                                               ' Changing the server shows a warning, which
                                               ' SetupDialog answers with OK when no answers are
                                               ' given, and then rebuilds the rows. Index 1 yields
                                               ' ten rows instead of four.
                                               f.cboFaxServer.SelectedIndex = 1
                                               Assert.Equal({"FAX_NUMBER_FIELD", "FAX_FROM_FIELD", "TO_FIELD", "SENDER_FIELD", "OWNER_FIELD", "COVERSHEET_MODE_FIELD", "BILLING_1_FIELD", "BILLING_2_FIELD", "SECURE_PASSWORD_FIELD", "DELIVERY_MODE_FIELD"}, RowIDs(f))
                                               ' Only three of those ten rows are required.
                                               Assert.Equal({"FAX_NUMBER_FIELD", "COVERSHEET_MODE_FIELD", "DELIVERY_MODE_FIELD"}, f.ctlLnkIndexFields.Rows.Where(Function(r) r.Destination.Required).Select(Function(r) r.Destination.ID).ToArray())
                                               ' Rebuilt rows start empty, even the number row that
                                               ' was linked before, and the user name is cleared
                                               ' too.
                                               Assert.Equal("", f.ctlLnkIndexFields.GetRowByID("FAX_NUMBER_FIELD").Source.Text)
                                               Assert.Equal("", f.txtUsername.Text)
                                               f.cboFaxServer.SelectedIndex = 2
                                               ' The third connector changes the path label and has
                                               ' four rows, in a different set from the default
                                               ' connector's.
                                               Assert.Equal(My.Resources.LBL_TXT_PATH_BISCOM, f.lblPath.Text)
                                               Assert.Equal({"FAX_NUMBER_FIELD", "FAX_FROM_FIELD", "TO_FIELD", "SENDER_FIELD"}, RowIDs(f))
                                           End Sub)
        ' Two server changes produced two warnings.
        Assert.Equal({My.Resources.MSG_WARNING_FAX_SERVER_CHANGE, My.Resources.MSG_WARNING_FAX_SERVER_CHANGE}, oDialog.Messages)
    End Sub

    <Fact>
    Public Sub TheRowMenuListsTheSourcesAndUnlinkEmptiesTheRow()
        Call New SetupDialog().Run(TestHost.CopySample(), Sub(f)
                                                         Dim oRow As TAPLinksRow = f.ctlLnkIndexFields.GetRowByID("SENDER_FIELD")
                                                         ' The row is on the second tab, so that tab is
                                                         ' selected before the row takes focus and its link
                                                         ' button is clicked.
                                                         f.ctlTabSetup.SelectedIndex = 1
                                                         oRow.Focus()
                                                         oRow.LinkButton.PerformClick()
                                                         Dim oItems As List(Of ToolStripMenuItem) = oRow.linkContextMenu.Items.OfType(Of ToolStripMenuItem)().ToList()
                                                         ' The menu lists Unlink first and then five source
                                                         ' groups. The items below are indexed by this order.
                                                         Assert.Equal({Galtarix.My.Resources.Res.MENU_UNLINK, Galtarix.My.Resources.Res.MENU_DOCUMENT_INDEX_FIELDS, Galtarix.My.Resources.Res.MENU_FOLDER_INDEX_FIELDS, Galtarix.My.Resources.Res.MENU_BATCH_FIELDS, Galtarix.My.Resources.Res.MENU_ASCENT_CAPTURE_VALUES, Galtarix.My.Resources.Res.MENU_TEXT_CONSTANT}, oItems.Select(Function(i) i.Text).ToArray())
                                                         Assert.Equal({"Customer", "FaxNumber"}, oItems(1).DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
                                                         ' Folder index fields sit one level deeper than the
                                                         ' other groups: Area is under the first entry of
                                                         ' that group.
                                                         Assert.Equal("Area", CType(oItems(2).DropDownItems(0), ToolStripMenuItem).DropDownItems(0).Text)
                                                         Assert.Equal({"SenderFax", "Department"}, oItems(3).DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
                                                         Assert.Equal({"Batch Name"}, oItems(4).DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
                                                         ' Unlinking empties the row's source and marks the
                                                         ' form as changed.
                                                         oItems(0).PerformClick()
                                                         Assert.Equal("", oRow.Source.Text)
                                                         Assert.True(f.IsDirty)
                                                     End Sub)
    End Sub

    <Fact>
    Public Sub TestConnectionReportsTheServerOrItsFault()
        Dim strFile As String = TestHost.CopySample()
        Dim oDialog As New SetupDialog()
        oDialog.Run(strFile, Sub(f)
                                 Assert.True(f.cmdTestConnection.Enabled)
                                 ' The first click, with the server folder present, reports
                                 ' success. After the folder is deleted, the second click reports
                                 ' the network error. Messages keeps both in that order.
                                 f.cmdTestConnection.PerformClick()
                                 Directory.Delete(TestHost.ServerFolder(strFile))
                                 f.cmdTestConnection.PerformClick()
                                 ' An empty user name disables the test button.
                                 f.txtUsername.Text = ""
                                 Assert.False(f.cmdTestConnection.Enabled)
                             End Sub)
        Assert.Equal({String.Format(My.Resources.MSG_INFORMATION_CONNECTION_SUCCESS, My.Resources.CONNECTOR_KCS), My.Resources.MSG_ERROR_NETWORK_HOST_OR_SERVICE_PROBLEM}, oDialog.Messages)
    End Sub

    <Fact>
    Public Sub SavingChecksTheInputThenStoresTheSetup()
        Dim strFile As String = TestHost.CopySample()
        Dim oDialog As New SetupDialog()
        oDialog.Run(strFile, Sub(f)
                                 ' Each Apply shows a message box that takes the next answer in
                                 ' turn: OK, OK, Cancel, then OK. The first failure also moves
                                 ' focus back to the user name box.
                                 f.txtUsername.Text = ""
                                 f.cmdApply.PerformClick()
                                 Assert.Same(f.txtUsername, f.ActiveControl)
                                 f.txtUsername.Text = "admin"
                                 ' An empty source in the from row fails the required field check
                                 ' and produces the second message.
                                 f.ctlLnkIndexFields.GetRowByID("FAX_FROM_FIELD").SourceText = ""
                                 f.cmdApply.PerformClick()
                                 ' With valid links, Apply warns that index fields are unused. The
                                 ' Cancel answer stops the save, so the form stays dirty.
                                 f.ctlLnkIndexFields.GetRowByID("FAX_FROM_FIELD").SourceText = "{@FaxNumber} {$SenderFax}"
                                 f.cmdApply.PerformClick()
                                 Assert.True(f.IsDirty)
                                 ' OK shows the same warning again, answers it with OK and saves.
                                 ' That is the fourth message.
                                 f.cmdOK.PerformClick()
                             End Sub, DialogResult.OK, DialogResult.OK, DialogResult.Cancel, DialogResult.OK)
        Assert.Equal(String.Format(My.Resources.ERROR_EMPTY_FIELD, "User name"), oDialog.Messages(0))
        Assert.Equal(String.Format(My.Resources.ERROR_EMPTY_FIELD, My.Resources.LBL_TAP_FAX_FROM_FIELD), oDialog.Messages(1))
        Assert.StartsWith(My.Resources.MSG_WARNING_INDEXFIELDS_NOT_USED, oDialog.Messages(2))
        Assert.Contains("- Region", oDialog.Messages(2))
        Assert.Equal(4, oDialog.Messages.Count)
        Dim oRelease As XElement = Release(strFile)
        ' ToDictionary throws on duplicate keys, so this also checks that each destination is
        ' saved only once.
        Dim oLinks = oRelease.Elements("Link").ToDictionary(Function(l) CStr(l.Attribute("Destination")), Function(l) CStr(l.Attribute("Source")))
        Assert.Equal("{@FaxNumber} {$SenderFax}", oLinks("FAX_FROM_FIELD"))
        ' Saving adds one link per macro, keyed by the macro's text and sourced by its field name.
        ' "{@FaxNumber}" gives FaxNumber and "{$SenderFax}" gives SenderFax, matching the document
        ' and batch field groups in the row menu.
        Assert.Equal("FaxNumber", oLinks("{@FaxNumber}"))
        Assert.Equal("SenderFax", oLinks("{$SenderFax}"))
        Assert.Equal("Batch Name", oLinks("{Batch Name}"))
        Using oSetup As New ReleaseSetupDataAdapter(New BatchClassData(strFile))
            ' The user name is stored in encrypted form and decrypts to the value typed in.
            Assert.Equal("admin", New Galtarix.TAPCommon.TAPEncryption.AscentDataCrypto(oSetup).Decrypt(oSetup.UserName))
            Assert.Equal(TestHost.ServerFolder(strFile), CustomPropsUtil.ReadCustomProperty(oSetup.ICustomPropertiesNet, "PATH"))
            ' The connector is stored as an identifier string, not as its list index.
            Assert.Equal("GALTARIX_COMMUNICATION_SERVER_FAX", CustomPropsUtil.ReadCustomProperty(oSetup.ICustomPropertiesNet, "CONNECTOR"))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWithChangesAsksToSaveAndDeinitializesTheConnectors()
        Dim strFile As String = TestHost.CopySample()
        Dim oConnectors As New List(Of IConnector)
        Dim oDialog As New SetupDialog()
        oDialog.Run(strFile, Sub(f)
                                 f.txtName.Text = "Dropped"
                                 ' Cancel on a changed form asks whether to save. The Cancel
                                 ' answer keeps the dialog open.
                                 f.cmdCancel.PerformClick()
                                 Assert.True(f.Visible)
                                 ' The connectors are captured before closing so they can be
                                 ' checked afterwards.
                                 oConnectors.AddRange(f.cboFaxServer.Items.Cast(Of IConnector)())
                                 ' Closing asks again. The No answer discards the change, so the
                                 ' stored name stays "Fax Export".
                                 f.Close()
                             End Sub, DialogResult.Cancel, DialogResult.No)
        Assert.Equal({My.Resources.MSG_WARNING_CANCEL_SAVE, My.Resources.MSG_WARNING_CANCEL_SAVE}, oDialog.Messages)
        Assert.Equal("Fax Export", CStr(Release(strFile).Attribute("Name")))
        ' Every connector from the list must be deinitialized once the form has closed.
        Assert.All(oConnectors, Sub(c) Assert.False(c.IsFaxInitialized))
        Call New SetupDialog().Run(strFile, Sub(f)
                                           f.txtName.Text = "Kept"
                                           ' Closing with a Yes answer saves the change. The
                                           ' trailing OK answers any message box that the save
                                           ' raises.
                                           f.Close()
                                       End Sub, DialogResult.Yes, DialogResult.OK)
        Assert.Equal("Kept", CStr(Release(strFile).Attribute("Name")))
    End Sub

    <Fact>
    Public Sub CtrlTabMovesBetweenTheTabsAndEachTabHasItsHelpPage()
        Call New SetupDialog().Run(TestHost.CopySample(), Sub(f)
                                                         f.cmdOK.Focus()
                                                         ' OnKeyDown is protected on Form, so it is invoked
                                                         ' through reflection. Focus goes to the OK button
                                                         ' before each key so that both moves start from the
                                                         ' same control.
                                                         Dim oKeyDown As Reflection.MethodInfo = GetType(Form).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                         oKeyDown.Invoke(f, {New KeyEventArgs(Keys.Control Or Keys.Tab)})
                                                         ' Ctrl+Tab moves from tab 0 to tab 1, and
                                                         ' Ctrl+Shift+Tab moves back to 0.
                                                         Assert.Equal(1, f.ctlTabSetup.SelectedIndex)
                                                         f.cmdOK.Focus()
                                                         oKeyDown.Invoke(f, {New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.Tab)})
                                                         Assert.Equal(0, f.ctlTabSetup.SelectedIndex)
                                                     End Sub)
        ' Every page must exist at the path that GeneralUtil builds under the help folder. The
        ' page name is given as the assertion's message.
        For Each strPage As String In {"c_faxxerverstab.html", "c_faxsettingstab.html", "c_welcome.html"}
            Assert.True(File.Exists(GeneralUtil.GetHelpFilePath("KCECFax_help\KECFax\KECFax_help\" & strPage)), strPage)
        Next
    End Sub

End Class
End Namespace
