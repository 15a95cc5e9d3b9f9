Imports System.Runtime.InteropServices
Imports Galtarix.ReleaseLib
Imports Galtarix.TAPCommon.TAPLib
Imports Galtarix.FaxRel.Connector

Namespace FaxRel.COM

    ''' <summary>
    ''' The setup script that the capture host creates by its ProgId: it wraps the host's setup data
    ''' and hands it to the setup dialog and to the field event handler.
    ''' </summary>
    <ComVisible(True), _
     ProgId("Galtarix.FaxRel.SetupScript"), _
     ClassInterface(ClassInterfaceType.None)> _
    Public Class FaxReleaseSetupScript
        Implements IKfxReleaseSetupScript

        Private m_oSetupData As IReleaseSetupData
        Private m_oSetupDataNet As ReleaseSetupDataAdapter
        Private m_oActionEventHandler As ActionEventHandler

        Public Sub New()
        End Sub

        Public Property SetupData() As IReleaseSetupData Implements IKfxReleaseSetupScript.SetupData
            Get
                Return m_oSetupData
            End Get
            Set(ByVal value As IReleaseSetupData)
                m_oSetupData = value
            End Set
        End Property

        ''' <summary>
        ''' The event handler lives until CloseScript, so its flags carry from a field event to the
        ''' next post-load.
        ''' </summary>
        Public Function OpenScript() As KfxReturnValue Implements IKfxReleaseSetupScript.OpenScript
            Try
                m_oSetupDataNet = New ReleaseSetupDataAdapter(m_oSetupData)
                Logger.InitReleaseSetupData(m_oSetupDataNet, My.Resources.COMMON_SHORT_TITLE)
                m_oActionEventHandler = New ActionEventHandler()
                Return KfxReturnValue.KFX_REL_SUCCESS
            Catch ex As Exception
                Return ScriptFailed(ex)
            End Try
        End Function

        Public Function RunUI() As KfxReturnValue Implements IKfxReleaseSetupScript.RunUI
            Try
                Return New Setup().ShowForm(m_oSetupDataNet)
            Catch ex As Exception
                Return ScriptFailed(ex)
            End Try
        End Function

        Public Function ActionEvent(ByRef ActionID As KfxActionValue, ByRef strData1 As String, ByRef strData2 As String) As KfxReturnValue Implements IKfxReleaseSetupScript.ActionEvent
            Try
                Return m_oActionEventHandler.ActionEvent(m_oSetupDataNet, ActionID, strData1, strData2)
            Catch ex As Exception
                Return ScriptFailed(ex)
            End Try
        End Function

        Public Function CloseScript() As KfxReturnValue Implements IKfxReleaseSetupScript.CloseScript
            Try
                m_oSetupDataNet.Dispose()
                Logger.Close()
                Return KfxReturnValue.KFX_REL_SUCCESS
            Catch ex As Exception
                Return ScriptFailed(ex)
            End Try
        End Function

        ''' <summary>
        ''' Logs the error and gives the host the error value.
        ''' </summary>
        Friend Shared Function ScriptFailed(ByVal ex As Exception) As KfxReturnValue
            Logger.Log(ex, False, Logger.TraceLevel.Error)
            Return KfxReturnValue.KFX_REL_ERR_UNEXPECTED_COMPONENT_ERROR
        End Function

    End Class

End Namespace
