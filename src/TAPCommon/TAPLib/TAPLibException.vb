' Carries an error message with an optional offending item name and ID, and joins them into log
' text through Details. The constructors cover a bare message, a message with an item, and each of
' those with an inner exception. One more constructor rebuilds the exception from serialization
' data, which the Serializable attribute needs.
Namespace TAPCommon.TAPLib
<Serializable()> _
Friend Class TAPLibException
    Inherits ApplicationException
    Implements ILoggableException, IOffendingItemException

#Region "Declarations"
    Private _offendingItemName As String
    Private _offendingItemID As String
#End Region

#Region "Constructors"
    Public Sub New(ByVal message As String)
        MyBase.New(message)
        ' Only the name is set to empty; the ID stays Nothing.
        _offendingItemName = String.Empty
    End Sub

    Public Sub New(ByVal message As String, ByVal offendingItemName As String, ByVal offendingItemID As String)
        MyBase.New(message)
        _offendingItemName = offendingItemName
        _offendingItemID = offendingItemID
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        _offendingItemName = String.Empty
        _offendingItemID = String.Empty
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal offendingItemName As String, ByVal offendingItemID As String)
        MyBase.New(message, innerException)
        _offendingItemName = offendingItemName
        _offendingItemID = offendingItemID
    End Sub


    ''' <summary>
    ''' Only the base state is restored, so both item fields come back as Nothing.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
#End Region

    Public Overridable ReadOnly Property Details() As String Implements ILoggableException.Details
        Get
            Dim retMsg As String
            retMsg = Me.ToString()
            ' The name takes precedence: with name "Doc1" and ID "7", only the name line is added.
            ' VB string comparison treats Nothing as equal to empty, so a Nothing name falls
            ' through to the ID test, and a Nothing ID adds no line.
            If Me.OffendingItemName <> String.Empty Then
                retMsg &= vbCrLf & "Offending Item Name: " & Me.OffendingItemName
            ElseIf Me.OffendingItemID <> String.Empty Then
                retMsg &= vbCrLf & "Offending Item ID: " & Me.OffendingItemID
            End If
            Return retMsg
        End Get
    End Property

    Public ReadOnly Property OffendingItemName() As String Implements IOffendingItemException.OffendingItemName
        Get
            Return _offendingItemName
        End Get
    End Property

    Public ReadOnly Property OffendingItemID() As String Implements IOffendingItemException.OffendingItemID
        Get
            Return _offendingItemID
        End Get
    End Property

End Class
End Namespace
