' Defines a fax-specific destination type and the shared ID strings for fax link destinations.
' IndexFieldsSetup stamps these IDs on the link rows it builds, and it matches saved links back to
' those rows by the same IDs.
Imports Galtarix.TAPCommon.TAPControls

Namespace FaxRel.Connector
Friend Class FaxDestination
    Inherits Destination

    ''' <summary>
    ''' These are writable shared fields rather than constants. Each value is saved as a link's
    ''' destination ID, so changing one stops older saved links from matching any row.
    ''' </summary>
    Public Shared c_IdFaxNumberField As String = "FAX_NUMBER_FIELD"
    Public Shared c_IdFaxFromField As String = "FAX_FROM_FIELD"
    Public Shared c_IdToField As String = "TO_FIELD"
    Public Shared c_IdSenderField As String = "SENDER_FIELD"
    Public Shared c_IdSubjectField As String = "SUBJECT_FIELD"
    Public Shared c_IdOwnerField As String = "OWNER_FIELD"
    Public Shared c_IdCoversheetModeField As String = "COVERSHEET_MODE_FIELD"
    Public Shared c_IdBilling1Field As String = "BILLING_1_FIELD"
    Public Shared c_IdBilling2Field As String = "BILLING_2_FIELD"
    Public Shared c_IdSecurePasswordField As String = "SECURE_PASSWORD_FIELD"
    Public Shared c_IdDeliveryModeField As String = "DELIVERY_MODE_FIELD"

    Public Sub New()
    End Sub

End Class
End Namespace
