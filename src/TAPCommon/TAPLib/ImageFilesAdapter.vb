' Wraps the release library's image file collection behind IImageFilesNet and forwards each member
' to the COM object held in _imageFiles. Every member first calls CheckDisposed, so once Dispose
' has released the COM object, any further call throws ObjectDisposedException instead of reaching
' it. The adapter takes the COM reference in its constructor and owns it from then on, and Dispose
' hands it to ComDisposer.Release at most once.
Option Explicit On
Option Strict On

Namespace TAPCommon.TAPLib
Friend Class ImageFilesAdapter
    Implements IImageFilesNet, IDisposable

    Private _imageFiles As Galtarix.ReleaseLib.ImageFiles

    Private _disposed as Boolean

    ''' <summary>
    ''' StackFrame(1) is the frame of the member that called this check, so the message names that
    ''' member, for example 'ImageFilesAdapter.get_Count' for the Count getter.
    ''' </summary>
    Protected Sub CheckDisposed()
        If _disposed Then
            Dim stack As New System.Diagnostics.StackFrame(1, False)
            Dim strText As String = stack.GetMethod().ReflectedType.Name & "." & stack.GetMethod().Name
            Throw New ObjectDisposedException(String.Format("Attempt to access method '{0}' after disposed", strText))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The _disposed guard makes repeated calls do nothing. Only the True path releases the COM
    ''' collection; the False path logs an error and leaves it unreleased, yet both paths mark the
    ''' adapter disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal bDisposing As System.Boolean)
        If _disposed Then
            Return
        End If
        If bDisposing Then
            ComDisposer.Release(_imageFiles)
        Else
            Dim msg As [String] = "Failed to call Dispose() on " & Me.GetType().Name
            Logger.Log(msg, False, Logger.TraceLevel.Error)
        End If
        _disposed = True
    End Sub

    Public Sub New(ByVal imageFiles As Galtarix.ReleaseLib.ImageFiles)
        Me._imageFiles = imageFiles
    End Sub

    Public Sub Add(ByVal Item As Galtarix.ReleaseLib.IImageFile, ByVal Key As String) Implements IImageFilesNet.Add
        CheckDisposed()
        _imageFiles.Add(Item, Key)
    End Sub

    Public ReadOnly Property ContainsNonImageFile() As Integer Implements IImageFilesNet.ContainsNonImageFile
        Get
            CheckDisposed()
            Return _imageFiles.ContainsNonImageFile
        End Get
    End Property

    ''' <summary>
    ''' The enum is converted to Integer because the COM Copy takes a plain integer. The defaults,
    ''' an empty directory and AC_IMAGE_TYPE.NONE, are passed through unchanged.
    ''' </summary>
    Public Sub Copy(Optional ByVal Directory As String = "", Optional ByVal ImageType As AC_IMAGE_TYPE = AC_IMAGE_TYPE.NONE) Implements IImageFilesNet.Copy
        CheckDisposed()
        _imageFiles.Copy(Directory, CType(ImageType, Integer))
    End Sub

    Public ReadOnly Property Count() As Integer Implements IImageFilesNet.Count
        Get
            CheckDisposed()
            Return _imageFiles.Count
        End Get
    End Property

    Public Sub Delete(Optional ByVal Directory As String = "") Implements IImageFilesNet.Delete
        CheckDisposed()
        _imageFiles.Delete(Directory)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IImageFilesNet.GetEnumerator
        CheckDisposed()
        Return _imageFiles.GetEnumerator()
    End Function

    Public ReadOnly Property NonImageFilesReleasedDirectory() As String Implements IImageFilesNet.NonImageFilesReleasedDirectory
        Get
            CheckDisposed()
            Return _imageFiles.NonImageFilesReleasedDirectory
        End Get
    End Property

    ''' <summary>
    ''' Exposed as IsReadOnly but backed by the COM ReadOnly property; the Integer is passed both
    ''' ways without translation.
    ''' </summary>
    Public Property IsReadOnly() As Integer Implements IImageFilesNet.IsReadOnly
        Get
            CheckDisposed()
            Return _imageFiles.ReadOnly
        End Get
        Set(ByVal Value As Integer)
            CheckDisposed()
            _imageFiles.ReadOnly = Value
        End Set
    End Property

    Public ReadOnly Property ReleasedDirectory() As String Implements IImageFilesNet.ReleasedDirectory
        Get
            CheckDisposed()
            Return _imageFiles.ReleasedDirectory
        End Get
    End Property

    Public ReadOnly Property ReleasedToDirectory() As Integer Implements IImageFilesNet.ReleasedToDirectory
        Get
            CheckDisposed()
            Return _imageFiles.ReleasedToDirectory
        End Get
    End Property

    Public Sub Remove(ByVal Key As Object) Implements IImageFilesNet.Remove
        CheckDisposed()
        _imageFiles.Remove(Key)
    End Sub
End Class
End Namespace
