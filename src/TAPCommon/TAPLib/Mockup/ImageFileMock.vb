' Holds the attributes of one image or non-image file as plain fields and touches no files; Copy
' and Delete do nothing. Initialize sets all five attributes that ImageFilesMock.Add carries over
' when it copies a file into its collection. _Init sets only the name and type. The write-only
' ...Test properties let a test overwrite single attributes afterwards.
Imports Galtarix.ReleaseLib

Namespace TAPCommon.TAPLib.Mockup
    ''' <summary>
    ''' The .NET implementation of the IImageFile interface.  This class is used by the automatic unit
    ''' test harness to simulate the COM objects retrieved from the framework. 
    ''' </summary>
    Friend Class ImageFileMock
        Implements IImageFile

        ''' <summary>
        ''' Only the CopiedFileName property reads or writes this field; neither _Init nor
        ''' Initialize sets it.
        ''' </summary>
        Private _copiedFileName As String
        Private _filename As String
        Private _imageType As Integer
        ''' <summary>
        ''' An empty extension marks the file as an image in ImageFilesMock.Copy, which then names
        ''' the copy from the file name or the document ID.
        ''' </summary>
        Private _nonImageFileExtension As String
        Private _rawOriginalFileName As String
        ''' <summary>
        ''' ImageFilesMock.Copy uses this value to name PDF copies.
        ''' </summary>
        Private _uniqueDocumentID As Integer
        Public Property CopiedFileName() As String Implements IImageFile.CopiedFileName
            Get
                Return _copiedFileName
            End Get
            Set(ByVal value As String)
                _copiedFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Directory, DestName and Extension are accepted but not used. The raw name, extension and
        ''' document ID keep whatever they held before.
        ''' </summary>
        Public Sub _Init(ByVal Name As String, ByVal Type As Integer, Optional ByVal Directory As String = "", Optional ByVal DestName As String = "", Optional ByVal Extension As String = "") Implements IImageFile._Init

            _filename = Name
            _imageType = Type

        End Sub

        Public Sub Initialize(ByVal filename As String, ByVal imageType As Integer, ByVal rawOriginalFilename As String, ByVal nonImageFileExtension As String, ByVal documentID As Integer)

            _filename = filename
            _imageType = imageType
            _rawOriginalFileName = rawOriginalFilename
            _nonImageFileExtension = nonImageFileExtension
            _uniqueDocumentID = documentID

        End Sub

        ''' <summary>
        ''' Does nothing, so no file appears on disk and CopiedFileName is left unchanged.
        ''' </summary>
        Public Sub Copy(Optional ByVal Directory As String = "") Implements IImageFile.Copy

        End Sub

        ''' <summary>
        ''' Also does nothing; the file named by FileName stays where it is.
        ''' </summary>
        Public Sub Delete(Optional ByVal Directory As String = "") Implements IImageFile.Delete

        End Sub

        Public ReadOnly Property FileName() As String Implements IImageFile.FileName

            Get

                Return _filename

            End Get

        End Property

        ' For testing
        Public WriteOnly Property FileNameTest() As String
            Set(ByVal value As String)
                _filename = value
            End Set
        End Property

        Public ReadOnly Property ImageType() As Integer Implements IImageFile.ImageType

            Get

                Return _imageType

            End Get

        End Property

        ' For unit testing.
        Public WriteOnly Property ImageTypeTest() As Integer
            Set(ByVal value As Integer)
                _imageType = value
            End Set
        End Property

        Public ReadOnly Property NonImageFileExtension() As String Implements IImageFile.NonImageFileExtension

            Get

                Return _nonImageFileExtension

            End Get

        End Property

        Public WriteOnly Property NonImageFileExtensionTest() As String
            Set(ByVal value As String)
                _nonImageFileExtension = value
            End Set
        End Property

        Public ReadOnly Property RawOriginalFileName() As String Implements IImageFile.RawOriginalFileName

            Get

                Return _rawOriginalFileName

            End Get

        End Property

        ' For unit testing
        Public WriteOnly Property RawOriginalFileNameTest() As String
            Set(ByVal value As String)
                _rawOriginalFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Not part of the interface; ImageFilesMock reads it through the concrete type.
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
