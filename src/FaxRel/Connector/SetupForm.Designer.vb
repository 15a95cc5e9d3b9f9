Namespace FaxRel.Connector
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupForm))
        Me.lblBatchClass = New System.Windows.Forms.Label()
        Me.lblDocumentClass = New System.Windows.Forms.Label()
        Me.lblExportConnectorName = New System.Windows.Forms.Label()
        Me.lblBatchClassName = New System.Windows.Forms.Label()
        Me.lblDocumentClassName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.grpFaxServerProperties = New System.Windows.Forms.GroupBox()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.cmdTestConnection = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.ctlTabSetup = New System.Windows.Forms.TabControl()
        Me.ctlTbPgFaxServer = New System.Windows.Forms.TabPage()
        Me.cboFaxServer = New System.Windows.Forms.ComboBox()
        Me.lblFaxServer = New System.Windows.Forms.Label()
        Me.ctlTbPgFields = New System.Windows.Forms.TabPage()
        Me.ctlLnkIndexFields = New Galtarix.TAPCommon.TAPControls.TAPLinks()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.grpFaxServerProperties.SuspendLayout()
        Me.ctlTabSetup.SuspendLayout()
        Me.ctlTbPgFaxServer.SuspendLayout()
        Me.ctlTbPgFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBatchClass
        '
        resources.ApplyResources(Me.lblBatchClass, "lblBatchClass")
        Me.lblBatchClass.Name = "lblBatchClass"
        '
        'lblDocumentClass
        '
        resources.ApplyResources(Me.lblDocumentClass, "lblDocumentClass")
        Me.lblDocumentClass.Name = "lblDocumentClass"
        '
        'lblExportConnectorName
        '
        resources.ApplyResources(Me.lblExportConnectorName, "lblExportConnectorName")
        Me.lblExportConnectorName.Name = "lblExportConnectorName"
        '
        'lblBatchClassName
        '
        resources.ApplyResources(Me.lblBatchClassName, "lblBatchClassName")
        Me.lblBatchClassName.Name = "lblBatchClassName"
        '
        'lblDocumentClassName
        '
        resources.ApplyResources(Me.lblDocumentClassName, "lblDocumentClassName")
        Me.lblDocumentClassName.Name = "lblDocumentClassName"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'grpFaxServerProperties
        '
        Me.grpFaxServerProperties.Controls.Add(Me.txtPath)
        Me.grpFaxServerProperties.Controls.Add(Me.cmdTestConnection)
        Me.grpFaxServerProperties.Controls.Add(Me.lblPassword)
        Me.grpFaxServerProperties.Controls.Add(Me.txtPassword)
        Me.grpFaxServerProperties.Controls.Add(Me.txtUsername)
        Me.grpFaxServerProperties.Controls.Add(Me.lblUsername)
        Me.grpFaxServerProperties.Controls.Add(Me.lblPath)
        resources.ApplyResources(Me.grpFaxServerProperties, "grpFaxServerProperties")
        Me.grpFaxServerProperties.Name = "grpFaxServerProperties"
        Me.grpFaxServerProperties.TabStop = False
        '
        'txtPath
        '
        resources.ApplyResources(Me.txtPath, "txtPath")
        Me.txtPath.Name = "txtPath"
        '
        'cmdTestConnection
        '
        resources.ApplyResources(Me.cmdTestConnection, "cmdTestConnection")
        Me.cmdTestConnection.Name = "cmdTestConnection"
        Me.cmdTestConnection.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtUsername
        '
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        Me.txtUsername.Name = "txtUsername"
        '
        'lblUsername
        '
        resources.ApplyResources(Me.lblUsername, "lblUsername")
        Me.lblUsername.Name = "lblUsername"
        '
        'lblPath
        '
        resources.ApplyResources(Me.lblPath, "lblPath")
        Me.lblPath.Name = "lblPath"
        '
        'ctlTabSetup
        '
        Me.ctlTabSetup.Controls.Add(Me.ctlTbPgFaxServer)
        Me.ctlTabSetup.Controls.Add(Me.ctlTbPgFields)
        resources.ApplyResources(Me.ctlTabSetup, "ctlTabSetup")
        Me.ctlTabSetup.Name = "ctlTabSetup"
        Me.ctlTabSetup.SelectedIndex = 0
        '
        'ctlTbPgFaxServer
        '
        Me.ctlTbPgFaxServer.Controls.Add(Me.cboFaxServer)
        Me.ctlTbPgFaxServer.Controls.Add(Me.lblFaxServer)
        Me.ctlTbPgFaxServer.Controls.Add(Me.grpFaxServerProperties)
        resources.ApplyResources(Me.ctlTbPgFaxServer, "ctlTbPgFaxServer")
        Me.ctlTbPgFaxServer.Name = "ctlTbPgFaxServer"
        Me.ctlTbPgFaxServer.UseVisualStyleBackColor = True
        '
        'cboFaxServer
        '
        Me.cboFaxServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFaxServer.FormattingEnabled = True
        resources.ApplyResources(Me.cboFaxServer, "cboFaxServer")
        Me.cboFaxServer.Name = "cboFaxServer"
        '
        'lblFaxServer
        '
        resources.ApplyResources(Me.lblFaxServer, "lblFaxServer")
        Me.lblFaxServer.Name = "lblFaxServer"
        '
        'ctlTbPgFields
        '
        Me.ctlTbPgFields.Controls.Add(Me.ctlLnkIndexFields)
        resources.ApplyResources(Me.ctlTbPgFields, "ctlTbPgFields")
        Me.ctlTbPgFields.Name = "ctlTbPgFields"
        Me.ctlTbPgFields.UseVisualStyleBackColor = True
        '
        'ctlLnkIndexFields
        '
        resources.ApplyResources(Me.ctlLnkIndexFields, "ctlLnkIndexFields")
        Me.ctlLnkIndexFields.CustomMenuCaption = "&Custom Constants"
        Me.ctlLnkIndexFields.CustomMenuItems = Nothing
        Me.ctlLnkIndexFields.DestinationHeadingText = "#Destination"
        Me.ctlLnkIndexFields.MaxEditTextLength = CType(254, Short)
        Me.ctlLnkIndexFields.Name = "ctlLnkIndexFields"
        Me.ctlLnkIndexFields.RequiredAttributePrefix = "*"
        Me.ctlLnkIndexFields.ShowLegend = True
        Me.ctlLnkIndexFields.SourceHeadingText = "#Source"
        Me.ctlLnkIndexFields.TabStop = False
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        resources.ApplyResources(Me.cmdHelp, "cmdHelp")
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SetupForm
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblBatchClassName)
        Me.Controls.Add(Me.lblDocumentClassName)
        Me.Controls.Add(Me.lblExportConnectorName)
        Me.Controls.Add(Me.lblDocumentClass)
        Me.Controls.Add(Me.lblBatchClass)
        Me.Controls.Add(Me.ctlTabSetup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupForm"
        Me.ShowInTaskbar = False
        Me.grpFaxServerProperties.ResumeLayout(False)
        Me.grpFaxServerProperties.PerformLayout()
        Me.ctlTabSetup.ResumeLayout(False)
        Me.ctlTbPgFaxServer.ResumeLayout(False)
        Me.ctlTbPgFaxServer.PerformLayout()
        Me.ctlTbPgFields.ResumeLayout(False)
        Me.ctlTbPgFields.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBatchClass As System.Windows.Forms.Label
    Friend WithEvents lblDocumentClass As System.Windows.Forms.Label
    Friend WithEvents lblExportConnectorName As System.Windows.Forms.Label
    Friend WithEvents lblBatchClassName As System.Windows.Forms.Label
    Friend WithEvents lblDocumentClassName As System.Windows.Forms.Label
    Friend WithEvents grpFaxServerProperties As System.Windows.Forms.GroupBox
    Friend WithEvents ctlTabSetup As System.Windows.Forms.TabControl
    Friend WithEvents ctlTbPgFaxServer As System.Windows.Forms.TabPage
    Friend WithEvents lblFaxServer As System.Windows.Forms.Label
    Friend WithEvents ctlTbPgFields As System.Windows.Forms.TabPage
    Friend WithEvents cboFaxServer As System.Windows.Forms.ComboBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents cmdTestConnection As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents lblPath As System.Windows.Forms.Label

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents ctlLnkIndexFields As Galtarix.TAPCommon.TAPControls.TAPLinks

End Class
End Namespace
