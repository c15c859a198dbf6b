Imports Text.Lookup

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpotElv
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
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FilterGroup = New System.Windows.Forms.TextBox
        Me.FilterNumber = New System.Windows.Forms.TextBox
        Me.txFilterColor = New System.Windows.Forms.TextBox
        Me.lbTotal = New System.Windows.Forms.Label
        Me.lbHidden = New System.Windows.Forms.Label
        Me.lbNew = New System.Windows.Forms.Label
        Me.lbDeleted = New System.Windows.Forms.Label
        Me.lbSelected = New System.Windows.Forms.Label
        Me.AdjustDatumButton = New System.Windows.Forms.Button
        Me.RenumButton = New System.Windows.Forms.Button
        Me.SpreadSheet = New System.Windows.Forms.DataGridView
        Me.mnuColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSelectColor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuZoom = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSort = New System.Windows.Forms.ToolStripMenuItem
        Me.Group2Box = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbUnits = New System.Windows.Forms.ComboBox
        Me.chShowUnits = New System.Windows.Forms.CheckBox
        Me.lbDesc = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbDisplay = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbPrecision = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chFiltered = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdAct = New System.Windows.Forms.Button
        Me.colNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colElevation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUnits = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colY = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colGroup = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDeleted = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFullElevation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSel_ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colScale = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.SpreadSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuColor.SuspendLayout()
        Me.mnuPopUp.SuspendLayout()
        Me.Group2Box.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FilterGroup
        '
        Me.FilterGroup.Location = New System.Drawing.Point(88, 45)
        Me.FilterGroup.Name = StringTable.GetString57()
        Me.FilterGroup.Size = New System.Drawing.Size(196, 20)
        Me.FilterGroup.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.FilterGroup, StringTable.GetString58())
        '
        'FilterNumber
        '
        Me.FilterNumber.Location = New System.Drawing.Point(88, 19)
        Me.FilterNumber.Name = StringTable.GetString59()
        Me.FilterNumber.Size = New System.Drawing.Size(196, 20)
        Me.FilterNumber.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.FilterNumber, StringTable.GetString60())
        '
        'txFilterColor
        '
        Me.txFilterColor.Location = New System.Drawing.Point(88, 74)
        Me.txFilterColor.Name = StringTable.GetString61()
        Me.txFilterColor.Size = New System.Drawing.Size(196, 20)
        Me.txFilterColor.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.txFilterColor, StringTable.GetString62())
        '
        'lbTotal
        '
        Me.lbTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbTotal.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbTotal.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbTotal.Location = New System.Drawing.Point(21, 394)
        Me.lbTotal.Name = StringTable.GetString63()
        Me.lbTotal.Size = New System.Drawing.Size(74, 22)
        Me.lbTotal.TabIndex = 41
        Me.lbTotal.Text = StringTable.GetString64()
        Me.lbTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lbTotal, StringTable.GetString65())
        '
        'lbHidden
        '
        Me.lbHidden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbHidden.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbHidden.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbHidden.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbHidden.Location = New System.Drawing.Point(313, 394)
        Me.lbHidden.Name = StringTable.GetString66()
        Me.lbHidden.Size = New System.Drawing.Size(74, 22)
        Me.lbHidden.TabIndex = 39
        Me.lbHidden.Text = StringTable.GetString64()
        Me.lbHidden.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lbHidden, StringTable.GetString67())
        '
        'lbNew
        '
        Me.lbNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbNew.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbNew.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbNew.Location = New System.Drawing.Point(240, 394)
        Me.lbNew.Name = StringTable.GetString68()
        Me.lbNew.Size = New System.Drawing.Size(74, 22)
        Me.lbNew.TabIndex = 37
        Me.lbNew.Text = StringTable.GetString64()
        Me.lbNew.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lbNew, StringTable.GetString69())
        '
        'lbDeleted
        '
        Me.lbDeleted.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbDeleted.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbDeleted.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbDeleted.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbDeleted.Location = New System.Drawing.Point(167, 394)
        Me.lbDeleted.Name = StringTable.GetString70()
        Me.lbDeleted.Size = New System.Drawing.Size(74, 22)
        Me.lbDeleted.TabIndex = 35
        Me.lbDeleted.Text = StringTable.GetString64()
        Me.lbDeleted.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lbDeleted, StringTable.GetString71())
        '
        'lbSelected
        '
        Me.lbSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbSelected.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lbSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbSelected.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbSelected.Location = New System.Drawing.Point(94, 394)
        Me.lbSelected.Name = StringTable.GetString72()
        Me.lbSelected.Size = New System.Drawing.Size(74, 22)
        Me.lbSelected.TabIndex = 33
        Me.lbSelected.Text = StringTable.GetString64()
        Me.lbSelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lbSelected, StringTable.GetString73())
        '
        'AdjustDatumButton
        '
        Me.AdjustDatumButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdjustDatumButton.Location = New System.Drawing.Point(170, 449)
        Me.AdjustDatumButton.Name = StringTable.GetString74()
        Me.AdjustDatumButton.Size = New System.Drawing.Size(169, 26)
        Me.AdjustDatumButton.TabIndex = 7
        Me.AdjustDatumButton.Text = StringTable.GetString75()
        Me.ToolTip.SetToolTip(Me.AdjustDatumButton, StringTable.GetString76())
        Me.AdjustDatumButton.UseVisualStyleBackColor = True
        '
        'RenumButton
        '
        Me.RenumButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenumButton.Location = New System.Drawing.Point(17, 449)
        Me.RenumButton.Name = StringTable.GetString77()
        Me.RenumButton.Size = New System.Drawing.Size(144, 26)
        Me.RenumButton.TabIndex = 6
        Me.RenumButton.Text = StringTable.GetString78()
        Me.ToolTip.SetToolTip(Me.RenumButton, StringTable.GetString79())
        Me.RenumButton.UseVisualStyleBackColor = True
        '
        'SpreadSheet
        '
        Me.SpreadSheet.AllowUserToAddRows = False
        Me.SpreadSheet.AllowUserToDeleteRows = False
        Me.SpreadSheet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpreadSheet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SpreadSheet.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNumber, Me.colElevation, Me.colUnits, Me.colX, Me.colY, Me.colGroup, Me.colKey, Me.colDeleted, Me.colFullElevation, Me.colSel_ID, Me.ColorColumn, Me.colScale})
        Me.SpreadSheet.ContextMenuStrip = Me.mnuPopUp
        Me.SpreadSheet.Location = New System.Drawing.Point(21, 19)
        Me.SpreadSheet.Name = StringTable.GetString80()
        Me.SpreadSheet.RowHeadersWidth = 30
        Me.SpreadSheet.Size = New System.Drawing.Size(678, 347)
        Me.SpreadSheet.TabIndex = 1
        Me.SpreadSheet.TabStop = False
        '
        'mnuColor
        '
        Me.mnuColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectColor})
        Me.mnuColor.Name = StringTable.GetString81()
        Me.mnuColor.Size = New System.Drawing.Size(138, 26)
        '
        'mnuSelectColor
        '
        Me.mnuSelectColor.Name = StringTable.GetString82()
        Me.mnuSelectColor.Size = New System.Drawing.Size(137, 22)
        Me.mnuSelectColor.Text = StringTable.GetString83()
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuPaste, Me.mnuZoom, Me.mnuUndo, Me.ToolStripSeparator1, Me.mnuSort})
        Me.mnuPopUp.Name = StringTable.GetString84()
        Me.mnuPopUp.Size = New System.Drawing.Size(257, 120)
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = StringTable.GetString85()
        Me.mnuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuCopy.Size = New System.Drawing.Size(256, 22)
        Me.mnuCopy.Text = StringTable.GetString86()
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = StringTable.GetString87()
        Me.mnuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuPaste.Size = New System.Drawing.Size(256, 22)
        Me.mnuPaste.Text = StringTable.GetString88()
        '
        'mnuZoom
        '
        Me.mnuZoom.Name = StringTable.GetString89()
        Me.mnuZoom.Size = New System.Drawing.Size(256, 22)
        Me.mnuZoom.Text = StringTable.GetString90()
        '
        'mnuUndo
        '
        Me.mnuUndo.Name = StringTable.GetString91()
        Me.mnuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuUndo.Size = New System.Drawing.Size(256, 22)
        Me.mnuUndo.Text = StringTable.GetString92()
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = StringTable.GetString93()
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(253, 6)
        '
        'mnuSort
        '
        Me.mnuSort.Name = StringTable.GetString94()
        Me.mnuSort.Size = New System.Drawing.Size(256, 22)
        Me.mnuSort.Text = StringTable.GetString95()
        '
        'Group2Box
        '
        Me.Group2Box.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Group2Box.Controls.Add(Me.Label8)
        Me.Group2Box.Controls.Add(Me.cbUnits)
        Me.Group2Box.Controls.Add(Me.chShowUnits)
        Me.Group2Box.Controls.Add(Me.lbDesc)
        Me.Group2Box.Controls.Add(Me.lbTotal)
        Me.Group2Box.Controls.Add(Me.Label9)
        Me.Group2Box.Controls.Add(Me.lbHidden)
        Me.Group2Box.Controls.Add(Me.Label14)
        Me.Group2Box.Controls.Add(Me.lbNew)
        Me.Group2Box.Controls.Add(Me.Label12)
        Me.Group2Box.Controls.Add(Me.lbDeleted)
        Me.Group2Box.Controls.Add(Me.Label10)
        Me.Group2Box.Controls.Add(Me.lbSelected)
        Me.Group2Box.Controls.Add(Me.Label7)
        Me.Group2Box.Controls.Add(Me.cbDisplay)
        Me.Group2Box.Controls.Add(Me.Label5)
        Me.Group2Box.Controls.Add(Me.SpreadSheet)
        Me.Group2Box.Controls.Add(Me.cbPrecision)
        Me.Group2Box.Controls.Add(Me.AdjustDatumButton)
        Me.Group2Box.Controls.Add(Me.Label4)
        Me.Group2Box.Controls.Add(Me.RenumButton)
        Me.Group2Box.Location = New System.Drawing.Point(12, 125)
        Me.Group2Box.Name = StringTable.GetString96()
        Me.Group2Box.Size = New System.Drawing.Size(710, 487)
        Me.Group2Box.TabIndex = 0
        Me.Group2Box.TabStop = False
        Me.Group2Box.Text = StringTable.GetString97()
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(347, 434)
        Me.Label8.Name = StringTable.GetString98()
        Me.Label8.Size = New System.Drawing.Size(137, 13)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = StringTable.GetString99()
        '
        'cbUnits
        '
        Me.cbUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbUnits.DisplayMember = StringTable.GetString34()
        Me.cbUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnits.FormattingEnabled = True
        Me.cbUnits.Items.AddRange(New Object() {StringTable.GetString100(), StringTable.GetString101(), StringTable.GetString102(), StringTable.GetString103(), StringTable.GetString104(), StringTable.GetString105(), StringTable.GetString106()})
        Me.cbUnits.Location = New System.Drawing.Point(350, 453)
        Me.cbUnits.Name = StringTable.GetString42()
        Me.cbUnits.Size = New System.Drawing.Size(129, 21)
        Me.cbUnits.TabIndex = 45
        '
        'chShowUnits
        '
        Me.chShowUnits.AutoSize = True
        Me.chShowUnits.Checked = True
        Me.chShowUnits.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chShowUnits.Location = New System.Drawing.Point(596, 384)
        Me.chShowUnits.Name = StringTable.GetString30()
        Me.chShowUnits.Size = New System.Drawing.Size(80, 17)
        Me.chShowUnits.TabIndex = 44
        Me.chShowUnits.Text = StringTable.GetString31()
        Me.chShowUnits.ThreeState = True
        Me.chShowUnits.UseVisualStyleBackColor = True
        '
        'lbDesc
        '
        Me.lbDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDesc.AutoSize = True
        Me.lbDesc.Location = New System.Drawing.Point(24, 422)
        Me.lbDesc.Name = StringTable.GetString107()
        Me.lbDesc.Size = New System.Drawing.Size(87, 13)
        Me.lbDesc.TabIndex = 42
        Me.lbDesc.Text = StringTable.GetString108()
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.SystemColors.GrayText
        Me.Label9.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label9.Location = New System.Drawing.Point(21, 373)
        Me.Label9.Name = StringTable.GetString109()
        Me.Label9.Size = New System.Drawing.Size(74, 22)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = StringTable.GetString110()
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label14.BackColor = System.Drawing.SystemColors.GrayText
        Me.Label14.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label14.Location = New System.Drawing.Point(313, 373)
        Me.Label14.Name = StringTable.GetString111()
        Me.Label14.Size = New System.Drawing.Size(74, 22)
        Me.Label14.TabIndex = 38
        Me.Label14.Text = StringTable.GetString112()
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.BackColor = System.Drawing.SystemColors.GrayText
        Me.Label12.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label12.Location = New System.Drawing.Point(240, 373)
        Me.Label12.Name = StringTable.GetString113()
        Me.Label12.Size = New System.Drawing.Size(74, 22)
        Me.Label12.TabIndex = 36
        Me.Label12.Text = StringTable.GetString114()
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.BackColor = System.Drawing.SystemColors.GrayText
        Me.Label10.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label10.Location = New System.Drawing.Point(167, 373)
        Me.Label10.Name = StringTable.GetString115()
        Me.Label10.Size = New System.Drawing.Size(74, 22)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = StringTable.GetString116()
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.SystemColors.GrayText
        Me.Label7.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label7.Location = New System.Drawing.Point(94, 373)
        Me.Label7.Name = StringTable.GetString117()
        Me.Label7.Size = New System.Drawing.Size(74, 22)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = StringTable.GetString118()
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbDisplay
        '
        Me.cbDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDisplay.FormattingEnabled = True
        Me.cbDisplay.ItemHeight = 13
        Me.cbDisplay.Location = New System.Drawing.Point(596, 414)
        Me.cbDisplay.Name = StringTable.GetString119()
        Me.cbDisplay.Size = New System.Drawing.Size(103, 21)
        Me.cbDisplay.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(523, 417)
        Me.Label5.Name = StringTable.GetString32()
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = StringTable.GetString120()
        '
        'cbPrecision
        '
        Me.cbPrecision.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbPrecision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrecision.FormattingEnabled = True
        Me.cbPrecision.ItemHeight = 13
        Me.cbPrecision.Location = New System.Drawing.Point(599, 453)
        Me.cbPrecision.Name = StringTable.GetString13()
        Me.cbPrecision.Size = New System.Drawing.Size(100, 21)
        Me.cbPrecision.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(539, 456)
        Me.Label4.Name = StringTable.GetString14()
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = StringTable.GetString121()
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(484, 620)
        Me.OkButton.Name = StringTable.GetString16()
        Me.OkButton.Size = New System.Drawing.Size(102, 26)
        Me.OkButton.TabIndex = 10
        Me.OkButton.Text = StringTable.GetString17()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(611, 620)
        Me.CancelButton.Name = StringTable.GetString18()
        Me.CancelButton.Size = New System.Drawing.Size(100, 26)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = StringTable.GetString19()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 48)
        Me.Label2.Name = StringTable.GetString20()
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = StringTable.GetString122()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 22)
        Me.Label1.Name = StringTable.GetString23()
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = StringTable.GetString123()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txFilterColor)
        Me.GroupBox1.Controls.Add(Me.chFiltered)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.FilterGroup)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.FilterNumber)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox1.Name = StringTable.GetString124()
        Me.GroupBox1.Size = New System.Drawing.Size(710, 108)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringTable.GetString125()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 77)
        Me.Label6.Name = StringTable.GetString126()
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = StringTable.GetString127()
        '
        'chFiltered
        '
        Me.chFiltered.AutoSize = True
        Me.chFiltered.Location = New System.Drawing.Point(300, 76)
        Me.chFiltered.Name = StringTable.GetString128()
        Me.chFiltered.Size = New System.Drawing.Size(61, 17)
        Me.chFiltered.TabIndex = 5
        Me.chFiltered.TabStop = False
        Me.chFiltered.Text = StringTable.GetString129()
        Me.chFiltered.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(433, 25)
        Me.Label3.Name = StringTable.GetString28()
        Me.Label3.Size = New System.Drawing.Size(206, 65)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = StringTable.GetString130()
        '
        'cmdAct
        '
        Me.cmdAct.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAct.Location = New System.Drawing.Point(12, 620)
        Me.cmdAct.Name = StringTable.GetString131()
        Me.cmdAct.Size = New System.Drawing.Size(102, 26)
        Me.cmdAct.TabIndex = 12
        Me.cmdAct.Text = StringTable.GetString132()
        Me.cmdAct.UseVisualStyleBackColor = True
        '
        'colNumber
        '
        Me.colNumber.HeaderText = StringTable.GetString123()
        Me.colNumber.Name = StringTable.GetString133()
        Me.colNumber.Width = 70
        '
        'colElevation
        '
        Me.colElevation.HeaderText = StringTable.GetString134()
        Me.colElevation.Name = StringTable.GetString135()
        Me.colElevation.Width = 70
        '
        'colUnits
        '
        Me.colUnits.HeaderText = StringTable.GetString136()
        Me.colUnits.Name = StringTable.GetString137()
        Me.colUnits.Width = 70
        '
        'colX
        '
        Me.colX.HeaderText = StringTable.GetString138()
        Me.colX.Name = StringTable.GetString139()
        Me.colX.Width = 70
        '
        'colY
        '
        Me.colY.HeaderText = StringTable.GetString140()
        Me.colY.Name = StringTable.GetString141()
        Me.colY.Width = 70
        '
        'colGroup
        '
        Me.colGroup.HeaderText = StringTable.GetString122()
        Me.colGroup.Name = StringTable.GetString142()
        Me.colGroup.Width = 140
        '
        'colKey
        '
        Me.colKey.HeaderText = StringTable.GetString143()
        Me.colKey.Name = StringTable.GetString144()
        Me.colKey.ReadOnly = True
        Me.colKey.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colKey.Visible = False
        Me.colKey.Width = 5
        '
        'colDeleted
        '
        Me.colDeleted.HeaderText = StringTable.GetString145()
        Me.colDeleted.Name = StringTable.GetString146()
        Me.colDeleted.ReadOnly = True
        Me.colDeleted.Visible = False
        Me.colDeleted.Width = 5
        '
        'colFullElevation
        '
        Me.colFullElevation.HeaderText = StringTable.GetString147()
        Me.colFullElevation.Name = StringTable.GetString148()
        Me.colFullElevation.Visible = False
        Me.colFullElevation.Width = 5
        '
        'colSel_ID
        '
        Me.colSel_ID.HeaderText = StringTable.GetString149()
        Me.colSel_ID.Name = StringTable.GetString150()
        Me.colSel_ID.ReadOnly = True
        Me.colSel_ID.Visible = False
        Me.colSel_ID.Width = 50
        '
        'ColorColumn
        '
        Me.ColorColumn.ContextMenuStrip = Me.mnuColor
        Me.ColorColumn.HeaderText = StringTable.GetString151()
        Me.ColorColumn.Name = StringTable.GetString152()
        Me.ColorColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColorColumn.ToolTipText = StringTable.GetString153()
        Me.ColorColumn.Width = 70
        '
        'colScale
        '
        Me.colScale.HeaderText = StringTable.GetString154()
        Me.colScale.Name = StringTable.GetString155()
        Me.colScale.Width = 70
        '
        'frmSpotElv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(734, 656)
        Me.Controls.Add(Me.cmdAct)
        Me.Controls.Add(Me.Group2Box)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(750, 1200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(750, 550)
        Me.Name = StringTable.GetString156()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.GetString157()
        CType(Me.SpreadSheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuColor.ResumeLayout(False)
        Me.mnuPopUp.ResumeLayout(False)
        Me.Group2Box.ResumeLayout(False)
        Me.Group2Box.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents FilterGroup As System.Windows.Forms.TextBox
    Friend WithEvents FilterNumber As System.Windows.Forms.TextBox
    Friend WithEvents AdjustDatumButton As System.Windows.Forms.Button
    Friend WithEvents SpreadSheet As System.Windows.Forms.DataGridView
    Friend WithEvents Group2Box As System.Windows.Forms.GroupBox
    Friend WithEvents RenumButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents chFiltered As System.Windows.Forms.CheckBox
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents mnuZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txFilterColor As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mnuColor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSelectColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbDesc As System.Windows.Forms.Label
    Friend WithEvents lbTotal As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lbHidden As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lbNew As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbDeleted As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lbSelected As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdAct As System.Windows.Forms.Button
    Friend WithEvents chShowUnits As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents colNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElevation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUnits As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeleted As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullElevation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSel_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColorColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colScale As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
