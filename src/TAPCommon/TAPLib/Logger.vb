Imports Galtarix.ReleaseLib
Imports System.Xml
Imports System.Xml.XPath

Namespace TAPCommon.TAPLib
	''' <summary>
	''' Shared logging helper. Errors always go to the capture system's release log. Messages at or
	''' below the configured switch level go to the trace listeners. Errors and warnings can also
	''' show a message box. All state is shared, so the last Init call applies to every caller.
	''' </summary>
	Friend Class Logger

#Region "Declarations"

#Disable Warning
        ''' <summary>
        ''' The values match System.Diagnostics.TraceLevel numerically, from Error 1 to Verbose 4,
        ''' but WriteToLog maps them by name in its Select.
        ''' </summary>
        Public Enum TraceLevel
            [Error] = 1
            Warning = 2
            Info = 3
            Verbose = 4
        End Enum
#Enable Warning

        ''' <summary>
        ''' The level is read from the switch named "TraceLevelSwitch" in the application config.
        ''' With no entry it stays Off, so only the release log and the dialogs receive output.
        ''' </summary>
        Private Shared _traceLevelSwitch As New System.Diagnostics.TraceSwitch("TraceLevelSwitch", "Trace Switch that determines the logging level")

        Private Shared _releaseData As IReleaseDataNet
        Private Shared _releaseSetupData As IReleaseSetupDataNet

        Private Shared _isILoggableException As Boolean

        Private Shared _releaseScriptName As String

#End Region

#Region "Methods"

        ''' <summary>
        ''' Both Init methods overwrite the shared script name, which is used as the dialog caption
        ''' and in the timestamped trace lines.
        ''' </summary>
        Public Shared Sub InitReleaseData(ByVal releaseDataObj As IReleaseDataNet, ByVal scriptName As String)

            ' save the release script name
            _releaseScriptName = scriptName

            ' save reference to the ReleaseData object
            _releaseData = releaseDataObj

        End Sub

        Public Shared Sub InitReleaseSetupData(ByVal releaseSetupDataObj As IReleaseSetupDataNet, ByVal scriptName As String)

            ' save the release script name
            _releaseScriptName = scriptName

            ' save reference to the SetupData object
            _releaseSetupData = releaseSetupDataObj

        End Sub

        Public Shared Sub Log(ByVal messageDescription As String, _
                              ByVal errorNumber As Integer, _
                              ByVal displayDialog As Boolean, _
                              ByVal traceLevel As TraceLevel)

            ' The flag is shared and read by WriteToLog, so each overload sets it immediately
            ' before the call.
            _isILoggableException = False

            WriteToLog(messageDescription, errorNumber, displayDialog, traceLevel)

        End Sub

        Public Shared Sub Log(ByVal messageDescription As String, _
                              ByVal displayDialog As Boolean, _
                              ByVal traceLevel As TraceLevel)

            _isILoggableException = False

            WriteToLog(messageDescription, 0, displayDialog, traceLevel)

        End Sub

        Public Shared Sub Log(ByVal exception As Exception, _
                               ByVal displayDialog As Boolean, _
                               ByVal traceLevel As TraceLevel)

            If TypeOf exception Is ILoggableException Then

                Dim logException As ILoggableException = CType(exception, ILoggableException)

                ' Loggable exceptions skip the caller lookup, so the method name passed on is
                ' Nothing.
                _isILoggableException = True

                WriteToLog(logException.Details, 0, displayDialog, traceLevel)

            Else

                _isILoggableException = False

                WriteToLog(exception.Message, 0, displayDialog, traceLevel)

            End If

        End Sub

        Private Shared Sub WriteToLog(ByVal messageDescription As String, _
                                      ByVal errorNumber As Integer, _
                                      ByVal displayDialog As Boolean, _
                                      ByVal traceLevel As TraceLevel)

            ' Stays Nothing when the caller lookup is skipped, which leaves an empty method column
            ' in the trace line and the release log source.
            Dim methodName As String = Nothing

            'get the name of the method that called this method
            If _isILoggableException = False Then GetCallerInfo(methodName)

            Select Case traceLevel
                Case TraceLevel.Error

                    ' Errors reach the release log whatever the switch level is, even Off.
                    LogAscent(messageDescription, errorNumber, methodName)

                    If _traceLevelSwitch.Level <> System.Diagnostics.TraceLevel.Off Then

                        CheckOutputDirectoryExists()
                        System.Diagnostics.Trace.WriteLine(FormatMessage(messageDescription, methodName))

                    End If

                    If displayDialog = True Then

                        MessageBox.Show(messageDescription, _releaseScriptName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End If
                Case TraceLevel.Warning

                    ' Warnings are traced at every switch level except Off and Error.
                    If _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Warning Or _
                       _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Info Or _
                       _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Verbose Then

                        CheckOutputDirectoryExists()
                        System.Diagnostics.Trace.WriteLine(FormatMessage(messageDescription, methodName))

                    End If

                    If displayDialog = True Then

                        MessageBox.Show(messageDescription, _releaseScriptName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                Case TraceLevel.Info

                    If _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Info Or _
                       _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Verbose Then

                        CheckOutputDirectoryExists()
                        ' Info and Verbose lines carry only a "----> " prefix, with no time,
                        ' script or method name.
                        System.Diagnostics.Trace.WriteLine(FormatMessage(messageDescription))

                    End If

                Case TraceLevel.Verbose

                    If _traceLevelSwitch.Level = System.Diagnostics.TraceLevel.Verbose Then

                        CheckOutputDirectoryExists()
                        System.Diagnostics.Trace.WriteLine(FormatMessage(messageDescription))

                    End If

            End Select

        End Sub

        ' Check to see if the directory to which we want to output information about errors
        ' exists.  If it doesn't try to create it.
        Private Shared Sub CheckOutputDirectoryExists()

            ' Get the release scripts configuration file and dump the XML nodes into a document 
            ' navigator so we can find the location of the directory to which error information can be output.
            Dim readerSettings As New XmlReaderSettings()
            ' DTDs are skipped and no external resources are resolved while the config file is
            ' read.
            readerSettings.DtdProcessing = DtdProcessing.Ignore
            readerSettings.XmlResolver = Nothing

            Dim xpathDocument As XPathDocument
            ' The config file is read again on every trace write that reaches this method.
            Using configReader As XmlReader = XmlReader.Create(GeneralUtil.GetACInstallDir & "/bin/Release.exe.config", readerSettings)
                xpathDocument = New XPathDocument(configReader)
            End Using
            Dim xpathDocumentNav As XPathNavigator = xpathDocument.CreateNavigator()

            ' Filter for the specific node that contains the VB_Release.log file path
            Dim query As String = "/configuration/system.diagnostics/trace/listeners/add" & _
                                  "[@name=""ReleaseScriptListener"" and " & _
                                  "@type=""System.Diagnostics.TextWriterTraceListener""]"

            Dim xpathNodeIterator As XPathNodeIterator = xpathDocumentNav.Select(query)

            ' Only the first matching listener element is used.
            xpathNodeIterator.MoveNext()

            Dim xpathNavigator As XPathNavigator = xpathNodeIterator.Current

            ' Get the path to the location of the VB_Release.log file.
            ' Check the length of the directory.  If it is greater than 0, then a directory has been specified and an error
            ' condition file for this script will be output.
            Dim tapErrorFilePath As String = xpathNavigator.GetAttribute("initializeData", "")

            If Not (tapErrorFilePath.Equals(String.Empty)) Then

                '/*************************************************************************************************/
                ' Issue : 672882 - drop the file name
                ' <CreationDate Date="18-Jan-2008" />
                '/*************************************************************************************************/   
                ' Keeps the folder of the full path, e.g. "C:\Logs\Release.log" gives "C:\Logs", and
                ' a bare file name gives the current folder.
                Dim tapErrorDirectory As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(tapErrorFilePath))

                ' Check if the directory exists, if it doesn't attempt to create it.
                Try

                    If Not System.IO.Directory.Exists(tapErrorDirectory) Then

                        System.IO.Directory.CreateDirectory(tapErrorDirectory)

                    End If

                Catch ex As Exception

                    ' A failure here is reported to the release log and not rethrown, so the trace
                    ' write still goes ahead.
                    LogAscent(String.Format("Cannot create the log output directory {0}.  Exception details:  {1}", tapErrorDirectory, ex.Message), 0, "TAPCommon.TAPLib.Logger.CheckOutputDirectoryExists()")

                End Try

            Else

                ' There is no output directory for the error log file.
                LogAscent("Cannot find the log output directory in the application configuration file.", 0, "TAPCommon.TAPLib.Logger.CheckOutputDirectoryExists()")

            End If

        End Sub

        'Obtains the Class and Method that called this method.
        Private Shared Sub GetCallerInfo(ByRef caller As String)

            ' Frame 0 is this method, 1 is WriteToLog, 2 is the public Log overload and 3 is its
            ' caller. Adding or removing a call layer in between shifts the method that gets
            ' reported.
            Dim stackFrame As New StackFrame(3, True)
            Dim declaringType As String = stackFrame.GetMethod().ReflectedType.FullName
            Dim methodName As String = stackFrame.GetMethod().Name

            caller = declaringType & "." & methodName

        End Sub

        Private Shared Function FormatMessage(ByVal messageDescription As String) As String

            Return "----> " & messageDescription

        End Function

        Private Shared Function FormatMessage(ByVal messageDescription As String, ByVal methodName As String) As String

            ' Now is turned into text with the current culture's date and time format.
            Return Now & ", " & _releaseScriptName & ", " & methodName & ", " & messageDescription

        End Function

        ''' <summary>
        ''' Writes nothing if neither Init method has been called, so early errors reach only the
        ''' trace and the dialog.
        ''' </summary>
        Private Shared Sub LogAscent(ByVal messageDescription As String, _
                                     ByVal errorNumber As Integer, _
                                     ByVal methodName As String)

            ' The assembly name prefixes the method name in the source column of every entry.
            Dim project As String = System.Reflection.Assembly.GetExecutingAssembly().GetName.Name

            ' Write to the release.log file, but only if there is 
            ' a valid reference to a release data or release setup object
            If (_releaseData Is Nothing) And (_releaseSetupData Is Nothing) Then

                ' Both objects are not available
                Exit Sub

            Else

                Dim cur As Integer
                ' Messages are split into 800-character entries. For example, a 1700-character
                ' message becomes three entries of 800, 800 and 100 characters, and the last two
                ' are prefixed "Message Continued: ". An empty message writes no entry.
                Const FIELD_SIZE As Integer = 800

                For cur = 1 To Len(messageDescription) Step FIELD_SIZE

                    Dim msg As String
                    If (cur = 1) Then
                        msg = Mid(messageDescription, cur, FIELD_SIZE)
                    Else
                        msg = "Message Continued: " & Mid(messageDescription, cur, FIELD_SIZE)
                    End If

                    ' When both objects are set, only the release data object receives the entry.
                    If Not (_releaseData Is Nothing) Then
                        _releaseData.LogError(errorNumber, 0, 0, msg, project & ":" & methodName, 0)
                    ElseIf Not (_releaseSetupData Is Nothing) Then
                        _releaseSetupData.LogError(errorNumber, 0, 0, msg, project & ":" & methodName, 0)
                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' Trace.Close flushes and closes every listener in Trace.Listeners.
        ''' </summary>
        Public Shared Sub Close()

            System.Diagnostics.Trace.Close()

        End Sub

#End Region

    End Class
End Namespace
