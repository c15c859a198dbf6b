<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsert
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsert))
        Me.PrecisionComboBox = New System.Windows.Forms.ComboBox
        Me.PrecisionLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.IntroLabel = New System.Windows.Forms.Label
        Me.TextInput = New System.Windows.Forms.TextBox
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.NumberLabel = New System.Windows.Forms.Label
        Me.NumberInput = New System.Windows.Forms.TextBox
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox
        Me.TextLabel = New System.Windows.Forms.Label
        Me.ShowUnitsCheckBox = New System.Windows.Forms.CheckBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.UnitsComboBox = New System.Windows.Forms.ComboBox
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrecisionComboBox
        '
        Me.PrecisionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrecisionComboBox.FormattingEnabled = True
        Me.PrecisionComboBox.Location = New System.Drawing.Point(181, 223)
        Me.PrecisionComboBox.Name = "cbPrecision"
        Me.PrecisionComboBox.Size = New System.Drawing.Size(98, 21)
        Me.PrecisionComboBox.TabIndex = 2
        '
        'PrecisionLabel
        '
        Me.PrecisionLabel.AutoSize = True
        Me.PrecisionLabel.Location = New System.Drawing.Point(65, 231)
        Me.PrecisionLabel.Name = "Label4"
        Me.PrecisionLabel.Size = New System.Drawing.Size(96, 13)
        Me.PrecisionLabel.TabIndex = 18
        Me.PrecisionLabel.Text = "Unit Presentation"
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(113, 274)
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
        Me.CancelButton.Location = New System.Drawing.Point(205, 274)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(74, 26)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'IntroLabel
        '
        Me.IntroLabel.AutoSize = True
        Me.IntroLabel.Location = New System.Drawing.Point(65, 9)
        Me.IntroLabel.Name = "Label2"
        Me.IntroLabel.Size = New System.Drawing.Size(176, 39)
        Me.IntroLabel.TabIndex = 25
        Me.IntroLabel.Text = "Spot Elevation inserted in a drawing is consisted of two parts. Select what you w" & _
            "ould like to insert."
        '
        'TextInput
        '
        Me.TextInput.Location = New System.Drawing.Point(15, 58)
        Me.TextInput.Name = "txText"
        Me.TextInput.Size = New System.Drawing.Size(264, 20)
        Me.TextInput.TabIndex = 0
        '
        'NumberLabel
        '
        Me.NumberLabel.AutoSize = True
        Me.NumberLabel.Location = New System.Drawing.Point(65, 204)
        Me.NumberLabel.Name = "Label1"
        Me.NumberLabel.Size = New System.Drawing.Size(101, 13)
        Me.NumberLabel.TabIndex = 27
        Me.NumberLabel.Text = "Decimal Precision"
        '
        'NumberInput
        '
        Me.NumberInput.Location = New System.Drawing.Point(182, 197)
        Me.NumberInput.Name = "txNumber"
        Me.NumberInput.Size = New System.Drawing.Size(97, 20)
        Me.NumberInput.TabIndex = 1
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Image = CType(resources.GetObject("pbPreview.Image"), System.Drawing.Image)
        Me.PreviewPictureBox.Location = New System.Drawing.Point(15, 9)
        Me.PreviewPictureBox.Name = "pbPreview"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(42, 43)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PreviewPictureBox.TabIndex = 29
        Me.PreviewPictureBox.TabStop = False
        '
        'TextLabel
        '
        Me.TextLabel.AutoSize = True
        Me.TextLabel.Location = New System.Drawing.Point(12, 96)
        Me.TextLabel.Name = "Label3"
        Me.TextLabel.Size = New System.Drawing.Size(219, 26)
        Me.TextLabel.TabIndex = 30
        Me.TextLabel.Text = "Note: When units are not displayed, ""m"" will be the default unit after the elevat" & _
            "ion number."
        '
        'ShowUnitsCheckBox
        '
        Me.ShowUnitsCheckBox.AutoSize = True
        Me.ShowUnitsCheckBox.Location = New System.Drawing.Point(15, 159)
        Me.ShowUnitsCheckBox.Name = "chShowUnits"
        Me.ShowUnitsCheckBox.Size = New System.Drawing.Size(80, 17)
        Me.ShowUnitsCheckBox.TabIndex = 45
        Me.ShowUnitsCheckBox.Text = "Show Units"
        Me.ShowUnitsCheckBox.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(12, 133)
        Me.UnitsLabel.Name = "Label5"
        Me.UnitsLabel.Size = New System.Drawing.Size(152, 13)
        Me.UnitsLabel.TabIndex = 30
        Me.UnitsLabel.Text = "Select element elevation units:"
        '
        'UnitsComboBox
        '
        Me.UnitsComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnitsComboBox.DisplayMember = "Text"
        Me.UnitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UnitsComboBox.FormattingEnabled = True
        Me.UnitsComboBox.Items.AddRange(New Object() {"millimeters (mm)", "centimeters (cm)", "decimeters (dm)", "meters (m)", "kilometers (km)", "inches (in)", "feet (ft)"})
        Me.UnitsComboBox.Location = New System.Drawing.Point(181, 130)
        Me.UnitsComboBox.Name = "cbUnits"
        Me.UnitsComboBox.Size = New System.Drawing.Size(98, 21)
        Me.UnitsComboBox.TabIndex = 46
        '
        'frmInsert
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(291, 312)
        Me.Controls.Add(Me.UnitsComboBox)
        Me.Controls.Add(Me.ShowUnitsCheckBox)
        Me.Controls.Add(Me.UnitsLabel)
        Me.Controls.Add(Me.TextLabel)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.Controls.Add(Me.NumberLabel)
        Me.Controls.Add(Me.NumberInput)
        Me.Controls.Add(Me.IntroLabel)
        Me.Controls.Add(Me.TextInput)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.PrecisionComboBox)
        Me.Controls.Add(Me.PrecisionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsert"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Insert Spot Elevation"
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PrecisionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PrecisionLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents IntroLabel As System.Windows.Forms.Label
    Friend WithEvents TextInput As System.Windows.Forms.TextBox
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents NumberInput As System.Windows.Forms.TextBox
    Friend WithEvents PreviewPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents ShowUnitsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsComboBox As System.Windows.Forms.ComboBox
End Class
