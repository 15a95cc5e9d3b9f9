Imports System.Runtime.InteropServices
Imports Galtarix.ReleaseLib
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.FaxRel.Connector

Namespace FaxRel.COM

    ''' <summary>
    ''' The release script that the capture host creates by its ProgId: it faxes each released
    ''' document through the connector that setup stored.
    ''' </summary>
    <ComVisible(True), _
     ProgId("Galtarix.FaxRel.ReleaseScript"), _
     ClassInterface(ClassInterfaceType.None)> _
    Public Class FaxReleaseScript
        Implements IKfxReleaseScript

        ''' <summary>
        ''' The host's release data as last set through DocumentData. OpenScript wraps it once, and
        ''' each ReleaseDoc wraps it again, so the host must set it before either call.
        ''' </summary>
        Private m_oDocumentData As IReleaseData
        ''' <summary>
        ''' Wraps the data that was current at OpenScript. Logger and Release both use this same
        ''' adapter until CloseScript disposes it.
        ''' </summary>
        Private m_oReleaseDataNet As ReleaseDataAdapter
        ''' <summary>
        ''' Created and started in OpenScript. It stays Nothing if OpenScript throws before it is
        ''' built, which is why CloseScript checks it before shutting the fax engine down.
        ''' </summary>
        Private m_oRelease As Release

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The host sets it again for every document.
        ''' </summary>
        Public Property DocumentData() As IReleaseData Implements IKfxReleaseScript.DocumentData
            Get
                Return m_oDocumentData
            End Get
            Set(ByVal value As IReleaseData)
                m_oDocumentData = value
            End Set
        End Property

        Public Function OpenScript() As KfxReturnValue Implements IKfxReleaseScript.OpenScript
            Try
                ' Any exception from these steps is logged and turned into the error value. The
                ' example host calls ReleaseDoc and CloseScript only after this returns
                ' KFX_REL_SUCCESS.
                m_oReleaseDataNet = New ReleaseDataAdapter(m_oDocumentData)
                Logger.InitReleaseData(m_oReleaseDataNet, My.Resources.COMMON_SHORT_TITLE)
                m_oRelease = New Release(m_oReleaseDataNet)
                m_oRelease.InitializeFax()
                Return KfxReturnValue.KFX_REL_SUCCESS
            Catch ex As Exception
                Return FaxReleaseSetupScript.ScriptFailed(ex)
            End Try
        End Function

        Public Function ReleaseDoc() As KfxReturnValue Implements IKfxReleaseScript.ReleaseDoc
            Try
                ' A new adapter wraps the current document's data and is disposed once Release
                ' returns. The adapter made at open time stays with Release. If OpenScript never
                ' built m_oRelease, the call throws and ends in ScriptFailed.
                Using oDocumentDataNet As New ReleaseDataAdapter(m_oDocumentData)
                    Return m_oRelease.ReleaseDoc(oDocumentDataNet)
                End Using
            Catch ex As Exception
                Return FaxReleaseSetupScript.ScriptFailed(ex)
            End Try
        End Function

        Public Function CloseScript() As KfxReturnValue Implements IKfxReleaseScript.CloseScript
            Try
                If m_oRelease IsNot Nothing Then
                    ' The fax engine is shut down before the adapter that Release was built on is
                    ' disposed.
                    m_oRelease.DeInitializeFax()
                End If
                m_oReleaseDataNet.Dispose()
                ' Logger.Close runs last. An exception in either earlier step skips it and goes to
                ' ScriptFailed, which logs through Logger instead.
                Logger.Close()
                Return KfxReturnValue.KFX_REL_SUCCESS
            Catch ex As Exception
                Return FaxReleaseSetupScript.ScriptFailed(ex)
            End Try
        End Function

    End Class

End Namespace
