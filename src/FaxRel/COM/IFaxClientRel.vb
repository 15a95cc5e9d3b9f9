Imports System.Runtime.InteropServices
Imports Galtarix.ReleaseLib

Namespace FaxRel.COM

    ''' <summary>
    ''' ComVisible with IDispatch-only binding, so COM callers bind late by member name. Renaming or
    ''' removing members breaks those callers without any compile error.
    ''' </summary>
    <ComVisible(True), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface IKfxReleaseScript
        ''' <summary>
        ''' Sets the document data.
        ''' </summary>
        ''' <remarks></remarks>
        Property DocumentData() As IReleaseData

        ''' <summary>
        ''' Open the Release script
        ''' </summary>
        ''' <remarks></remarks>
        Function OpenScript() As KfxReturnValue

        ''' <summary>
        ''' Closing the Release script
        ''' </summary>
        ''' <remarks></remarks>
        Function CloseScript() As KfxReturnValue

        ''' <summary>
        ''' Release the document
        ''' </summary>
        ''' <returns> ReleaseReturnValue.KfxRELEASEDONE or -99 when Release is error </returns>
        ''' <remarks></remarks>
        Function ReleaseDoc() As KfxReturnValue

    End Interface

    ''' <summary>
    ''' This interface is used for specifying the COM Interface 
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(True), _
     InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface IKfxReleaseSetupScript

        ''' <summary>
        ''' Set the setup data
        ''' </summary>
        ''' <remarks></remarks>
        Property SetupData() As IReleaseSetupData

        ''' <summary>
        ''' Open the setup script
        ''' </summary>
        ''' <remarks></remarks>
        Function OpenScript() As KfxReturnValue

        ''' <summary>
        ''' Close the setup script
        ''' </summary>
        ''' <remarks></remarks>
        Function CloseScript() As KfxReturnValue

        ''' <summary>
        ''' Cancels and OK button actions
        ''' </summary>
        ''' <param name="ActionID">KAofDONE or KAofCANCEL</param>
        ''' <param name="strData1"></param>
        ''' <param name="strData2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function ActionEvent(ByRef ActionID As KfxActionValue, _
                             ByRef strData1 As String, _
                             ByRef strData2 As String) As KfxReturnValue

        ''' <summary>
        ''' Shows the UI of the setup script 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function RunUI() As KfxReturnValue
    End Interface

End Namespace
