Namespace TAPCommon.TAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TAPLinksRow
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.destinationTextBox = New System.Windows.Forms.TextBox
        Me.sourceTextBox = New Galtarix.TAPCommon.TAPControls.SourceTextBox
        Me.LinkButton = New Galtarix.TAPCommon.TAPControls.MenuButton
        Me.linkContextMenu = New Galtarix.TAPCommon.TAPControls.TAPLinksContextMenu(Me.components)
        Me.SuspendLayout()
        '
        'destinationTextBox
        '
        Me.destinationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.destinationTextBox.Location = New System.Drawing.Point(0, 0)
        Me.destinationTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.destinationTextBox.Name = "destinationTextBox"
        Me.destinationTextBox.ReadOnly = True
        Me.destinationTextBox.Size = New System.Drawing.Size(143, 20)
        Me.destinationTextBox.TabIndex = 0
        Me.destinationTextBox.TabStop = False
        '
        'sourceTextBox
        '
        Me.sourceTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.sourceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.sourceTextBox.Location = New System.Drawing.Point(149, 0)
        Me.sourceTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.sourceTextBox.MaxLength = 254
        Me.sourceTextBox.Name = "sourceTextBox"
        Me.sourceTextBox.ReadOnly = True
        Me.sourceTextBox.Size = New System.Drawing.Size(123, 20)
        Me.sourceTextBox.TabIndex = 1
        '
        'LinkButton
        '
        Me.LinkButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkButton.Location = New System.Drawing.Point(274, 0)
        Me.LinkButton.Name = "LinkButton"
        Me.LinkButton.Size = New System.Drawing.Size(19, 19)
        Me.LinkButton.TabIndex = 2
        Me.LinkButton.TabStop = False
        Me.LinkButton.UseVisualStyleBackColor = True
        Me.LinkButton.Visible = False
        '
        '_contextMenu
        '
        Me.linkContextMenu.Name = "_contextMenu"
        Me.linkContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'TAPLinksRow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LinkButton)
        Me.Controls.Add(Me.sourceTextBox)
        Me.Controls.Add(Me.destinationTextBox)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "TAPLinksRow"
        Me.Size = New System.Drawing.Size(293, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents destinationTextBox As System.Windows.Forms.TextBox
    Private WithEvents sourceTextBox As Galtarix.TAPCommon.TAPControls.SourceTextBox
    Friend WithEvents LinkButton As Galtarix.TAPCommon.TAPControls.MenuButton
    Friend WithEvents linkContextMenu As Galtarix.TAPCommon.TAPControls.TAPLinksContextMenu
End Class
End Namespace
