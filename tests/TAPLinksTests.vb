Imports System.Windows.Forms

Namespace TAPCommon.TAPControls

''' <summary>
''' xUnit creates a new instance for each Fact, so every test starts from the ten freshly built
''' rows.
''' </summary>
Public Class TAPLinksTests
    Dim _setupDataMock As TAPLib.Mockup.ReleaseSetupDataMock
    Private _missingRequired As Boolean = False
    Private _rowCount As Integer = 10

    ''' <summary>
    ''' Rows built on this take width, spacing and edit length from it.
    ''' </summary>
    Private _testTAPLinks As TAPLinks
    Private _customProperties As TAPLib.ICustomPropertiesNet

    ''' <summary>
    ''' Registers one index field named "Customer", passes the setup data to Init, then adds rows
    ''' ROW_1 to ROW_10, each with empty source text.
    ''' </summary>
    Public Sub New()
        _setupDataMock = New TAPLib.Mockup.ReleaseSetupDataMock()
        Dim indexFields As New TAPLib.Mockup.IndexFieldsMock()
        indexFields.Add(New TAPLib.Mockup.IndexFieldMock("Customer", Nothing, 1, "", "", 0, 0, 0, "", "", ""))
        _setupDataMock.IIndexFieldsNetTest = indexFields
        _testTAPLinks = New TAPLinks()
        _testTAPLinks.Init(_setupDataMock)
        For i As Integer = 1 To _rowCount
            Dim destination As IDestination = New Destination()
            destination.ID = "ROW_" & i
            destination.DisplayName = "Row " & i
            ' Only the first row is required.
            destination.Required = (i = 1)
            _testTAPLinks.AddRow(destination, String.Empty, True)
        Next
    End Sub

    <Fact>
    Public Sub ARequiredRowLeftEmptyFailsVerifyAndALinkedRowPasses()
        ' Every row starts empty, so Verify throws for the required ROW_1 and reports that ID in
        ' OffendingItemID.
        Dim ex As RequiredAttributeMissingException = Assert.Throws(Of RequiredAttributeMissingException)(Sub() _testTAPLinks.Verify())
        Assert.Equal("ROW_1", ex.OffendingItemID)
        _missingRequired = True
        ' The "{@Customer}" macro fills the required row, so that row's own Verify returns True.
        _testTAPLinks.GetRowByID("ROW_1").SourceText = "{@Customer}"
        Assert.True(_testTAPLinks.GetRowByID("ROW_1").Verify())
    End Sub

    <Fact>
    Public Sub ShrinkingBelowOneRowKeepsTheRows()
        ' Five is less than one row's height, yet all ten rows must remain.
        _testTAPLinks.Height = 5
        Assert.Equal(_rowCount, _testTAPLinks.Rows.Count)
    End Sub

    <Fact>
    Public Sub AChosenFieldBecomesItsMacro()
        Dim row As TAPLinksRow = _testTAPLinks.GetRowByID("ROW_2")
        ' Searches the submenu items of each top-level menu entry and takes the first one named
        ' "Customer"; First throws if no item matches.
        Dim fieldItem As ToolStripMenuItem = row.linkContextMenu.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)()).First(Function(m) m.Name = "Customer")
        fieldItem.PerformClick()
        Assert.Equal("{@Customer}", row.Source.Text)
        ' Choosing a field stores its macro as a text source.
        Assert.Equal(Galtarix.ReleaseLib.KfxLinkSourceType.KFX_TEXT_SOURCE, row.Source.SourceType)
    End Sub
End Class
End Namespace
