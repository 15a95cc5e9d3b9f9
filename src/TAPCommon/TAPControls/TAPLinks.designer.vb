Namespace TAPCommon.TAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TAPLinks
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
		
		Me.linksPanel = New System.Windows.Forms.Panel
		Me.destinationHeadingTextBox = New System.Windows.Forms.TextBox
		Me.sourceHeadingTextBox = New System.Windows.Forms.TextBox
		Me.legendPanel = New System.Windows.Forms.Panel
		Me.lblLegend = New System.Windows.Forms.Label
		Me.legendPanel.SuspendLayout()
		Me.SuspendLayout()
		' 
		' linksPanel
		' 
		Me.linksPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.linksPanel.AutoScroll = True
		Me.linksPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.linksPanel.Location = New System.Drawing.Point(0, 64)
		Me.linksPanel.Margin = New System.Windows.Forms.Padding(0)
		Me.linksPanel.Name = "linksPanel"
		Me.linksPanel.Size = New System.Drawing.Size(345, 51)
		Me.linksPanel.TabIndex = 1
		' 
		' destinationHeadingTextBox
		' 
		Me.destinationHeadingTextBox.BackColor = System.Drawing.SystemColors.Control
		Me.destinationHeadingTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (CByte(0)))
		Me.destinationHeadingTextBox.Location = New System.Drawing.Point(0, 0)
		Me.destinationHeadingTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.destinationHeadingTextBox.Name = "destinationHeadingTextBox"
		Me.destinationHeadingTextBox.ReadOnly = True
		Me.destinationHeadingTextBox.Size = New System.Drawing.Size(163, 20)
		Me.destinationHeadingTextBox.TabIndex = 2
		Me.destinationHeadingTextBox.TabStop = False
		Me.destinationHeadingTextBox.Text = "#Destination"
		Me.destinationHeadingTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		' 
		' sourceHeadingTextBox
		' 
		Me.sourceHeadingTextBox.BackColor = System.Drawing.SystemColors.Control
		Me.sourceHeadingTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (CByte(0)))
		Me.sourceHeadingTextBox.Location = New System.Drawing.Point(172, 0)
		Me.sourceHeadingTextBox.Margin = New System.Windows.Forms.Padding(0)
		Me.sourceHeadingTextBox.Name = "sourceHeadingTextBox"
		Me.sourceHeadingTextBox.ReadOnly = True
		Me.sourceHeadingTextBox.Size = New System.Drawing.Size(165, 20)
		Me.sourceHeadingTextBox.TabIndex = 3
		Me.sourceHeadingTextBox.TabStop = False
		Me.sourceHeadingTextBox.Text = "#Source"
		Me.sourceHeadingTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		' 
		' legendPanel
		' 
		Me.legendPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.legendPanel.Controls.Add(Me.lblLegend)
		Me.legendPanel.Location = New System.Drawing.Point(0, 132)
		Me.legendPanel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
		Me.legendPanel.Name = "legendPanel"
		Me.legendPanel.Size = New System.Drawing.Size(345, 18)
		Me.legendPanel.TabIndex = 4
		' 
		' lblLegend
		' 
		Me.lblLegend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblLegend.AutoSize = True
		Me.lblLegend.Location = New System.Drawing.Point(0, 0)
		Me.lblLegend.Name = "lblLegend"
		Me.lblLegend.Size = New System.Drawing.Size(76, 15)
		Me.lblLegend.TabIndex = 0
		Me.lblLegend.Text = "* = Required"
		' 
		' TAPLinks
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.Controls.Add(Me.legendPanel)
		Me.Controls.Add(Me.sourceHeadingTextBox)
		Me.Controls.Add(Me.destinationHeadingTextBox)
		Me.Controls.Add(Me.linksPanel)
		Me.Name = "TAPLinks"
		Me.Size = New System.Drawing.Size(345, 150)
		Me.legendPanel.ResumeLayout(False)
		Me.legendPanel.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
    Friend WithEvents linksPanel As System.Windows.Forms.Panel
    Friend WithEvents destinationHeadingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents sourceHeadingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents legendPanel As System.Windows.Forms.Panel
    Friend WithEvents lblLegend As System.Windows.Forms.Label

End Class
End Namespace
