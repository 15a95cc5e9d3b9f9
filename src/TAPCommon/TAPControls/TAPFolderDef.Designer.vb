Namespace TAPCommon.TAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TAPFolderDef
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TAPFolderDef))
        Me.addFolderButton = New System.Windows.Forms.Button()
        Me.deleteFolderButton = New System.Windows.Forms.Button()
        Me.subfolderTreeview = New System.Windows.Forms.TreeView()
        Me.folderDefImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'addFolderButton
        '
        Me.addFolderButton.Location = New System.Drawing.Point(0, 0)
        Me.addFolderButton.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.addFolderButton.Name = "addFolderButton"
        Me.addFolderButton.Size = New System.Drawing.Size(85, 27)
        Me.addFolderButton.TabIndex = 0
        Me.addFolderButton.Text = "#Add Folder"
        Me.addFolderButton.UseVisualStyleBackColor = True
        '
        'deleteFolderButton
        '
        Me.deleteFolderButton.Location = New System.Drawing.Point(0, 33)
        Me.deleteFolderButton.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.deleteFolderButton.Name = "deleteFolderButton"
        Me.deleteFolderButton.Size = New System.Drawing.Size(85, 27)
        Me.deleteFolderButton.TabIndex = 1
        Me.deleteFolderButton.Text = "#Delete Folder"
        Me.deleteFolderButton.UseVisualStyleBackColor = True
        '
        'subfolderTreeview
        '
        Me.subfolderTreeview.Location = New System.Drawing.Point(98, 0)
        Me.subfolderTreeview.Name = "subfolderTreeview"
        Me.subfolderTreeview.Size = New System.Drawing.Size(401, 96)
        Me.subfolderTreeview.TabIndex = 2
        '
        'folderDefImageList
        '
        Me.folderDefImageList.ImageStream = CType(resources.GetObject("folderDefImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.folderDefImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.folderDefImageList.Images.SetKeyName(0, "New folder5.ico")
        '
        'TAPFolderDef
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.subfolderTreeview)
        Me.Controls.Add(Me.deleteFolderButton)
        Me.Controls.Add(Me.addFolderButton)
        Me.Name = "TAPFolderDef"
        Me.Size = New System.Drawing.Size(499, 96)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents addFolderButton As System.Windows.Forms.Button
    Friend WithEvents deleteFolderButton As System.Windows.Forms.Button
    Friend WithEvents subfolderTreeview As System.Windows.Forms.TreeView
    Friend WithEvents folderDefImageList As System.Windows.Forms.ImageList

End Class
End Namespace
