' Stands in for a single text file, holding a name, a type and a document ID supplied by _Init or
' by the Test setters. TextFilesMock copies these three values into a fresh instance when a file
' is added, and it names copied files after DocumentID.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib
    Friend Class TextFileMock
        Implements Galtarix.ReleaseLib.TextFile

        ''' <summary>
        ''' Directory is accepted but not stored, and UID defaults to -1 when omitted.
        ''' </summary>
        Public Sub _Init(ByVal FileName As String, ByVal FileType As KfxTextFileType, Optional ByVal Directory As String = "", Optional ByVal UID As Integer = -1) Implements Galtarix.ReleaseLib.ITextFile._Init
            _filename = FileName
            _filetype = FileType
            _uniqueDocumentID = UID
        End Sub

        Private _filename As String
        Private _filetype As KfxTextFileType
        Private _uniqueDocumentID As Integer

        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Does nothing, with or without a directory; the copying is done by TextFilesMock.Copy.
        ''' </summary>
        Public Sub Copy(Optional ByVal Directory As String = "") Implements Galtarix.ReleaseLib.ITextFile.Copy
        End Sub

        Public Sub Delete(Optional ByVal Directory As String = "") Implements Galtarix.ReleaseLib.ITextFile.Delete

        End Sub

        Public ReadOnly Property FileName() As String Implements Galtarix.ReleaseLib.ITextFile.FileName
            Get
                Return _filename
            End Get
        End Property

        Public WriteOnly Property FileNameTest() As String
            Set(value As String)
                _filename = value
            End Set
        End Property

        Public ReadOnly Property FileType() As KfxTextFileType Implements Galtarix.ReleaseLib.ITextFile.FileType
            Get
                Return _filetype
            End Get
        End Property

        Public WriteOnly Property FileTypeTest() As KfxTextFileType
            Set(value As KfxTextFileType)
                _filetype = value
            End Set
        End Property

        ''' <summary>
        ''' Outside the interface; TextFilesMock reads it when adding and copying. It is 0 until
        ''' _Init or the setter assigns it.
        ''' </summary>
        Public Property DocumentID() As Integer
            Get

                Return _uniqueDocumentID

            End Get
            Set(ByVal value As Integer)

                _uniqueDocumentID = value

            End Set
        End Property

    End Class
End Namespace
