Imports Galtarix.TAPCommon.TAPLib

Namespace FaxRel.Connector
''' <summary>
''' Logs an error that nothing expected and shows it: the message, and the details below it.
''' </summary>
Friend Class UnexpectedExceptionForm
    Inherits Form

    ''' <summary>
    ''' The constructor logs the error itself, so HandleUnexpectedException logs before the dialog
    ''' appears. The controls are placed by hand for a 460 by 260 client area.
    ''' </summary>
    Public Sub New(ByVal ex As Exception)
        Logger.Log(ex, False, Logger.TraceLevel.Error)
        Me.Text = My.Resources.COMMON_SHORT_TITLE
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(460, 260)
        Dim strDetails As String = ex.ToString()
        ' An exception that implements ILoggableException shows its own Details. Any other shows
        ' ToString, with type, message and stack.
        If TypeOf ex Is ILoggableException Then
            strDetails = CType(ex, ILoggableException).Details
        End If
        ' The resource is a format string whose {0} takes the exception's message.
        Dim lblMessage As New Label() With {.Text = String.Format(My.Resources.ERROR_UNEXPECTED_ERROR, ex.Message), .Location = New Point(12, 12), .Size = New Size(436, 40)}
        Dim txtDetails As New TextBox() With {.Text = strDetails, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Location = New Point(12, 58), .Size = New Size(436, 150)}
        ' Its DialogResult closes the modal dialog with OK, and AcceptButton lets Enter do the
        ' same.
        Dim btnOK As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(373, 222)}
        Me.Controls.AddRange(New Control() {lblMessage, txtDetails, btnOK})
        Me.AcceptButton = btnOK
    End Sub

    ''' <summary>
    ''' Logs the error and shows it.
    ''' </summary>
    Public Shared Sub HandleUnexpectedException(ByVal ex As Exception)
        ' A form shown with ShowDialog is not disposed when it closes, so Using disposes it once
        ' the user dismisses it.
        Using oForm As New UnexpectedExceptionForm(ex)
            oForm.ShowDialog()
        End Using
    End Sub
End Class
End Namespace
