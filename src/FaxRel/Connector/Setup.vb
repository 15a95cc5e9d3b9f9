' Drives the export connector's setup dialog. ShowForm stores the setup data, creates the form and
' a FaxServerSetup bound to it, and loads the saved settings. It then records the batch class,
' document class and connector names and shows the dialog. Loading, verifying and saving are
' delegated to FaxServerSetup, and SaveSetupData writes and applies only when IsDirty is set.
' ShowForm returns success unless an exception occurs, which is shown through
' UnexpectedExceptionForm.
Imports System.Runtime.InteropServices
Imports Galtarix.TAPCommon.TAPLib
Imports kfxRel = Galtarix.ReleaseLib

Namespace FaxRel.Connector
Friend Class Setup
    Private m_oFaxServerSetup As FaxServerSetup
    Private m_frmSetup As SetupForm
    Private m_oSetupDataNet As IReleaseSetupDataNet
    Private m_strBatchClassName As String
    Private m_strDocumentClassName As String
    Private m_strExportConnectorName As String


    'Form is dirty will be true any time user enters the data,
    'and set to false when page invalidation is started
    Private m_bDirty As Boolean = False
    ''' <summary>
    ''' Set when the user changes data; SaveSetupData clears it after saving.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Return m_bDirty
        End Get
        Set(ByVal bValue As Boolean)
            m_bDirty = bValue
        End Set
    End Property

    Public ReadOnly Property ClsFaxServerSetup() As FaxServerSetup
        Get
            Return m_oFaxServerSetup
        End Get
    End Property

    Public ReadOnly Property BatchClassName() As String
        Get
            Return m_strBatchClassName
        End Get
    End Property

    Public ReadOnly Property DocumentClassName() As String
        Get
            Return m_strDocumentClassName
        End Get
    End Property

    Public ReadOnly Property ExportConnectorName() As String
        Get
            Return m_strExportConnectorName
        End Get
    End Property

    Public ReadOnly Property SetupDataNet() As IReleaseSetupDataNet
        Get
            Return m_oSetupDataNet
        End Get
    End Property

    Public Sub LoadSetupData()
        m_oFaxServerSetup.LoadSetupData()
    End Sub

    Public Sub Verify()
        m_oFaxServerSetup.Verify()
    End Sub

    ''' <summary>
    ''' Skips both the save and Apply when nothing has changed. Apply runs only after FaxServerSetup
    ''' has saved.
    ''' </summary>
    Public Sub SaveSetupData()
        If Not m_bDirty Then
            'No need to save if we did not write anything.
            Return
        End If

        m_oFaxServerSetup.SaveSetupData()

        m_bDirty = False
        SetupDataNet.Apply()

    End Sub

    Public Function ShowForm(setupDataNet As IReleaseSetupDataNet,
                             Optional oActionEventHandler As ActionEventHandler = Nothing) _
        As kfxRel.KfxReturnValue

        Dim lReturn As kfxRel.KfxReturnValue = kfxRel.KfxReturnValue.KFX_REL_CMP_SUCCESS
        Dim result As DialogResult

        m_oSetupDataNet = setupDataNet
        ' The form is given this instance, and the Using block below disposes it when the dialog
        ' closes or an exception occurs.
        m_frmSetup = New SetupForm(Me)

        Try
            Using m_frmSetup
                ' Order matters: FaxServerSetup must exist before LoadSetupData delegates to it,
                ' and the names are read before the dialog opens.
                ConstructSetupClasses()

                LoadSetupData()
                InitFormData()
                ' The dialog result is not used; the return value depends only on whether an
                ' exception occurred.
                result = m_frmSetup.ShowDialog(oActionEventHandler)
            End Using
        Catch ex As Exception
            lReturn = kfxRel.KfxReturnValue.KFX_REL_ERR_UNEXPECTED_COMPONENT_ERROR
            UnexpectedExceptionForm.HandleUnexpectedException(ex)
        End Try

        Return lReturn
    End Function

    Private Sub InitFormData()
        m_strBatchClassName = SetupDataNet.BatchClassName
        m_strDocumentClassName = SetupDataNet.DocClassName
        m_strExportConnectorName = SetupDataNet.Name
    End Sub

    Private Sub ConstructSetupClasses()
        m_oFaxServerSetup = New FaxServerSetup(m_frmSetup, SetupDataNet)
    End Sub

End Class
End Namespace
