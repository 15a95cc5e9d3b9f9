' Exception types for the fax connectors, all derived from FacsimileException, which adds an
' integer ErrorCode to TAPLibException. The message-only constructor sets the code to -1; the
' other stores the given code, which BaseFaxConnector fills with the absolute HRESULT. Most
' subclasses add only a distinct type so that callers can catch by kind. RetriableException and
' UnRetriableException decide whether SendFax tries again.
Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
#Region "Facsimile Exceptions"
Friend Class FacsimileException
    Inherits TAPLibException

    Protected Const cm_UnspecifiedErrorCode As Integer = -1

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)

        ErrorCode = cm_UnspecifiedErrorCode
    End Sub

    Public Sub New(ByVal nErrorCode As Integer, ByVal strMessage As String)
        MyBase.New(strMessage)

        ErrorCode = nErrorCode
    End Sub

    ''' <summary>
    ''' Auto-implemented and settable, so the code can be changed after construction.
    ''' </summary>
    Public Property ErrorCode() As Integer


End Class

Friend Class UnusedFieldsException
    Inherits FacsimileException

    Private m_arrDocFields() As String
    Private m_arrBatchFields() As String
    Public ReadOnly Property BatchFields() As String()
        Get
            Return m_arrBatchFields
        End Get
    End Property

    Public ReadOnly Property BatchFieldsAsString() As String
        Get
            ' The arrays are stored as passed, without copying. The text forms join with ", ", so
            ' {"Name", "Date"} gives "Name, Date", and a Nothing array gives "".
            Dim strResult As String = String.Empty
            If BatchFields IsNot Nothing Then
                strResult = String.Join(", ", BatchFields)
            End If
            Return strResult
        End Get
    End Property

    Public ReadOnly Property DocumentFields() As String()
        Get
            Return m_arrDocFields
        End Get
    End Property
    Public ReadOnly Property DocumentFieldsAsString() As String
        Get
            Dim strResult As String = String.Empty
            If DocumentFields IsNot Nothing Then
                strResult = String.Join(", ", DocumentFields)
            End If
            Return strResult
        End Get
    End Property
    Public Sub New(ByVal strMessage As String, ByVal arrDocFields() As String, ByVal arrBatchFields() As String)
        MyBase.New(strMessage)
        m_arrDocFields = arrDocFields
        m_arrBatchFields = arrBatchFields
    End Sub
End Class

Friend Class InvalidFaxServerNameException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Friend Class InvalidPathException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Friend Class InvalidUsernameException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Friend Class InvalidConnectorNameException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Friend Class IncorrectFaxNumberException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Friend Class RequireClientMissingException
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class


''' <summary>
''' InternalSendFax throws this for the error codes it lists as transient; SendFax catches only this
''' type for another attempt.
''' </summary>
Friend Class RetriableException
    Inherits FacsimileException

    Public Sub New(ByVal nErrorCode As Integer, ByVal strMessage As String)
        MyBase.New(nErrorCode, strMessage)
    End Sub
End Class

''' <summary>
''' Also used with code Integer.MaxValue for non-COM failures during sending.
''' </summary>
Friend Class UnRetriableException
    Inherits FacsimileException

    Public Sub New(ByVal nErrorCode As Integer, ByVal strMessage As String)
        MyBase.New(nErrorCode, strMessage)
    End Sub
End Class

Friend Class InitializeFaxException
    Inherits FacsimileException

    Public Sub New(ByVal nErrorCode As Integer, ByVal strMessage As String)
        MyBase.New(nErrorCode, strMessage)
    End Sub
End Class

Friend Class DeInitializeFaxException
    Inherits FacsimileException

    Public Sub New(ByVal nErrorCode As Integer, ByVal strMessage As String)
        MyBase.New(nErrorCode, strMessage)
    End Sub
End Class

Friend Class NoMappedValue
    Inherits FacsimileException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

#End Region

End Namespace
