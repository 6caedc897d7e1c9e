Partial Class AdministrationCircuit
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdAddCycle = New System.Windows.Forms.Button()
        Me.cmdDeleteCycle = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvCircuit = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuCircuit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddCircuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddMantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfdToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteCircuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyCircuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboStartOn = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboRecipe = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboOutputMappings = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lvOutput = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdAddMapping = New System.Windows.Forms.Button()
        Me.cmdDeleteMapping = New System.Windows.Forms.Button()
        Me.cboCycle = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdRemoveSpawn = New System.Windows.Forms.Button()
        Me.cmdAddSpawn = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lvSpawn = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cboSpawn = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmdDeletePrintLink = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lvPrintLink = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuPrintLink = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsddfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdAddPrintLink = New System.Windows.Forms.Button()
        Me.cboPrintLinks = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.mnuSpawnedCircuits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDeleteSpawn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutputMapping = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDeleteMapping = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtSkipConditional = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdAddTemplate = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lvTemplate = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTemplates = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeparateToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboFileTemplates = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmdDeleteTemplate = New System.Windows.Forms.Button()
        Me.SelectFDT = New AlveZa.Controls.AutoFillTextBox()
        Me.FDTBTN = New System.Windows.Forms.Button()
        Me.FDWBTN = New System.Windows.Forms.Button()
        Me.SelectFDW = New AlveZa.Controls.AutoFillTextBox()
        Me.SNTBTN = New System.Windows.Forms.Button()
        Me.SelectSNT = New AlveZa.Controls.AutoFillTextBox()
        Me.txtSerialScanItem = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ESNTBTN = New System.Windows.Forms.Button()
        Me.SelectESNT = New AlveZa.Controls.AutoFillTextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.CircuitIDTagButton = New System.Windows.Forms.Button()
        Me.CircuitIDTagTextBox = New AlveZa.Controls.AutoFillTextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CircuitHistoryFailureFunctionTB = New AlveZa.Controls.AutoFillTextBox()
        Me.CircuitHistoryFailureFunctionBTN = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CircuitHistoryFailureValueTB = New AlveZa.Controls.AutoFillTextBox()
        Me.CircuitHistoryFailureValueBTN = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.CircuitHistoryFailureTagTB = New AlveZa.Controls.AutoFillTextBox()
        Me.CircuitHistoryFailureTagBTN = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cbAllowCaptureManualMode = New System.Windows.Forms.CheckBox()
        Me.mnuCircuit.SuspendLayout()
        Me.mnuPrintLink.SuspendLayout()
        Me.mnuSpawnedCircuits.SuspendLayout()
        Me.mnuOutputMapping.SuspendLayout()
        Me.mnuTemplates.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        'cmdSave
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(14, 715)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(76, 23)
        Me.cmdSave.TabIndex = 109
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 427)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 13)
        Me.Label8.TabIndex = 74
        Me.Label8.Text = "Start On"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 507)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 13)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Final Data Writeback (Trigger Reset)"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 467)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 70
        Me.Label5.Text = "Final Data Trigger"
        'cmdAddCycle
        Me.cmdAddCycle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddCycle.Location = New System.Drawing.Point(187, 715)
        Me.cmdAddCycle.Name = "cmdAddCycle"
        Me.cmdAddCycle.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddCycle.TabIndex = 114
        Me.cmdAddCycle.Text = "Add"
        Me.cmdAddCycle.UseVisualStyleBackColor = True
        'cmdDeleteCycle
        Me.cmdDeleteCycle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteCycle.Location = New System.Drawing.Point(269, 715)
        Me.cmdDeleteCycle.Name = "cmdDeleteCycle"
        Me.cmdDeleteCycle.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteCycle.TabIndex = 119
        Me.cmdDeleteCycle.Text = "Delete"
        Me.cmdDeleteCycle.UseVisualStyleBackColor = True
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Circuits"
        'lvCircuit
        Me.lvCircuit.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvCircuit.ContextMenuStrip = Me.mnuCircuit
        Me.lvCircuit.FullRowSelect = True
        Me.lvCircuit.HideSelection = False
        Me.lvCircuit.Location = New System.Drawing.Point(14, 25)
        Me.lvCircuit.Name = "lvCircuit"
        Me.lvCircuit.Size = New System.Drawing.Size(330, 234)
        Me.lvCircuit.TabIndex = 64
        Me.lvCircuit.UseCompatibleStateImageBehavior = False
        Me.lvCircuit.View = System.Windows.Forms.View.Details
        'ColumnHeader3
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 314
        'mnuCircuit
        Me.mnuCircuit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddCircuit, Me.AddMantToolStripMenuItem, Me.AsdfdToolStripMenuItem, Me.mnuDeleteCircuit, Me.mnuCopyCircuit})
        Me.mnuCircuit.Name = "mnuPopUp"
        Me.mnuCircuit.Size = New System.Drawing.Size(147, 106)
        'mnuAddCircuit
        Me.mnuAddCircuit.Name = "mnuAddCircuit"
        Me.mnuAddCircuit.Size = New System.Drawing.Size(146, 24)
        Me.mnuAddCircuit.Text = "Add"
        'AddMantToolStripMenuItem
        Me.AddMantToolStripMenuItem.Name = "AddMantToolStripMenuItem"
        Me.AddMantToolStripMenuItem.Size = New System.Drawing.Size(146, 24)
        Me.AddMantToolStripMenuItem.Text = "Add Many"
        'AsdfdToolStripMenuItem
        Me.AsdfdToolStripMenuItem.Name = "AsdfdToolStripMenuItem"
        Me.AsdfdToolStripMenuItem.Size = New System.Drawing.Size(143, 6)
        'mnuDeleteCircuit
        Me.mnuDeleteCircuit.Name = "mnuDeleteCircuit"
        Me.mnuDeleteCircuit.Size = New System.Drawing.Size(146, 24)
        Me.mnuDeleteCircuit.Text = "Delete"
        'mnuCopyCircuit
        Me.mnuCopyCircuit.Name = "mnuCopyCircuit"
        Me.mnuCopyCircuit.Size = New System.Drawing.Size(146, 24)
        Me.mnuCopyCircuit.Text = "Copy"
        'txtName
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(14, 279)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(330, 20)
        Me.txtName.TabIndex = 69
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 262)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "Name"
        'cboStartOn
        Me.cboStartOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartOn.Enabled = False
        Me.cboStartOn.FormattingEnabled = True
        Me.cboStartOn.Items.AddRange(New Object() {"SCAN", "SPAWN"})
        Me.cboStartOn.Location = New System.Drawing.Point(14, 443)
        Me.cboStartOn.Name = "cboStartOn"
        Me.cboStartOn.Size = New System.Drawing.Size(330, 21)
        Me.cboStartOn.TabIndex = 84
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 547)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "Step Number Tag"
        'cboRecipe
        Me.cboRecipe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboRecipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecipe.Enabled = False
        Me.cboRecipe.FormattingEnabled = True
        Me.cboRecipe.Location = New System.Drawing.Point(14, 684)
        Me.cboRecipe.Name = "cboRecipe"
        Me.cboRecipe.Size = New System.Drawing.Size(330, 21)
        Me.cboRecipe.TabIndex = 104
        'Label6
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 668)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Recipe"
        'cboOutputMappings
        Me.cboOutputMappings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutputMappings.Enabled = False
        Me.cboOutputMappings.FormattingEnabled = True
        Me.cboOutputMappings.Location = New System.Drawing.Point(363, 25)
        Me.cboOutputMappings.Name = "cboOutputMappings"
        Me.cboOutputMappings.Size = New System.Drawing.Size(363, 21)
        Me.cboOutputMappings.TabIndex = 124
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(359, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(134, 13)
        Me.Label9.TabIndex = 82
        Me.Label9.Text = "Available Output Mappings"
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(358, 65)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 13)
        Me.Label10.TabIndex = 87
        Me.Label10.Text = "Output Mappings"
        'lvOutput
        Me.lvOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvOutput.ContextMenuStrip = Me.mnuOutputMapping
        Me.lvOutput.Enabled = False
        Me.lvOutput.FullRowSelect = True
        Me.lvOutput.HideSelection = False
        Me.lvOutput.Location = New System.Drawing.Point(363, 81)
        Me.lvOutput.MultiSelect = False
        Me.lvOutput.Name = "lvOutput"
        Me.lvOutput.Size = New System.Drawing.Size(363, 163)
        Me.lvOutput.TabIndex = 134
        Me.lvOutput.UseCompatibleStateImageBehavior = False
        Me.lvOutput.View = System.Windows.Forms.View.Details
        'ColumnHeader1
        Me.ColumnHeader1.Text = "Output"
        Me.ColumnHeader1.Width = 474
        'cmdAddMapping
        Me.cmdAddMapping.Enabled = False
        Me.cmdAddMapping.Location = New System.Drawing.Point(566, 52)
        Me.cmdAddMapping.Name = "cmdAddMapping"
        Me.cmdAddMapping.Size = New System.Drawing.Size(160, 23)
        Me.cmdAddMapping.TabIndex = 129
        Me.cmdAddMapping.Text = "Add This Mapping"
        Me.cmdAddMapping.UseVisualStyleBackColor = True
        'cmdDeleteMapping
        Me.cmdDeleteMapping.Enabled = False
        Me.cmdDeleteMapping.Location = New System.Drawing.Point(566, 250)
        Me.cmdDeleteMapping.Name = "cmdDeleteMapping"
        Me.cmdDeleteMapping.Size = New System.Drawing.Size(160, 23)
        Me.cmdDeleteMapping.TabIndex = 139
        Me.cmdDeleteMapping.Text = "Delete This Mapping"
        Me.cmdDeleteMapping.UseVisualStyleBackColor = True
        'cboCycle
        Me.cboCycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCycle.Enabled = False
        Me.cboCycle.FormattingEnabled = True
        Me.cboCycle.Location = New System.Drawing.Point(14, 400)
        Me.cboCycle.Name = "cboCycle"
        Me.cboCycle.Size = New System.Drawing.Size(330, 21)
        Me.cboCycle.TabIndex = 79
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 384)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 13)
        Me.Label11.TabIndex = 91
        Me.Label11.Text = "Cycle"
        'cmdRemoveSpawn
        Me.cmdRemoveSpawn.Enabled = False
        Me.cmdRemoveSpawn.Location = New System.Drawing.Point(566, 561)
        Me.cmdRemoveSpawn.Name = "cmdRemoveSpawn"
        Me.cmdRemoveSpawn.Size = New System.Drawing.Size(160, 23)
        Me.cmdRemoveSpawn.TabIndex = 157
        Me.cmdRemoveSpawn.Text = "Delete This Circuit"
        Me.cmdRemoveSpawn.UseVisualStyleBackColor = True
        'cmdAddSpawn
        Me.cmdAddSpawn.Enabled = False
        Me.cmdAddSpawn.Location = New System.Drawing.Point(565, 363)
        Me.cmdAddSpawn.Name = "cmdAddSpawn"
        Me.cmdAddSpawn.Size = New System.Drawing.Size(160, 23)
        Me.cmdAddSpawn.TabIndex = 149
        Me.cmdAddSpawn.Text = "Add This Circuit"
        Me.cmdAddSpawn.UseVisualStyleBackColor = True
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(358, 376)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 96
        Me.Label12.Text = "Spawned Circuits"
        'lvSpawn
        Me.lvSpawn.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader4})
        Me.lvSpawn.ContextMenuStrip = Me.mnuSpawnedCircuits
        Me.lvSpawn.Enabled = False
        Me.lvSpawn.FullRowSelect = True
        Me.lvSpawn.HideSelection = False
        Me.lvSpawn.Location = New System.Drawing.Point(361, 392)
        Me.lvSpawn.MultiSelect = False
        Me.lvSpawn.Name = "lvSpawn"
        Me.lvSpawn.Size = New System.Drawing.Size(362, 163)
        Me.lvSpawn.TabIndex = 154
        Me.lvSpawn.UseCompatibleStateImageBehavior = False
        Me.lvSpawn.View = System.Windows.Forms.View.Details
        'ColumnHeader2
        Me.ColumnHeader2.Text = "Circuit"
        Me.ColumnHeader2.Width = 230
        'ColumnHeader4
        Me.ColumnHeader4.Text = "Spawn Style"
        Me.ColumnHeader4.Width = 119
        'cboSpawn
        Me.cboSpawn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSpawn.Enabled = False
        Me.cboSpawn.FormattingEnabled = True
        Me.cboSpawn.Location = New System.Drawing.Point(361, 336)
        Me.cboSpawn.Name = "cboSpawn"
        Me.cboSpawn.Size = New System.Drawing.Size(364, 21)
        Me.cboSpawn.TabIndex = 144
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(360, 319)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 13)
        Me.Label13.TabIndex = 93
        Me.Label13.Text = "Circuits Available to Spawn"
        'cmdDeletePrintLink
        Me.cmdDeletePrintLink.Enabled = False
        Me.cmdDeletePrintLink.Location = New System.Drawing.Point(939, 561)
        Me.cmdDeletePrintLink.Name = "cmdDeletePrintLink"
        Me.cmdDeletePrintLink.Size = New System.Drawing.Size(160, 23)
        Me.cmdDeletePrintLink.TabIndex = 200
        Me.cmdDeletePrintLink.Text = "Delete Print Link(s)"
        Me.cmdDeletePrintLink.UseVisualStyleBackColor = True
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(734, 376)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 13)
        Me.Label14.TabIndex = 102
        Me.Label14.Text = "Print Links"
        'lvPrintLink
        Me.lvPrintLink.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvPrintLink.ContextMenuStrip = Me.mnuPrintLink
        Me.lvPrintLink.Enabled = False
        Me.lvPrintLink.FullRowSelect = True
        Me.lvPrintLink.HideSelection = False
        Me.lvPrintLink.Location = New System.Drawing.Point(735, 392)
        Me.lvPrintLink.Name = "lvPrintLink"
        Me.lvPrintLink.Size = New System.Drawing.Size(363, 163)
        Me.lvPrintLink.TabIndex = 189
        Me.lvPrintLink.UseCompatibleStateImageBehavior = False
        Me.lvPrintLink.View = System.Windows.Forms.View.Details
        'ColumnHeader5
        Me.ColumnHeader5.Text = "Name"
        Me.ColumnHeader5.Width = 175
        'ColumnHeader6
        Me.ColumnHeader6.Text = "Layout"
        Me.ColumnHeader6.Width = 161
        'mnuPrintLink
        Me.mnuPrintLink.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEdit, Me.AsddfToolStripMenuItem, Me.mnuDelete})
        Me.mnuPrintLink.Name = "mnuPopUp"
        Me.mnuPrintLink.Size = New System.Drawing.Size(123, 58)
        'mnuEdit
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(122, 24)
        Me.mnuEdit.Text = "Edit"
        'AsddfToolStripMenuItem
        Me.AsddfToolStripMenuItem.Name = "AsddfToolStripMenuItem"
        Me.AsddfToolStripMenuItem.Size = New System.Drawing.Size(119, 6)
        'mnuDelete
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(122, 24)
        Me.mnuDelete.Text = "Delete"
        'cmdAddPrintLink
        Me.cmdAddPrintLink.Enabled = False
        Me.cmdAddPrintLink.Location = New System.Drawing.Point(938, 363)
        Me.cmdAddPrintLink.Name = "cmdAddPrintLink"
        Me.cmdAddPrintLink.Size = New System.Drawing.Size(160, 23)
        Me.cmdAddPrintLink.TabIndex = 184
        Me.cmdAddPrintLink.Text = "Add Print Link"
        Me.cmdAddPrintLink.UseVisualStyleBackColor = True
        'cboPrintLinks
        Me.cboPrintLinks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrintLinks.Enabled = False
        Me.cboPrintLinks.FormattingEnabled = True
        Me.cboPrintLinks.Location = New System.Drawing.Point(736, 336)
        Me.cboPrintLinks.Name = "cboPrintLinks"
        Me.cboPrintLinks.Size = New System.Drawing.Size(363, 21)
        Me.cboPrintLinks.TabIndex = 179
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(734, 320)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(102, 13)
        Me.Label15.TabIndex = 106
        Me.Label15.Text = "Available Print Links"
        'mnuSpawnedCircuits
        Me.mnuSpawnedCircuits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteSpawn})
        Me.mnuSpawnedCircuits.Name = "mnuPopUp"
        Me.mnuSpawnedCircuits.Size = New System.Drawing.Size(123, 28)
        'mnuDeleteSpawn
        Me.mnuDeleteSpawn.Name = "mnuDeleteSpawn"
        Me.mnuDeleteSpawn.Size = New System.Drawing.Size(122, 24)
        Me.mnuDeleteSpawn.Text = "Delete"
        'mnuOutputMapping
        Me.mnuOutputMapping.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteMapping})
        Me.mnuOutputMapping.Name = "mnuPopUp"
        Me.mnuOutputMapping.Size = New System.Drawing.Size(123, 28)
        'mnuDeleteMapping
        Me.mnuDeleteMapping.Name = "mnuDeleteMapping"
        Me.mnuDeleteMapping.Size = New System.Drawing.Size(122, 24)
        Me.mnuDeleteMapping.Text = "Delete"
        'txtSkipConditional
        Me.txtSkipConditional.Enabled = False
        Me.txtSkipConditional.Location = New System.Drawing.Point(14, 319)
        Me.txtSkipConditional.Name = "txtSkipConditional"
        Me.txtSkipConditional.Size = New System.Drawing.Size(330, 20)
        Me.txtSkipConditional.TabIndex = 74
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 302)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 108
        Me.Label4.Text = "Skip Conditional"
        'cmdAddTemplate
        Me.cmdAddTemplate.Enabled = False
        Me.cmdAddTemplate.Location = New System.Drawing.Point(939, 52)
        Me.cmdAddTemplate.Name = "cmdAddTemplate"
        Me.cmdAddTemplate.Size = New System.Drawing.Size(160, 23)
        Me.cmdAddTemplate.TabIndex = 164
        Me.cmdAddTemplate.Text = "Add This Template"
        Me.cmdAddTemplate.UseVisualStyleBackColor = True
        'Label16
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(731, 65)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 13)
        Me.Label16.TabIndex = 113
        Me.Label16.Text = "File Templates"
        'lvTemplate
        Me.lvTemplate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.lvTemplate.ContextMenuStrip = Me.mnuTemplates
        Me.lvTemplate.Enabled = False
        Me.lvTemplate.FullRowSelect = True
        Me.lvTemplate.HideSelection = False
        Me.lvTemplate.Location = New System.Drawing.Point(736, 81)
        Me.lvTemplate.MultiSelect = False
        Me.lvTemplate.Name = "lvTemplate"
        Me.lvTemplate.Size = New System.Drawing.Size(363, 163)
        Me.lvTemplate.TabIndex = 169
        Me.lvTemplate.UseCompatibleStateImageBehavior = False
        Me.lvTemplate.View = System.Windows.Forms.View.Details
        'ColumnHeader7
        Me.ColumnHeader7.Text = "Name / Description"
        Me.ColumnHeader7.Width = 474
        'mnuTemplates
        Me.mnuTemplates.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditTemplate, Me.SeparateToolStripMenuItem, Me.mnuDeleteTemplate})
        Me.mnuTemplates.Name = "mnuTemplates"
        Me.mnuTemplates.Size = New System.Drawing.Size(123, 58)
        'mnuEditTemplate
        Me.mnuEditTemplate.Name = "mnuEditTemplate"
        Me.mnuEditTemplate.Size = New System.Drawing.Size(122, 24)
        Me.mnuEditTemplate.Text = "Edit"
        'SeparateToolStripMenuItem
        Me.SeparateToolStripMenuItem.Name = "SeparateToolStripMenuItem"
        Me.SeparateToolStripMenuItem.Size = New System.Drawing.Size(119, 6)
        'mnuDeleteTemplate
        Me.mnuDeleteTemplate.Name = "mnuDeleteTemplate"
        Me.mnuDeleteTemplate.Size = New System.Drawing.Size(122, 24)
        Me.mnuDeleteTemplate.Text = "Delete"
        'cboFileTemplates
        Me.cboFileTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileTemplates.Enabled = False
        Me.cboFileTemplates.FormattingEnabled = True
        Me.cboFileTemplates.Location = New System.Drawing.Point(736, 25)
        Me.cboFileTemplates.Name = "cboFileTemplates"
        Me.cboFileTemplates.Size = New System.Drawing.Size(363, 21)
        Me.cboFileTemplates.TabIndex = 159
        'Label17
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(732, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(121, 13)
        Me.Label17.TabIndex = 110
        Me.Label17.Text = "Available File Templates"
        'cmdDeleteTemplate
        Me.cmdDeleteTemplate.Enabled = False
        Me.cmdDeleteTemplate.Location = New System.Drawing.Point(939, 250)
        Me.cmdDeleteTemplate.Name = "cmdDeleteTemplate"
        Me.cmdDeleteTemplate.Size = New System.Drawing.Size(160, 23)
        Me.cmdDeleteTemplate.TabIndex = 174
        Me.cmdDeleteTemplate.Text = "Delete This Template"
        Me.cmdDeleteTemplate.UseVisualStyleBackColor = True
        'SelectFDT
        Me.SelectFDT.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectFDT.ForeColor = System.Drawing.Color.Black
        Me.SelectFDT.Location = New System.Drawing.Point(14, 484)
        Me.SelectFDT.Name = "SelectFDT"
        Me.SelectFDT.SearchIndices = New String() {"Final", "Data", "Trigger"}
        Me.SelectFDT.Size = New System.Drawing.Size(253, 20)
        Me.SelectFDT.TabIndex = 201
        'FDTBTN
        Me.FDTBTN.Location = New System.Drawing.Point(271, 483)
        Me.FDTBTN.Name = "FDTBTN"
        Me.FDTBTN.Size = New System.Drawing.Size(73, 20)
        Me.FDTBTN.TabIndex = 202
        Me.FDTBTN.Text = "Select"
        Me.FDTBTN.UseVisualStyleBackColor = True
        'FDWBTN
        Me.FDWBTN.Location = New System.Drawing.Point(271, 525)
        Me.FDWBTN.Name = "FDWBTN"
        Me.FDWBTN.Size = New System.Drawing.Size(73, 20)
        Me.FDWBTN.TabIndex = 204
        Me.FDWBTN.Text = "Select"
        Me.FDWBTN.UseVisualStyleBackColor = True
        'SelectFDW
        Me.SelectFDW.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectFDW.ForeColor = System.Drawing.Color.Black
        Me.SelectFDW.Location = New System.Drawing.Point(14, 525)
        Me.SelectFDW.Name = "SelectFDW"
        Me.SelectFDW.SearchIndices = New String() {"Final", "Data", "Trigger", "Reset"}
        Me.SelectFDW.Size = New System.Drawing.Size(253, 20)
        Me.SelectFDW.TabIndex = 203
        'SNTBTN
        Me.SNTBTN.Location = New System.Drawing.Point(271, 563)
        Me.SNTBTN.Name = "SNTBTN"
        Me.SNTBTN.Size = New System.Drawing.Size(73, 20)
        Me.SNTBTN.TabIndex = 206
        Me.SNTBTN.Text = "Select"
        Me.SNTBTN.UseVisualStyleBackColor = True
        'SelectSNT
        Me.SelectSNT.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectSNT.ForeColor = System.Drawing.Color.Black
        Me.SelectSNT.Location = New System.Drawing.Point(14, 563)
        Me.SelectSNT.Name = "SelectSNT"
        Me.SelectSNT.SearchIndices = New String() {"StepNumber"}
        Me.SelectSNT.Size = New System.Drawing.Size(253, 20)
        Me.SelectSNT.TabIndex = 205
        'txtSerialScanItem
        Me.txtSerialScanItem.Enabled = False
        Me.txtSerialScanItem.Location = New System.Drawing.Point(14, 361)
        Me.txtSerialScanItem.Name = "txtSerialScanItem"
        Me.txtSerialScanItem.Size = New System.Drawing.Size(330, 20)
        Me.txtSerialScanItem.TabIndex = 207
        'Label18
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(11, 344)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(94, 13)
        Me.Label18.TabIndex = 208
        Me.Label18.Text = """Serial"" Scan Item"
        'Button1
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(102, 715)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 209
        Me.Button1.Text = "Add Many"
        Me.Button1.UseVisualStyleBackColor = True
        'ESNTBTN
        Me.ESNTBTN.Location = New System.Drawing.Point(271, 602)
        Me.ESNTBTN.Name = "ESNTBTN"
        Me.ESNTBTN.Size = New System.Drawing.Size(73, 20)
        Me.ESNTBTN.TabIndex = 212
        Me.ESNTBTN.Text = "Select"
        Me.ESNTBTN.UseVisualStyleBackColor = True
        'SelectESNT
        Me.SelectESNT.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectESNT.ForeColor = System.Drawing.Color.Black
        Me.SelectESNT.Location = New System.Drawing.Point(14, 602)
        Me.SelectESNT.Name = "SelectESNT"
        Me.SelectESNT.SearchIndices = New String() {"StepNumber"}
        Me.SelectESNT.Size = New System.Drawing.Size(253, 20)
        Me.SelectESNT.TabIndex = 211
        'Label19
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 586)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(116, 13)
        Me.Label19.TabIndex = 210
        Me.Label19.Text = "Error Step Number Tag"
        'CircuitIDTagButton
        Me.CircuitIDTagButton.Location = New System.Drawing.Point(270, 42)
        Me.CircuitIDTagButton.Name = "CircuitIDTagButton"
        Me.CircuitIDTagButton.Size = New System.Drawing.Size(73, 20)
        Me.CircuitIDTagButton.TabIndex = 215
        Me.CircuitIDTagButton.Text = "Select"
        Me.CircuitIDTagButton.UseVisualStyleBackColor = True
        'CircuitIDTagTextBox
        Me.CircuitIDTagTextBox.BackColor = System.Drawing.Color.AliceBlue
        Me.CircuitIDTagTextBox.ForeColor = System.Drawing.Color.Black
        Me.CircuitIDTagTextBox.Location = New System.Drawing.Point(13, 43)
        Me.CircuitIDTagTextBox.Name = "CircuitIDTagTextBox"
        Me.CircuitIDTagTextBox.SearchIndices = New String() {"CircuitID"}
        Me.CircuitIDTagTextBox.Size = New System.Drawing.Size(253, 20)
        Me.CircuitIDTagTextBox.TabIndex = 214
        'Label20
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(13, 26)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 13)
        Me.Label20.TabIndex = 213
        Me.Label20.Text = "Circuit ID Tag"
        'Panel1
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label24)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureFunctionTB)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureFunctionBTN)
        Me.Panel1.Controls.Add(Me.Label23)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureValueTB)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureValueBTN)
        Me.Panel1.Controls.Add(Me.Label22)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureTagTB)
        Me.Panel1.Controls.Add(Me.CircuitHistoryFailureTagBTN)
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.CircuitIDTagTextBox)
        Me.Panel1.Controls.Add(Me.CircuitIDTagButton)
        Me.Panel1.Location = New System.Drawing.Point(361, 602)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(737, 136)
        Me.Panel1.TabIndex = 216
        'Label24
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(347, 86)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(222, 13)
        Me.Label24.TabIndex = 222
        Me.Label24.Text = "Circuit History Failure Function Response Tag"
        'CircuitHistoryFailureFunctionTB
        Me.CircuitHistoryFailureFunctionTB.BackColor = System.Drawing.Color.AliceBlue
        Me.CircuitHistoryFailureFunctionTB.ForeColor = System.Drawing.Color.Black
        Me.CircuitHistoryFailureFunctionTB.Location = New System.Drawing.Point(347, 103)
        Me.CircuitHistoryFailureFunctionTB.Name = "CircuitHistoryFailureFunctionTB"
        Me.CircuitHistoryFailureFunctionTB.SearchIndices = New String() {"FDTFailureReset"}
        Me.CircuitHistoryFailureFunctionTB.Size = New System.Drawing.Size(253, 20)
        Me.CircuitHistoryFailureFunctionTB.TabIndex = 223
        'CircuitHistoryFailureFunctionBTN
        Me.CircuitHistoryFailureFunctionBTN.Location = New System.Drawing.Point(604, 102)
        Me.CircuitHistoryFailureFunctionBTN.Name = "CircuitHistoryFailureFunctionBTN"
        Me.CircuitHistoryFailureFunctionBTN.Size = New System.Drawing.Size(73, 20)
        Me.CircuitHistoryFailureFunctionBTN.TabIndex = 224
        Me.CircuitHistoryFailureFunctionBTN.Text = "Select"
        Me.CircuitHistoryFailureFunctionBTN.UseVisualStyleBackColor = True
        'Label23
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(347, 46)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(165, 13)
        Me.Label23.TabIndex = 219
        Me.Label23.Text = "Circuit History Failure Notify Value"
        'CircuitHistoryFailureValueTB
        Me.CircuitHistoryFailureValueTB.BackColor = System.Drawing.Color.AliceBlue
        Me.CircuitHistoryFailureValueTB.ForeColor = System.Drawing.Color.Black
        Me.CircuitHistoryFailureValueTB.Location = New System.Drawing.Point(347, 63)
        Me.CircuitHistoryFailureValueTB.Name = "CircuitHistoryFailureValueTB"
        Me.CircuitHistoryFailureValueTB.SearchIndices = New String() {""}
        Me.CircuitHistoryFailureValueTB.Size = New System.Drawing.Size(253, 20)
        Me.CircuitHistoryFailureValueTB.TabIndex = 220
        'CircuitHistoryFailureValueBTN
        Me.CircuitHistoryFailureValueBTN.Location = New System.Drawing.Point(604, 62)
        Me.CircuitHistoryFailureValueBTN.Name = "CircuitHistoryFailureValueBTN"
        Me.CircuitHistoryFailureValueBTN.Size = New System.Drawing.Size(73, 20)
        Me.CircuitHistoryFailureValueBTN.TabIndex = 221
        Me.CircuitHistoryFailureValueBTN.Text = "Select"
        Me.CircuitHistoryFailureValueBTN.UseVisualStyleBackColor = True
        'Label22
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(347, 6)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(157, 13)
        Me.Label22.TabIndex = 216
        Me.Label22.Text = "Circuit History Failure Notify Tag"
        'CircuitHistoryFailureTagTB
        Me.CircuitHistoryFailureTagTB.BackColor = System.Drawing.Color.AliceBlue
        Me.CircuitHistoryFailureTagTB.ForeColor = System.Drawing.Color.Black
        Me.CircuitHistoryFailureTagTB.Location = New System.Drawing.Point(347, 23)
        Me.CircuitHistoryFailureTagTB.Name = "CircuitHistoryFailureTagTB"
        Me.CircuitHistoryFailureTagTB.SearchIndices = New String() {"FDTFailure"}
        Me.CircuitHistoryFailureTagTB.Size = New System.Drawing.Size(253, 20)
        Me.CircuitHistoryFailureTagTB.TabIndex = 217
        'CircuitHistoryFailureTagBTN
        Me.CircuitHistoryFailureTagBTN.Location = New System.Drawing.Point(604, 22)
        Me.CircuitHistoryFailureTagBTN.Name = "CircuitHistoryFailureTagBTN"
        Me.CircuitHistoryFailureTagBTN.Size = New System.Drawing.Size(73, 20)
        Me.CircuitHistoryFailureTagBTN.TabIndex = 218
        Me.CircuitHistoryFailureTagBTN.Text = "Select"
        Me.CircuitHistoryFailureTagBTN.UseVisualStyleBackColor = True
        'Label21
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(4, 4)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(46, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Optional"
        'cbAllowCaptureManualMode
        Me.cbAllowCaptureManualMode.AutoSize = True
        Me.cbAllowCaptureManualMode.Location = New System.Drawing.Point(13, 629)
        Me.cbAllowCaptureManualMode.Name = "cbAllowCaptureManualMode"
        Me.cbAllowCaptureManualMode.Size = New System.Drawing.Size(159, 17)
        Me.cbAllowCaptureManualMode.TabIndex = 217
        Me.cbAllowCaptureManualMode.Text = "Allow Manual Mode Capture"
        Me.cbAllowCaptureManualMode.UseVisualStyleBackColor = True
        'AdministrationCircuit
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1113, 754)
        Me.Controls.Add(Me.cbAllowCaptureManualMode)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ESNTBTN)
        Me.Controls.Add(Me.SelectESNT)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtSerialScanItem)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.SNTBTN)
        Me.Controls.Add(Me.SelectSNT)
        Me.Controls.Add(Me.FDWBTN)
        Me.Controls.Add(Me.SelectFDW)
        Me.Controls.Add(Me.FDTBTN)
        Me.Controls.Add(Me.SelectFDT)
        Me.Controls.Add(Me.cmdDeleteTemplate)
        Me.Controls.Add(Me.cmdAddTemplate)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lvTemplate)
        Me.Controls.Add(Me.cboFileTemplates)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtSkipConditional)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboPrintLinks)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.cmdAddPrintLink)
        Me.Controls.Add(Me.cmdDeletePrintLink)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lvPrintLink)
        Me.Controls.Add(Me.cmdRemoveSpawn)
        Me.Controls.Add(Me.cmdAddSpawn)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lvSpawn)
        Me.Controls.Add(Me.cboSpawn)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cboCycle)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cmdDeleteMapping)
        Me.Controls.Add(Me.cmdAddMapping)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lvOutput)
        Me.Controls.Add(Me.cboOutputMappings)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cboRecipe)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboStartOn)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdAddCycle)
        Me.Controls.Add(Me.cmdDeleteCycle)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvCircuit)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationCircuit"
        Me.Text = "AdministrationCircuit"
        Me.mnuCircuit.ResumeLayout(False)
        Me.mnuPrintLink.ResumeLayout(False)
        Me.mnuSpawnedCircuits.ResumeLayout(False)
        Me.mnuOutputMapping.ResumeLayout(False)
        Me.mnuTemplates.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
