' Names the embedded configuration templates and reads them as text from the executing assembly's
' resources. BiscomFAXCOMConnector, for example, passes CONFIG_BISCOM to GetConfig in its
' BuildConfiguration.
Imports System.IO
Imports System.Reflection
Imports System.Security

Namespace FaxRel.Connector
Class FaxConfigUtil

    Public ReadOnly Property CONFIG_BISCOM() As String
        Get
            Return "biscom-SolutionConfig.xml"
        End Get
    End Property

    Public ReadOnly Property CONFIG_KCS() As String
        Get
            Return "kcs-SolutionConfig.xml"
        End Get
    End Property
    Public ReadOnly Property CONFIG_CAPTARIS() As String
        Get
            Return "rightfax-SolutionConfig.xml"
        End Get
    End Property

    Public ReadOnly Property CONFIG_TESTMODE() As String
        Get
            Return "testmode-SolutionConfig.xml"
        End Get
    End Property

    Public ReadOnly Property LIBRARY_DIR() As String
        Get
            ' Starts as an explanatory sentence rather than a path and keeps it when reading the
            ' assembly location throws SecurityException, so callers then get that text instead of
            ' a directory.
            Dim strResult As String = "Could not evaluate the library path."

            Dim oAssembly As Assembly = Assembly.GetExecutingAssembly()

            Try
                Dim oFileInfo As New FileInfo(oAssembly.Location)
                strResult = oFileInfo.Directory.FullName
            Catch ex As SecurityException

            End Try

            Return strResult
        End Get
    End Property

    Public Function GetConfig(ByVal strName As String) As String
        Dim strResult As String

        Dim oAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' The resource name is the namespace plus the file name, e.g.
        ' "Galtarix.FaxRel.Connector.kcs-SolutionConfig.xml". An unknown name yields an empty
        ' string, not an error.
        Dim oStream As Stream = oAssembly.GetManifestResourceStream("Galtarix.FaxRel.Connector" & "." & strName)
        strResult = String.Empty
        If oStream IsNot Nothing Then
            ' Disposing the reader also closes the underlying stream; StreamReader decodes with
            ' its default, UTF-8 with byte order mark detection.
            Using oReader As StreamReader = New StreamReader(oStream)
                strResult = oReader.ReadToEnd()
                oReader.Close()
            End Using
            oStream.Close()
        End If

        Return strResult
    End Function
End Class
End Namespace
