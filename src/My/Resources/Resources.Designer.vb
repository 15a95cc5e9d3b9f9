Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Galtarix.FaxRel.Connector.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property COMMON_FULL_TITLE() As String
            Get
                Return ResourceManager.GetString("COMMON_FULL_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property COMMON_SHORT_TITLE() As String
            Get
                Return ResourceManager.GetString("COMMON_SHORT_TITLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONNECTOR_BISCOM() As String
            Get
                Return ResourceManager.GetString("CONNECTOR_BISCOM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONNECTOR_KCS() As String
            Get
                Return ResourceManager.GetString("CONNECTOR_KCS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CONNECTOR_RIGHTFAX() As String
            Get
                Return ResourceManager.GetString("CONNECTOR_RIGHTFAX", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_EMPTY_FIELD() As String
            Get
                Return ResourceManager.GetString("ERROR_EMPTY_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_FROM_NUMBER_NOT_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_FROM_NUMBER_NOT_SPECIFIED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_NOT_INITIALIZED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_NOT_INITIALIZED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_NOT_STARTED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_NOT_STARTED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_NUMBER_NOT_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_NUMBER_NOT_SPECIFIED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_SERVER_NOT_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_SERVER_NOT_SPECIFIED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAX_USER_NOT_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAX_USER_NOT_SPECIFIED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FAXCOM_CLIENT_MISSING() As String
            Get
                Return ResourceManager.GetString("ERROR_FAXCOM_CLIENT_MISSING", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_FOLDER_ACCESSIBLE() As String
            Get
                Return ResourceManager.GetString("ERROR_FOLDER_ACCESSIBLE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_INVALID_FAX_FROM_NUMBER() As String
            Get
                Return ResourceManager.GetString("ERROR_INVALID_FAX_FROM_NUMBER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_INVALID_FAX_NUMBER() As String
            Get
                Return ResourceManager.GetString("ERROR_INVALID_FAX_NUMBER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_INVALID_FAX_SERVER_NAME() As String
            Get
                Return ResourceManager.GetString("ERROR_INVALID_FAX_SERVER_NAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_INVALID_PATH() As String
            Get
                Return ResourceManager.GetString("ERROR_INVALID_PATH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_INVALID_TIFF_FORMAT() As String
            Get
                Return ResourceManager.GetString("ERROR_INVALID_TIFF_FORMAT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_NOPAGE_TO_EXPORT() As String
            Get
                Return ResourceManager.GetString("ERROR_NOPAGE_TO_EXPORT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_RETRIEVE_CONNECTOR() As String
            Get
                Return ResourceManager.GetString("ERROR_RETRIEVE_CONNECTOR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_RIGHTFAX_CLIENT_MISSING() As String
            Get
                Return ResourceManager.GetString("ERROR_RIGHTFAX_CLIENT_MISSING", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_RIGHTFAX_NO_MAPPED_VALUE() As String
            Get
                Return ResourceManager.GetString("ERROR_RIGHTFAX_NO_MAPPED_VALUE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ERROR_UNEXPECTED_ERROR() As String
            Get
                Return ResourceManager.GetString("ERROR_UNEXPECTED_ERROR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_BILLING_INFO1_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_BILLING_INFO1_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_BILLING_INFO2_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_BILLING_INFO2_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_COVERSHEET_TYPE_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_COVERSHEET_TYPE_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_DELIVERY_TYPE_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_DELIVERY_TYPE_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_FAX_FROM_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_FAX_FROM_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_FAX_NUMBER_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_FAX_NUMBER_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_FAX_SENDER() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_FAX_SENDER", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_FAX_SUBJECT_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_FAX_SUBJECT_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_FAX_TO_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_FAX_TO_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_LNK_DST() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_LNK_DST", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_LNK_SRC() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_LNK_SRC", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_OWNER_FIELD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_OWNER_FIELD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TAP_SEC_DOC_PASSWORD() As String
            Get
                Return ResourceManager.GetString("LBL_TAP_SEC_DOC_PASSWORD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TXT_PATH() As String
            Get
                Return ResourceManager.GetString("LBL_TXT_PATH", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TXT_PATH_BISCOM() As String
            Get
                Return ResourceManager.GetString("LBL_TXT_PATH_BISCOM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_CLIENT_MISSING_PROBLEM() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_CLIENT_MISSING_PROBLEM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_CONNECT_UNEXPECTED_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_CONNECT_UNEXPECTED_ERROR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_INVALID_HOST_IP() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_INVALID_HOST_IP", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_INVALID_PASSWORD() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_INVALID_PASSWORD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_INVALID_USERNAME() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_INVALID_USERNAME", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_NETWORK_HOST_CREDS_OR_SERVER_PROBLEM() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_NETWORK_HOST_CREDS_OR_SERVER_PROBLEM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_NETWORK_HOST_OR_SERVICE_PROBLEM() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_NETWORK_HOST_OR_SERVICE_PROBLEM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_NETWORK_OR_CREDENTIAL_PROBLEM() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_NETWORK_OR_CREDENTIAL_PROBLEM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_ERROR_SERVICE_PROBLEM() As String
            Get
                Return ResourceManager.GetString("MSG_ERROR_SERVICE_PROBLEM", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_INFORMATION_CONNECTION_FAIL() As String
            Get
                Return ResourceManager.GetString("MSG_INFORMATION_CONNECTION_FAIL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_INFORMATION_CONNECTION_SUCCESS() As String
            Get
                Return ResourceManager.GetString("MSG_INFORMATION_CONNECTION_SUCCESS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_LISTING_ANDMORE() As String
            Get
                Return ResourceManager.GetString("MSG_LISTING_ANDMORE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_WARNING_BATCHFIELDS_NOT_USED() As String
            Get
                Return ResourceManager.GetString("MSG_WARNING_BATCHFIELDS_NOT_USED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_WARNING_CANCEL_SAVE() As String
            Get
                Return ResourceManager.GetString("MSG_WARNING_CANCEL_SAVE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_WARNING_FAX_SERVER_CHANGE() As String
            Get
                Return ResourceManager.GetString("MSG_WARNING_FAX_SERVER_CHANGE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_WARNING_INDEXFIELDS_NOT_USED() As String
            Get
                Return ResourceManager.GetString("MSG_WARNING_INDEXFIELDS_NOT_USED", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MSG_WARNING_UPGRADE_NOT_SUPPORTED() As String
            Get
                Return ResourceManager.GetString("MSG_WARNING_UPGRADE_NOT_SUPPORTED", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
