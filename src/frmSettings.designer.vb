<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.LayerLabel = New System.Windows.Forms.Label
        Me.LayerTextBox = New System.Windows.Forms.TextBox
        Me.LockRotationCheckBox = New System.Windows.Forms.CheckBox
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(106, 102)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(73, 26)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(198, 102)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(74, 26)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'LayerLabel
        '
        Me.LayerLabel.AutoSize = True
        Me.LayerLabel.Location = New System.Drawing.Point(8, 12)
        Me.LayerLabel.Name = "Label1"
        Me.LayerLabel.Size = New System.Drawing.Size(80, 26)
        Me.LayerLabel.TabIndex = 23
        Me.LayerLabel.Text = "Topo Layer Name:"
        '
        'LayerTextBox
        '
        Me.LayerTextBox.Location = New System.Drawing.Point(126, 18)
        Me.LayerTextBox.Name = "txLayers"
        Me.LayerTextBox.Size = New System.Drawing.Size(144, 20)
        Me.LayerTextBox.TabIndex = 1
        Me.HelpToolTip.SetToolTip(Me.LayerTextBox, "Enter layer name where you want to copy the contour lines produced by the Spot E" & _
                "levation Command")
        '
        'LockRotationCheckBox
        '
        Me.LockRotationCheckBox.AutoSize = True
        Me.LockRotationCheckBox.Location = New System.Drawing.Point(12, 57)
        Me.LockRotationCheckBox.Name = "chLocked"
        Me.LockRotationCheckBox.Size = New System.Drawing.Size(220, 17)
        Me.LockRotationCheckBox.TabIndex = 2
        Me.LockRotationCheckBox.Text = "Lock rotation of Inserted Spot Elevation"
        Me.LockRotationCheckBox.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(284, 140)
        Me.Controls.Add(Me.LockRotationCheckBox)
        Me.Controls.Add(Me.LayerLabel)
        Me.Controls.Add(Me.LayerTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Spot Elevation Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents LayerLabel As System.Windows.Forms.Label
    Friend WithEvents LayerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LockRotationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
End Class
