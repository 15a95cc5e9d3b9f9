' Stand-in for the capture host's setup data and release data (Galtarix.ReleaseLib), which can't
' be had here. One batch class with one document class lives in a plain XML file; a document to
' release lives in another. Apply writes what setup changed back into the batch class file.
Imports System.IO
Imports System.Xml.Linq

Namespace Galtarix.ReleaseLib

    Public Interface IReleaseSetupData
        Property _Separators() As Integer
        Sub Apply()
        ReadOnly Property BatchClassDescription() As String
        ReadOnly Property BatchClassID() As Integer
        ReadOnly Property BatchClassName() As String
        ReadOnly Property BatchClassSupportsNonImageFiles() As Integer
        ReadOnly Property BatchFields() As BatchFields
        ReadOnly Property BatchVariableNames() As Object
        Property ConnectString() As String
        ReadOnly Property CustomProperties() As CustomProperties
        ReadOnly Property DocClassID() As Integer
        ReadOnly Property DocClassName() As String
        ReadOnly Property ExternalBatchClassID() As Integer
        Property ImageFilePath() As String
        Property ImageType() As Integer
        ReadOnly Property ImageTypes() As Object
        ReadOnly Property IndexFields() As IndexFields
        ReadOnly Property GaltarixPDFDocClassEnabled() As Integer
        Property GaltarixPDFPath() As String
        Property GaltarixPDFReleaseScriptEnabled() As Boolean
        ReadOnly Property Links() As Links
        Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer)
        Property Name() As String
        ReadOnly Property [New]() As Integer
        Property Password() As String
        Sub Refresh(ByVal doTransaction As Integer)
        ReadOnly Property RowSeparator() As String
        ReadOnly Property ServicePackVersion() As Integer
        Property SkipFirstPage() As Integer
        Property StorageType() As KfxStorageType
        Property TableName() As String
        ReadOnly Property TextFileEnabled() As Integer
        Property TextFilePath() As String
        ReadOnly Property UseOriginalFileNames() As Integer
        Property UserName() As String
    End Interface

    Public Interface IReleaseData
        ReadOnly Property BatchClassDescription() As String
        ReadOnly Property BatchClassID() As Integer
        ReadOnly Property BatchClassName() As String
        ReadOnly Property BatchDescription() As String
        ReadOnly Property BatchName() As String
        ReadOnly Property ConnectString() As String
        ReadOnly Property ContextID() As Integer
        Sub CopyGaltarixPDFFile()
        Sub CopyGaltarixPDFFileToPath(ByVal pathName As String)
        ReadOnly Property CustomProperties() As CustomProperties
        ReadOnly Property DocClassID() As Integer
        ReadOnly Property DocClassName() As String
        Property DocumentCustomStorageString(ByVal name As String) As String
        Sub DoneWithContext()
        ReadOnly Property ImageFilePath() As String
        ReadOnly Property ImageFiles() As ImageFiles
        ReadOnly Property GaltarixPDFFileName() As String
        ReadOnly Property GaltarixPDFPath() As String
        ReadOnly Property GaltarixPDFReleaseScriptEnabled() As Boolean
        Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer)
        ReadOnly Property Name() As String
        ReadOnly Property Password() As String
        Property RepositoryDocumentID() As String
        ReadOnly Property RowSeparator() As String
        Sub SendMessage(ByVal messageString As String, ByVal errorNumber As Integer, ByVal infoRet As KfxInfoReturnValue)
        ReadOnly Property ServicePackVersion() As Integer
        Sub SetContext(ByVal ContextID As Integer)
        ReadOnly Property StorageType() As KfxStorageType
        ReadOnly Property TableName() As String
        ReadOnly Property TextFilePath() As String
        ReadOnly Property TextFiles() As TextFiles
        ReadOnly Property UniqueDocumentID() As Integer
        ReadOnly Property UseOriginalFileNames() As Integer
        ReadOnly Property UserName() As String
        ReadOnly Property Values() As Values
    End Interface

    ''' <summary>
    ''' The host's data for one batch class: its setup, and, once a document is loaded, that
    ''' document's release data.
    ''' </summary>
    Public Class BatchClassData
        Implements IReleaseSetupData, IReleaseData

        Private ReadOnly m_strFile As String
        Private ReadOnly m_oDocument As XElement
        Private ReadOnly m_oBatchVariableNames As New List(Of String)

        ''' <summary>
        ''' What the host showed or logged, in order.
        ''' </summary>
        Public ReadOnly Property Messages() As New List(Of String)

        ''' <summary>
        ''' Loads the batch class file, and the document file when one is given.
        ''' </summary>
        Public Sub New(ByVal strBatchClassFile As String, Optional ByVal strDocumentFile As String = Nothing)
            m_strFile = Path.GetFullPath(strBatchClassFile)
            Dim oClass As XElement = XElement.Load(m_strFile)
            BatchClassName = CStr(oClass.Attribute("Name"))
            DocClassName = CStr(oClass.Attribute("DocumentClass"))
            For Each oField As XElement In oClass.Elements("IndexField")
                IndexFields.AddItem(New HostItem(CStr(oField.Attribute("Name")), Nothing, If(CStr(oField.Attribute("FolderClass")), ""), strFolderField:=If(CStr(oField.Attribute("FolderField")), "")))
            Next
            For Each oField As XElement In oClass.Elements("BatchField")
                BatchFields.AddItem(New HostItem(CStr(oField.Attribute("Name")), Nothing))
            Next
            For Each oVariable As XElement In oClass.Elements("BatchVariable")
                m_oBatchVariableNames.Add(CStr(oVariable.Attribute("Name")))
            Next
            Dim oRelease As XElement = oClass.Element("Release")
            If oRelease IsNot Nothing Then
                Name = CStr(oRelease.Attribute("Name"))
                UserName = CStr(oRelease.Attribute("UserName"))
                Password = CStr(oRelease.Attribute("Password"))
                For Each oProperty As XElement In oRelease.Elements("CustomProperty")
                    CustomProperties.Add(CStr(oProperty.Attribute("Name")), CStr(oProperty.Attribute("Value")))
                Next
                For Each oLink As XElement In oRelease.Elements("Link")
                    Links.Add(CStr(oLink.Attribute("Source")), CType(CInt(oLink.Attribute("SourceType")), KfxLinkSourceType), CStr(oLink.Attribute("Destination")))
                Next
            End If
            ImageFilePath = Path.Combine(Path.GetTempPath(), "galtarix-capture", "images")
            Directory.CreateDirectory(ImageFilePath)
            If strDocumentFile IsNot Nothing Then
                m_oDocument = XElement.Load(strDocumentFile)
                Dim strFolder As String = Path.GetDirectoryName(Path.GetFullPath(strDocumentFile))
                For Each oPage As XElement In m_oDocument.Elements("Page")
                    ImageFiles.AddItem(New HostItem(Path.Combine(strFolder, CStr(oPage.Attribute("File"))), Nothing))
                Next
                For Each oLink As HostItem In Links
                    Values.Add(New Value(oLink, DocumentValue(oLink)))
                Next
            End If
        End Sub

        ''' <summary>
        ''' A text constant is its text; a field or variable source gives the document's value of
        ''' that name.
        ''' </summary>
        Private Function DocumentValue(ByVal oLink As ILink) As String
            Dim strKind As String
            Select Case oLink.SourceType
                Case KfxLinkSourceType.KFX_REL_INDEXFIELD
                    strKind = "IndexField"
                Case KfxLinkSourceType.KFX_REL_BATCHFIELD
                    strKind = "BatchField"
                Case KfxLinkSourceType.KFX_REL_VARIABLE
                    strKind = "BatchVariable"
                Case Else
                    Return oLink.Source
            End Select
            For Each oField As XElement In m_oDocument.Elements(strKind)
                If CStr(oField.Attribute("Name")) = oLink.Source Then Return CStr(oField.Attribute("Value"))
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Keeps what setup stored: writes it into the batch class file.
        ''' </summary>
        Public Sub Apply() Implements IReleaseSetupData.Apply
            Dim oClass As XElement = XElement.Load(m_strFile)
            If oClass.Element("Release") IsNot Nothing Then oClass.Element("Release").Remove()
            Dim oRelease As New XElement("Release", New XAttribute("Name", If(Name, "")), New XAttribute("UserName", If(UserName, "")), New XAttribute("Password", If(Password, "")))
            For Each oProperty As HostItem In CustomProperties
                oRelease.Add(New XElement("CustomProperty", New XAttribute("Name", oProperty.Name), New XAttribute("Value", If(oProperty.Value, ""))))
            Next
            For Each oLink As HostItem In Links
                oRelease.Add(New XElement("Link", New XAttribute("Source", If(oLink.Value, "")), New XAttribute("SourceType", CInt(oLink.SourceType)), New XAttribute("Destination", oLink.Name)))
            Next
            oClass.Add(oRelease)
            oClass.Save(m_strFile)
        End Sub

        Public Sub SendMessage(ByVal messageString As String, ByVal errorNumber As Integer, ByVal infoRet As KfxInfoReturnValue) Implements IReleaseData.SendMessage
            Messages.Add(messageString)
            Console.WriteLine("Host message: " & messageString)
        End Sub

        Public Sub LogError(ByVal err1 As Integer, ByVal err2 As Integer, ByVal err3 As Integer, ByVal errorMessage As String, ByVal codeModule As String, ByVal lineNumber As Integer) Implements IReleaseSetupData.LogError, IReleaseData.LogError
            Messages.Add(errorMessage)
            Console.WriteLine("Host error log: " & errorMessage)
        End Sub

        Public ReadOnly Property BatchClassName() As String Implements IReleaseSetupData.BatchClassName, IReleaseData.BatchClassName
        Public ReadOnly Property DocClassName() As String Implements IReleaseSetupData.DocClassName, IReleaseData.DocClassName
        Public Property Name() As String Implements IReleaseSetupData.Name, IReleaseData.Name
        Public Property UserName() As String Implements IReleaseSetupData.UserName, IReleaseData.UserName
        Public Property Password() As String Implements IReleaseSetupData.Password, IReleaseData.Password
        Public Property ImageFilePath() As String Implements IReleaseSetupData.ImageFilePath, IReleaseData.ImageFilePath
        Public ReadOnly Property CustomProperties() As New CustomProperties Implements IReleaseSetupData.CustomProperties, IReleaseData.CustomProperties
        Public ReadOnly Property IndexFields() As New IndexFields Implements IReleaseSetupData.IndexFields
        Public ReadOnly Property BatchFields() As New BatchFields Implements IReleaseSetupData.BatchFields
        Public ReadOnly Property Links() As New Links Implements IReleaseSetupData.Links
        Public ReadOnly Property ImageFiles() As New ImageFiles Implements IReleaseData.ImageFiles
        Public ReadOnly Property TextFiles() As New TextFiles Implements IReleaseData.TextFiles
        Public ReadOnly Property Values() As New Values Implements IReleaseData.Values

        Public ReadOnly Property BatchVariableNames() As Object Implements IReleaseSetupData.BatchVariableNames
            Get
                Return m_oBatchVariableNames.ToArray()
            End Get
        End Property

        Public ReadOnly Property BatchName() As String Implements IReleaseData.BatchName
            Get
                Return BatchClassName
            End Get
        End Property

#Region "Members the sample batch class leaves at their defaults"
        Public Property _Separators() As Integer Implements IReleaseSetupData._Separators
        Public Property ConnectString() As String Implements IReleaseSetupData.ConnectString, IReleaseData.ConnectString
        Public Property ImageType() As Integer Implements IReleaseSetupData.ImageType
        Public Property GaltarixPDFPath() As String Implements IReleaseSetupData.GaltarixPDFPath, IReleaseData.GaltarixPDFPath
        Public Property GaltarixPDFReleaseScriptEnabled() As Boolean Implements IReleaseSetupData.GaltarixPDFReleaseScriptEnabled, IReleaseData.GaltarixPDFReleaseScriptEnabled
        Public Property SkipFirstPage() As Integer Implements IReleaseSetupData.SkipFirstPage
        Public Property StorageType() As KfxStorageType Implements IReleaseSetupData.StorageType, IReleaseData.StorageType
        Public Property TableName() As String Implements IReleaseSetupData.TableName, IReleaseData.TableName
        Public Property TextFilePath() As String Implements IReleaseSetupData.TextFilePath, IReleaseData.TextFilePath
        Public Property RepositoryDocumentID() As String Implements IReleaseData.RepositoryDocumentID
        Public ReadOnly Property BatchClassDescription() As String Implements IReleaseSetupData.BatchClassDescription, IReleaseData.BatchClassDescription, IReleaseData.BatchDescription, IReleaseData.GaltarixPDFFileName, IReleaseData.RowSeparator, IReleaseSetupData.RowSeparator
        Public ReadOnly Property BatchClassID() As Integer Implements IReleaseSetupData.BatchClassID, IReleaseData.BatchClassID, IReleaseSetupData.BatchClassSupportsNonImageFiles, IReleaseSetupData.DocClassID, IReleaseData.DocClassID, IReleaseSetupData.ExternalBatchClassID, IReleaseSetupData.GaltarixPDFDocClassEnabled, IReleaseSetupData.[New], IReleaseSetupData.ServicePackVersion, IReleaseData.ServicePackVersion, IReleaseSetupData.TextFileEnabled, IReleaseSetupData.UseOriginalFileNames, IReleaseData.UseOriginalFileNames, IReleaseData.ContextID, IReleaseData.UniqueDocumentID
        Public ReadOnly Property ImageTypes() As Object Implements IReleaseSetupData.ImageTypes
        Public Property DocumentCustomStorageString(ByVal name As String) As String Implements IReleaseData.DocumentCustomStorageString
            Get
                Return String.Empty
            End Get
            Set(ByVal value As String)
            End Set
        End Property
        Public Sub Refresh(ByVal doTransaction As Integer) Implements IReleaseSetupData.Refresh
        End Sub
        Public Sub CopyGaltarixPDFFile() Implements IReleaseData.CopyGaltarixPDFFile
        End Sub
        Public Sub CopyGaltarixPDFFileToPath(ByVal pathName As String) Implements IReleaseData.CopyGaltarixPDFFileToPath
        End Sub
        Public Sub DoneWithContext() Implements IReleaseData.DoneWithContext
        End Sub
        Public Sub SetContext(ByVal ContextID As Integer) Implements IReleaseData.SetContext
        End Sub
#End Region

    End Class

End Namespace
