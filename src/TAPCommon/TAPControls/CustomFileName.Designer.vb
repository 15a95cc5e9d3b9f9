Namespace TAPCommon.TAPControls

	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class CustomFileName
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
		<System.Diagnostics.DebuggerNonUserCode()> _
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		'Windows Form Designer Panel
		Friend WithEvents linksPanel As System.Windows.Forms.Panel

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.linksPanel = New System.Windows.Forms.Panel()
			Me.SuspendLayout()
			'
			'linksPanel
			'
			Me.linksPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.linksPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
			Me.linksPanel.BackColor = System.Drawing.Color.White
			Me.linksPanel.Location = New System.Drawing.Point(0, 1)
			Me.linksPanel.Margin = New System.Windows.Forms.Padding(0)
			Me.linksPanel.MinimumSize = New System.Drawing.Size(60, 20)
			Me.linksPanel.Name = "linksPanel"
			Me.linksPanel.Size = New System.Drawing.Size(335, 20)
			Me.linksPanel.TabIndex = 2
			'
			'CustomFileName
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			Me.Controls.Add(Me.linksPanel)
			Me.MinimumSize = New System.Drawing.Size(60, 22)
			Me.Name = "CustomFileName"
			Me.Size = New System.Drawing.Size(335, 22)
			Me.ResumeLayout(False)

		End Sub

	End Class

End Namespace
