Imports System.Xml.Linq

''' <summary>
''' Plays the capture host for the tests through the example's own path, on copies of the sample
''' batch class in a folder of their own.
''' </summary>
Public Module TestHost

    Public ReadOnly Property ExampleFolder() As String
        Get
            Dim strFolder As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(strFolder, "example", "batchclass.xml"))
                strFolder = Path.GetDirectoryName(strFolder.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Return Path.Combine(strFolder, "example")
        End Get
    End Property

    Public ReadOnly Property SampleDocument() As String
        Get
            Return Path.Combine(ExampleFolder, "document.xml")
        End Get
    End Property

    ''' <summary>
    ''' Copies the sample batch class, with its server path pointed at a new server folder.
    ''' </summary>
    Public Function CopySample(Optional ByVal bServerPresent As Boolean = True) As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "galtarix-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        If bServerPresent Then Directory.CreateDirectory(Path.Combine(strFolder, "server"))
        Dim oClass As XElement = XElement.Load(Path.Combine(ExampleFolder, "batchclass.xml"))
        SetProperty(oClass, "PATH", Path.Combine(strFolder, "server"))
        Dim strFile As String = Path.Combine(strFolder, "batchclass.xml")
        oClass.Save(strFile)
        Return strFile
    End Function

    Public Function ServerFolder(ByVal strBatchClassFile As String) As String
        Return Path.Combine(Path.GetDirectoryName(strBatchClassFile), "server")
    End Function

    ''' <summary>
    ''' Sets, or with Nothing removes, a stored custom property of the batch class file.
    ''' </summary>
    Public Sub SetProperty(ByVal oClass As XElement, ByVal strName As String, ByVal strValue As String)
        Dim oProperty As XElement = oClass.Element("Release").Elements("CustomProperty").FirstOrDefault(Function(p) CStr(p.Attribute("Name")) = strName)
        If oProperty IsNot Nothing Then oProperty.Remove()
        If strValue IsNot Nothing Then oClass.Element("Release").Add(New XElement("CustomProperty", New XAttribute("Name", strName), New XAttribute("Value", strValue)))
    End Sub

    ''' <summary>
    ''' Changes the batch class file in place.
    ''' </summary>
    Public Sub EditSample(ByVal strFile As String, ByVal oEdit As Action(Of XElement))
        Dim oClass As XElement = XElement.Load(strFile)
        oEdit(oClass)
        oClass.Save(strFile)
    End Sub

    ''' <summary>
    ''' Runs the example as the README does and returns its exit code, the host's return value.
    ''' </summary>
    Public Function RunHost(ByVal ParamArray args As String()) As Integer
        Return CaptureHost.CaptureHost.Main(args)
    End Function

    Public Function Outbox(ByVal strBatchClassFile As String) As List(Of XElement)
        Dim strOutbox As String = Path.Combine(ServerFolder(strBatchClassFile), "outbox")
        If Not Directory.Exists(strOutbox) Then Return New List(Of XElement)
        Return Directory.GetFiles(strOutbox, "*.xml").OrderBy(Function(f) f).Select(Function(f) XElement.Load(f)).ToList()
    End Function

End Module
