Imports System.IO

Namespace TAPCommon.TAPLib
    ''' <summary>
    ''' Folder, help file and field helpers shared by the release and setup code.
    ''' </summary>
    Friend Class GeneralUtil

        ''' <summary>
        ''' Creates a new, uniquely named folder under the parent and returns its full path.
        ''' </summary>
        Public Shared Function TAPCreateUniqueSubDir(ByVal parent As String) As String
            Return Directory.CreateDirectory(Path.Combine(parent, Guid.NewGuid().ToString("N"))).FullName
        End Function

        ''' <summary>
        ''' Deletes the folder with everything in it.
        ''' </summary>
        Public Shared Sub TAPRemoveDirectory(ByVal folder As String)
            Directory.Delete(folder, True)
        End Sub

        ''' <summary>
        ''' Full path of a help file shipped in the plug-in's own folder. The name may use
        ''' backslashes, e.g. "KCECFax_help\KECFax\KECFax_help\c_welcome.html".
        ''' </summary>
        Public Shared Function GetHelpFilePath(ByVal name As String) As String
            Dim strFolder As String = Path.GetDirectoryName(GetType(GeneralUtil).Assembly.Location)
            Return Path.Combine(strFolder, name.Replace("\"c, Path.DirectorySeparatorChar))
        End Function

        ''' <summary>
        ''' A folder index field belongs to a folder class.
        ''' </summary>
        Public Shared Function IsFolderIndexField(ByVal field As Galtarix.ReleaseLib.IIndexField) As Boolean
            Return Not String.IsNullOrEmpty(field.FolderClassName)
        End Function

        ''' <summary>
        ''' The capture host's install folder: the folder above the running host program's bin folder.
        ''' </summary>
        Public Shared Function GetACInstallDir() As String
            Dim strProgram As String = Process.GetCurrentProcess().MainModule.FileName
            Return Directory.GetParent(Path.GetDirectoryName(strProgram)).FullName
        End Function

    End Class
End Namespace
