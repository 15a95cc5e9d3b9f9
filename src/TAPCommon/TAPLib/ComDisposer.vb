Imports System.Runtime.InteropServices

Namespace TAPCommon.TAPLib
''' <summary>
''' Releases one host item at the end of a Using block, if it is a COM object.
''' </summary>
Friend Class ComDisposer
    Implements IDisposable

    Private m_oItem As Object

    Public Sub New(ByVal item As Object)
        m_oItem = item
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release(m_oItem)
        m_oItem = Nothing
    End Sub

    ''' <summary>
    ''' Managed objects are left alone: ReleaseComObject throws for them.
    ''' </summary>
    Public Shared Sub Release(ByVal item As Object)
        If item IsNot Nothing AndAlso Marshal.IsComObject(item) Then
            Marshal.ReleaseComObject(item)
        End If
    End Sub
End Class
End Namespace
