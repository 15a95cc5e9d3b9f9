Imports System.IO
Imports Microsoft.Win32
Imports Galtarix.ReleaseLib

''' <summary>
''' Plays the capture host: creates the plug-in's scripts by their ProgIds and calls them in the
''' host's order, on a batch class file and a document file.
''' </summary>
Public Module CaptureHost

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: CaptureHost setup <batch class file>")
            Console.WriteLine("       CaptureHost event <batch class file> <action> [data1 [data2]] [<action> ...]")
            Console.WriteLine("       CaptureHost release <batch class file> <document file>")
            Return 2
        End If
        SetRegistryValues()
        Dim eResult As KfxReturnValue
        Select Case args(0)
            Case "setup"
                Dim oScript As Object = CreateObject("Galtarix.FaxRel.SetupScript")
                oScript.SetupData = New BatchClassData(args(1))
                oScript.OpenScript()
                eResult = oScript.RunUI()
                oScript.CloseScript()
            Case "event"
                Dim oData As New BatchClassData(args(1))
                Dim oScript As Object = CreateObject("Galtarix.FaxRel.SetupScript")
                oScript.SetupData = oData
                oScript.OpenScript()
                ' The host keeps the script open and sends it each event in turn. An argument that
                ' names an action starts the next event; the one or two after it are its data.
                Dim nArg As Integer = 2
                Do While nArg < args.Length
                    Dim eAction As KfxActionValue = CType([Enum].Parse(GetType(KfxActionValue), args(nArg)), KfxActionValue)
                    Dim oEventData As New List(Of String)
                    nArg += 1
                    While nArg < args.Length AndAlso Not [Enum].IsDefined(GetType(KfxActionValue), args(nArg))
                        oEventData.Add(args(nArg))
                        nArg += 1
                    End While
                    oEventData.AddRange({"", ""})
                    eResult = oScript.ActionEvent(eAction, oEventData(0), oEventData(1))
                    Console.WriteLine("{0}: {1} ({2})", eAction, eResult, CInt(eResult))
                    If eResult <> KfxReturnValue.kfxReturnOK Then Exit Do
                Loop
                oScript.CloseScript()
                ' The host saves the batch class when the events succeed.
                If eResult = KfxReturnValue.kfxReturnOK Then oData.Apply()
            Case "release"
                Dim oScript As Object = CreateObject("Galtarix.FaxRel.ReleaseScript")
                oScript.DocumentData = New BatchClassData(args(1), args(2))
                eResult = oScript.OpenScript()
                If eResult = KfxReturnValue.KFX_REL_SUCCESS Then
                    eResult = oScript.ReleaseDoc()
                    oScript.CloseScript()
                End If
            Case Else
                Console.WriteLine("unknown command: " & args(0))
                Return 2
        End Select
        Console.WriteLine("Result: {0} ({1})", eResult, CInt(eResult))
        Return CInt(eResult)
    End Function

    ''' <summary>
    ''' Points the registry values that the connectors read at folders and files on this machine,
    ''' in a registry store of the example's own.
    ''' </summary>
    Public Sub SetRegistryValues()
        Dim strStore As String = Path.Combine(Path.GetTempPath(), "galtarix-capture", "registry")
        Directory.CreateDirectory(strStore)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", strStore)
        Dim strPlugIn As String = GetType(Galtarix.FaxRel.COM.FaxReleaseScript).Assembly.Location
        Dim strPlugInFolder As String = Path.GetDirectoryName(strPlugIn)
        Dim strServer As String = Path.GetFullPath(Path.Combine("example", "fax-server"))
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Galtarix Image Products\Release Scripts\KCEC Fax", "DllPath", strPlugInFolder)
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Galtarix Image Products\Release Scripts\KCEC Fax", "XsltCreateConfig", Path.Combine(strPlugInFolder, "CreateConfig.xslt"))
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\RightFax\Install", "RFServerName", strServer)
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\RightFax\Install", "InstallDir", strPlugInFolder)
        Registry.SetValue("HKEY_CURRENT_USER\Software\Biscom\FaxComApi\1.0", "FaxServerName", strServer)
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Biscom\FAXCOM Suite for Windows Client\Lan", "BisFMPath", strPlugIn)
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Biscom\FAXCOM Manager", "FaxcomManagerPath", strPlugIn)
    End Sub

End Module
