Namespace FaxRel.Connector
''' <summary>
''' One implementation per fax client. The IsPathRequired and Is...Supported properties let callers
''' enable fields per client without hard coding.
''' </summary>
Interface IConnector

    ReadOnly Property InternalName As String
    ' return true if you can connect to the information provider
    Function Connect() As Boolean
    ' return true if you can connect to the information provider, false if not

    ' not used in the first release - no logins for fax server at this time
    Function Connect(ByVal strFaxServerName As String, _
                     ByVal strUsername As String, _
                     ByVal strPassword As String) As Boolean

    ' Returns the string identifier for the connection subtype    
    Function ToString() As String
    ' strPath - Path to presend / notify UNC path
    ' Returns extended connect string if ok, otherwise returns "Error"
    Function BuildConfiguration(ByVal strPath As String, _
                    ByVal strUsername As String, _
                    ByVal strPassword As String) As String
    ''' <summary>
    ''' IsFaxInitialized and IsFaxStarted report the state these lifecycle calls leave.
    ''' </summary>
    Sub InitializeFax()
    Sub StartFax()
    ''' <summary>
    ''' The list is untyped, so each implementation decides what element type it accepts.
    ''' </summary>
    Sub SendFax(ByVal oListImages As IList)
    Sub ShutdownFax()
    Sub DeInitializeFax()
    Sub VerifyClientInstalled()
    ReadOnly Property IsFaxStarted() As Boolean
    ReadOnly Property IsFaxInitialized() As Boolean
    Property Username() As String
    Property Password() As String
    Property Path() As String
    Property FaxNumberField() As String
    Property FromFaxNumberField() As String
    Property FromField() As String
    Property ToField() As String
    Property SubjectField() As String
    'Different clients will mark these values as required, so expose
    ' them here so we can easily change text and enable / disable without
    ' needing to hard code
    ReadOnly Property IsPathRequired() As Boolean
    ReadOnly Property IsToFieldSupported() As Boolean
    ReadOnly Property IsFromFieldSupported() As Boolean
    ReadOnly Property IsSubjectFieldSupported() As Boolean
End Interface

End Namespace
