Imports System.Windows.Forms
Imports Galtarix.ReleaseLib
Imports Galtarix.FaxRel.Connector

''' <summary>
''' Opens the setup dialog through the example, as the README does, and plays the
''' administrator: once the dialog is shown it runs the steps on it, and it answers each message
''' box with the next of the given answers (OK when none is left), keeping the message's text.
''' </summary>
Friend Class SetupDialog

    Public ReadOnly Property Messages() As New List(Of String)

    Private m_oAnswers As Queue(Of DialogResult)
    Private m_oSteps As Action(Of SetupForm)
    Private m_bStarted As Boolean
    Private m_oError As Exception

    Public Function Run(ByVal strFile As String, ByVal oSteps As Action(Of SetupForm), ByVal ParamArray arrAnswers As DialogResult()) As KfxReturnValue
        Return RunHost({"setup", strFile}, oSteps, arrAnswers)
    End Function

    ''' <summary>
    ''' Runs the example with the given arguments, playing the administrator on the setup dialog
    ''' if the command opens one.
    ''' </summary>
    Public Function RunHost(ByVal arrArgs As String(), ByVal oSteps As Action(Of SetupForm), ByVal ParamArray arrAnswers As DialogResult()) As KfxReturnValue
        m_oSteps = oSteps
        m_oAnswers = New Queue(Of DialogResult)(arrAnswers)
        ' A timer does not tick again while its own handler runs, so message boxes that the steps
        ' open are answered by a second one.
        Dim oTimer As New Timer() With {.Interval = 50}
        Dim oAnswerTimer As New Timer() With {.Interval = 50}
        AddHandler oTimer.Tick, AddressOf RunSteps
        AddHandler oAnswerTimer.Tick, AddressOf AnswerMessageBox
        oTimer.Start()
        oAnswerTimer.Start()
        Dim eResult As KfxReturnValue = CType(TestHost.RunHost(arrArgs), KfxReturnValue)
        oTimer.Stop()
        oAnswerTimer.Stop()
        If m_oError IsNot Nothing Then Throw New Exception("A step failed", m_oError)
        Return eResult
    End Function

    Private Sub AnswerMessageBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim oMessageBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        If oMessageBox IsNot Nothing AndAlso oMessageBox.Visible AndAlso oMessageBox.DialogResult = DialogResult.None Then
            Messages.Add(CStr(oMessageBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oMessageBox)))
            oMessageBox.DialogResult = If(m_oAnswers.Count > 0, m_oAnswers.Dequeue(), DialogResult.OK)
        End If
    End Sub

    Private Sub RunSteps(ByVal sender As Object, ByVal e As EventArgs)
        Dim oForm As SetupForm = Application.OpenForms.OfType(Of SetupForm)().FirstOrDefault()
        If m_bStarted OrElse oForm Is Nothing OrElse oForm.cboFaxServer.Items.Count = 0 Then Return
        m_bStarted = True
        Try
            m_oSteps(oForm)
        Catch ex As Exception
            m_oError = ex
        End Try
        If oForm.Visible Then
            oForm.IsDirty = False
            oForm.Close()
        End If
    End Sub

End Class
