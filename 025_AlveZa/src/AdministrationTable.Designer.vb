Partial Class AdministrationTable
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvTable = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCreateTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTableRelations = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnotationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TruncateRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckExists = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyAsRemoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateCalibrationRoutineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtConnectionString = New System.Windows.Forms.TextBox()
        Me.mnuConnectionString = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ReplaceAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboStorageType = New System.Windows.Forms.ComboBox()
        Me.cboAppendMethod = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDatabaseName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdAddTable = New System.Windows.Forms.Button()
        Me.cmdDeleteTable = New System.Windows.Forms.Button()
        Me.cmdEditField = New System.Windows.Forms.Button()
        Me.cmdAddField = New System.Windows.Forms.Button()
        Me.cmdDeleteField = New System.Windows.Forms.Button()
        Me.lblTest = New System.Windows.Forms.Label()
        Me.lblDiscovery = New System.Windows.Forms.Label()
        Me.mnuDiscovery = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDiscoverSQL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiscoverXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiscoverOracle = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtIdentity = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboCommandType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblImport = New System.Windows.Forms.Label()
        Me.mnuTaglist = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTagGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.DropAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuField = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditField = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFieldUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMoveTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFieldDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMoveBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MultiReplaceEraseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DescriptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddGenericToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenericOutputFields = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenericRecipeFields = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeUnitsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfdToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.IdItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAddToKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCodeField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetSerialField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetModelField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetDateField = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFieldDataType = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMoveToEnvironment = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsddfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblGenSQL = New System.Windows.Forms.Label()
        Me.txtSchema = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboSchema = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkShowInOutput = New System.Windows.Forms.CheckBox()
        Me.txtCodeField = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtSerialField = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtModelField = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtDateField = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtTemplateFile = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboLocalCache = New System.Windows.Forms.ComboBox()
        Me.cboCacheStyle = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cboFailoverType = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DisableTableProcessingCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.AutoLoadCheck = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.LoadRangeNumeric = New System.Windows.Forms.NumericUpDown()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.UseUTCCB = New System.Windows.Forms.CheckBox()
        Me.RegisterTableAsOutputEnvironmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTable.SuspendLayout()
        Me.mnuConnectionString.SuspendLayout()
        Me.mnuDiscovery.SuspendLayout()
        Me.mnuTaglist.SuspendLayout()
        Me.mnuField.SuspendLayout()
        CType(Me.LoadRangeNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvTable
        '
        Me.lvTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTable.ContextMenuStrip = Me.mnuTable
        Me.lvTable.HideSelection = False
        Me.lvTable.Location = New System.Drawing.Point(12, 25)
        Me.lvTable.Name = "lvTable"
        Me.lvTable.Size = New System.Drawing.Size(319, 136)
        Me.lvTable.TabIndex = 0
        Me.lvTable.UseCompatibleStateImageBehavior = False
        Me.lvTable.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Table"
        Me.ColumnHeader1.Width = 309
        '
        'mnuTable
        '
        Me.mnuTable.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.RenameTableToolStripMenuItem, Me.ToolStripSeparator5, Me.mnuCreateTable, Me.RegisterTableAsOutputEnvironmentToolStripMenuItem, Me.ToolStripSeparator2, Me.mnuTableRelations, Me.AnnotationsToolStripMenuItem, Me.ToolStripSeparator4, Me.TruncateRowsToolStripMenuItem, Me.mnuCheckExists, Me.ToolStripSeparator6, Me.CopyAsRemoteToolStripMenuItem, Me.CreateCalibrationRoutineToolStripMenuItem, Me.ToolStripSeparator3, Me.mnuDeleteTable})
        Me.mnuTable.Name = "mnuTable"
        Me.mnuTable.Size = New System.Drawing.Size(254, 326)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.AddToolStripMenuItem.Text = "Add Table"
        '
        'RenameTableToolStripMenuItem
        '
        Me.RenameTableToolStripMenuItem.Name = "RenameTableToolStripMenuItem"
        Me.RenameTableToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.RenameTableToolStripMenuItem.Text = "Rename Table"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(333, 6)
        '
        'mnuCreateTable
        '
        Me.mnuCreateTable.Name = "mnuCreateTable"
        Me.mnuCreateTable.Size = New System.Drawing.Size(336, 24)
        Me.mnuCreateTable.Text = "Validate (Or Create)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(333, 6)
        '
        'mnuTableRelations
        '
        Me.mnuTableRelations.Name = "mnuTableRelations"
        Me.mnuTableRelations.Size = New System.Drawing.Size(336, 24)
        Me.mnuTableRelations.Text = "Relations..."
        '
        'AnnotationsToolStripMenuItem
        '
        Me.AnnotationsToolStripMenuItem.Name = "AnnotationsToolStripMenuItem"
        Me.AnnotationsToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.AnnotationsToolStripMenuItem.Text = "Annotations"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(333, 6)
        '
        'TruncateRowsToolStripMenuItem
        '
        Me.TruncateRowsToolStripMenuItem.Name = "TruncateRowsToolStripMenuItem"
        Me.TruncateRowsToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.TruncateRowsToolStripMenuItem.Text = "Truncate Rows"
        '
        'mnuCheckExists
        '
        Me.mnuCheckExists.Name = "mnuCheckExists"
        Me.mnuCheckExists.Size = New System.Drawing.Size(336, 24)
        Me.mnuCheckExists.Text = "Check Exists Only"
        Me.mnuCheckExists.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(333, 6)
        '
        'CopyAsRemoteToolStripMenuItem
        '
        Me.CopyAsRemoteToolStripMenuItem.Name = "CopyAsRemoteToolStripMenuItem"
        Me.CopyAsRemoteToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.CopyAsRemoteToolStripMenuItem.Text = "Copy as Remote"
        '
        'CreateCalibrationRoutineToolStripMenuItem
        '
        Me.CreateCalibrationRoutineToolStripMenuItem.Name = "CreateCalibrationRoutineToolStripMenuItem"
        Me.CreateCalibrationRoutineToolStripMenuItem.Size = New System.Drawing.Size(336, 24)
        Me.CreateCalibrationRoutineToolStripMenuItem.Text = "Create Calibration Routine"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(333, 6)
        '
        'mnuDeleteTable
        '
        Me.mnuDeleteTable.Name = "mnuDeleteTable"
        Me.mnuDeleteTable.Size = New System.Drawing.Size(336, 24)
        Me.mnuDeleteTable.Text = "Delete Table"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tables"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(662, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Fields"
        '
        'lvFields
        '
        Me.lvFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFields.CheckBoxes = True
        Me.lvFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvFields.Enabled = False
        Me.lvFields.FullRowSelect = True
        Me.lvFields.HideSelection = False
        Me.lvFields.Location = New System.Drawing.Point(665, 26)
        Me.lvFields.Name = "lvFields"
        Me.lvFields.Size = New System.Drawing.Size(630, 524)
        Me.lvFields.TabIndex = 16
        Me.lvFields.UseCompatibleStateImageBehavior = False
        Me.lvFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 297
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Data Type"
        Me.ColumnHeader3.Width = 137
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 130
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "In Key"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(336, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Connection String"
        '
        'txtConnectionString
        '
        Me.txtConnectionString.ContextMenuStrip = Me.mnuConnectionString
        Me.txtConnectionString.Enabled = False
        Me.txtConnectionString.Location = New System.Drawing.Point(336, 103)
        Me.txtConnectionString.Multiline = True
        Me.txtConnectionString.Name = "txtConnectionString"
        Me.txtConnectionString.Size = New System.Drawing.Size(319, 58)
        Me.txtConnectionString.TabIndex = 10
        '
        'mnuConnectionString
        '
        Me.mnuConnectionString.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuConnectionString.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReplaceAllToolStripMenuItem})
        Me.mnuConnectionString.Name = "mnuConnectionString"
        Me.mnuConnectionString.Size = New System.Drawing.Size(154, 28)
        '
        'ReplaceAllToolStripMenuItem
        '
        Me.ReplaceAllToolStripMenuItem.Name = "ReplaceAllToolStripMenuItem"
        Me.ReplaceAllToolStripMenuItem.Size = New System.Drawing.Size(153, 24)
        Me.ReplaceAllToolStripMenuItem.Text = "Replace All"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(336, 284)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Storage Type"
        '
        'cboStorageType
        '
        Me.cboStorageType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStorageType.Enabled = False
        Me.cboStorageType.FormattingEnabled = True
        Me.cboStorageType.Location = New System.Drawing.Point(336, 301)
        Me.cboStorageType.Name = "cboStorageType"
        Me.cboStorageType.Size = New System.Drawing.Size(157, 24)
        Me.cboStorageType.TabIndex = 14
        '
        'cboAppendMethod
        '
        Me.cboAppendMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppendMethod.Enabled = False
        Me.cboAppendMethod.FormattingEnabled = True
        Me.cboAppendMethod.Location = New System.Drawing.Point(499, 301)
        Me.cboAppendMethod.Name = "cboAppendMethod"
        Me.cboAppendMethod.Size = New System.Drawing.Size(156, 24)
        Me.cboAppendMethod.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(501, 284)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Append Method"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 164)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(12, 181)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(318, 22)
        Me.txtName.TabIndex = 1
        '
        'txtDisplay
        '
        Me.txtDisplay.Enabled = False
        Me.txtDisplay.Location = New System.Drawing.Point(12, 343)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.Size = New System.Drawing.Size(318, 22)
        Me.txtDisplay.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 326)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Display"
        '
        'txtDatabaseName
        '
        Me.txtDatabaseName.Enabled = False
        Me.txtDatabaseName.Location = New System.Drawing.Point(12, 303)
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.Size = New System.Drawing.Size(318, 22)
        Me.txtDatabaseName.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 286)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(154, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Table Name (Database)"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(212, 555)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 22)
        Me.cmdSave.TabIndex = 22
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdAddTable
        '
        Me.cmdAddTable.Location = New System.Drawing.Point(293, 555)
        Me.cmdAddTable.Name = "cmdAddTable"
        Me.cmdAddTable.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddTable.TabIndex = 17
        Me.cmdAddTable.Text = "Add"
        Me.cmdAddTable.UseVisualStyleBackColor = True
        '
        'cmdDeleteTable
        '
        Me.cmdDeleteTable.Location = New System.Drawing.Point(374, 555)
        Me.cmdDeleteTable.Name = "cmdDeleteTable"
        Me.cmdDeleteTable.Size = New System.Drawing.Size(75, 22)
        Me.cmdDeleteTable.TabIndex = 18
        Me.cmdDeleteTable.Text = "Delete"
        Me.cmdDeleteTable.UseVisualStyleBackColor = True
        '
        'cmdEditField
        '
        Me.cmdEditField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditField.Location = New System.Drawing.Point(1139, 556)
        Me.cmdEditField.Name = "cmdEditField"
        Me.cmdEditField.Size = New System.Drawing.Size(75, 22)
        Me.cmdEditField.TabIndex = 20
        Me.cmdEditField.Text = "Edit"
        Me.cmdEditField.UseVisualStyleBackColor = True
        '
        'cmdAddField
        '
        Me.cmdAddField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddField.Location = New System.Drawing.Point(1058, 556)
        Me.cmdAddField.Name = "cmdAddField"
        Me.cmdAddField.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddField.TabIndex = 19
        Me.cmdAddField.Text = "Add"
        Me.cmdAddField.UseVisualStyleBackColor = True
        '
        'cmdDeleteField
        '
        Me.cmdDeleteField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteField.Location = New System.Drawing.Point(1220, 556)
        Me.cmdDeleteField.Name = "cmdDeleteField"
        Me.cmdDeleteField.Size = New System.Drawing.Size(75, 22)
        Me.cmdDeleteField.TabIndex = 21
        Me.cmdDeleteField.Text = "Delete"
        Me.cmdDeleteField.UseVisualStyleBackColor = True
        '
        'lblTest
        '
        Me.lblTest.AutoSize = True
        Me.lblTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblTest.Location = New System.Drawing.Point(614, 87)
        Me.lblTest.Name = "lblTest"
        Me.lblTest.Size = New System.Drawing.Size(55, 17)
        Me.lblTest.TabIndex = 23
        Me.lblTest.Text = "Test..."
        '
        'lblDiscovery
        '
        Me.lblDiscovery.AutoSize = True
        Me.lblDiscovery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiscovery.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblDiscovery.Location = New System.Drawing.Point(256, 9)
        Me.lblDiscovery.Name = "lblDiscovery"
        Me.lblDiscovery.Size = New System.Drawing.Size(94, 17)
        Me.lblDiscovery.TabIndex = 24
        Me.lblDiscovery.Text = "Discovery..."
        '
        'mnuDiscovery
        '
        Me.mnuDiscovery.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuDiscovery.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDiscoverSQL, Me.mnuDiscoverXML, Me.mnuDiscoverOracle})
        Me.mnuDiscovery.Name = "mnuDiscovery"
        Me.mnuDiscovery.Size = New System.Drawing.Size(150, 76)
        '
        'mnuDiscoverSQL
        '
        Me.mnuDiscoverSQL.Name = "mnuDiscoverSQL"
        Me.mnuDiscoverSQL.Size = New System.Drawing.Size(149, 24)
        Me.mnuDiscoverSQL.Text = "SQL Server"
        '
        'mnuDiscoverXML
        '
        Me.mnuDiscoverXML.Name = "mnuDiscoverXML"
        Me.mnuDiscoverXML.Size = New System.Drawing.Size(149, 24)
        Me.mnuDiscoverXML.Text = "XML"
        '
        'mnuDiscoverOracle
        '
        Me.mnuDiscoverOracle.Name = "mnuDiscoverOracle"
        Me.mnuDiscoverOracle.Size = New System.Drawing.Size(149, 24)
        Me.mnuDiscoverOracle.Text = "Oracle"
        '
        'txtIdentity
        '
        Me.txtIdentity.Location = New System.Drawing.Point(499, 63)
        Me.txtIdentity.Name = "txtIdentity"
        Me.txtIdentity.ReadOnly = True
        Me.txtIdentity.Size = New System.Drawing.Size(155, 22)
        Me.txtIdentity.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(505, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(97, 16)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Identity Column"
        '
        'cboCommandType
        '
        Me.cboCommandType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCommandType.Enabled = False
        Me.cboCommandType.FormattingEnabled = True
        Me.cboCommandType.Location = New System.Drawing.Point(336, 63)
        Me.cboCommandType.Name = "cboCommandType"
        Me.cboCommandType.Size = New System.Drawing.Size(157, 24)
        Me.cboCommandType.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(336, 47)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Command Type"
        '
        'lblImport
        '
        Me.lblImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImport.AutoSize = True
        Me.lblImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImport.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblImport.Location = New System.Drawing.Point(1056, 10)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.Size = New System.Drawing.Size(163, 17)
        Me.lblImport.TabIndex = 29
        Me.lblImport.Text = "Import From Taglist..."
        '
        'mnuTaglist
        '
        Me.mnuTaglist.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuTaglist.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTagGroups, Me.DropAfterToolStripMenuItem})
        Me.mnuTaglist.Name = "mnuTaglist"
        Me.mnuTaglist.Size = New System.Drawing.Size(191, 52)
        '
        'mnuTagGroups
        '
        Me.mnuTagGroups.Name = "mnuTagGroups"
        Me.mnuTagGroups.Size = New System.Drawing.Size(190, 24)
        Me.mnuTagGroups.Text = "From Tag Groups"
        '
        'DropAfterToolStripMenuItem
        '
        Me.DropAfterToolStripMenuItem.Name = "DropAfterToolStripMenuItem"
        Me.DropAfterToolStripMenuItem.Size = New System.Drawing.Size(190, 24)
        Me.DropAfterToolStripMenuItem.Text = "Drop after `_`"
        '
        'mnuField
        '
        Me.mnuField.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuField.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddField, Me.mnuEditField, Me.CopyToolStripMenuItem, Me.XxxToolStripMenuItem3, Me.mnuFieldUp, Me.mnuMoveTop, Me.mnuFieldDown, Me.mnuMoveBottom, Me.XxxToolStripMenuItem2, Me.MultiReplaceEraseToolStripMenuItem, Me.AddGenericToolStripMenuItem, Me.ChangeUnitsToolStripMenuItem, Me.AsdfdToolStripMenuItem, Me.IdItem, Me.ToolStripSeparator1, Me.mnuAddToKey, Me.mnuCodeField, Me.mnuSetSerialField, Me.mnuSetModelField, Me.mnuSetDateField, Me.XxxToolStripMenuItem1, Me.mnuFieldDataType, Me.XxxToolStripMenuItem, Me.mnuMoveToEnvironment, Me.AsddfToolStripMenuItem, Me.mnuDeleteField})
        Me.mnuField.Name = "mnuField"
        Me.mnuField.Size = New System.Drawing.Size(221, 502)
        '
        'mnuAddField
        '
        Me.mnuAddField.Name = "mnuAddField"
        Me.mnuAddField.Size = New System.Drawing.Size(220, 24)
        Me.mnuAddField.Text = "Add"
        '
        'mnuEditField
        '
        Me.mnuEditField.Name = "mnuEditField"
        Me.mnuEditField.Size = New System.Drawing.Size(220, 24)
        Me.mnuEditField.Text = "Edit"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'XxxToolStripMenuItem3
        '
        Me.XxxToolStripMenuItem3.Name = "XxxToolStripMenuItem3"
        Me.XxxToolStripMenuItem3.Size = New System.Drawing.Size(217, 6)
        '
        'mnuFieldUp
        '
        Me.mnuFieldUp.Name = "mnuFieldUp"
        Me.mnuFieldUp.Size = New System.Drawing.Size(220, 24)
        Me.mnuFieldUp.Text = "Move Up"
        '
        'mnuMoveTop
        '
        Me.mnuMoveTop.Name = "mnuMoveTop"
        Me.mnuMoveTop.Size = New System.Drawing.Size(220, 24)
        Me.mnuMoveTop.Text = "Move Top"
        Me.mnuMoveTop.Visible = False
        '
        'mnuFieldDown
        '
        Me.mnuFieldDown.Name = "mnuFieldDown"
        Me.mnuFieldDown.Size = New System.Drawing.Size(220, 24)
        Me.mnuFieldDown.Text = "Move Down"
        '
        'mnuMoveBottom
        '
        Me.mnuMoveBottom.Name = "mnuMoveBottom"
        Me.mnuMoveBottom.Size = New System.Drawing.Size(220, 24)
        Me.mnuMoveBottom.Text = "Move Bottom"
        Me.mnuMoveBottom.Visible = False
        '
        'XxxToolStripMenuItem2
        '
        Me.XxxToolStripMenuItem2.Name = "XxxToolStripMenuItem2"
        Me.XxxToolStripMenuItem2.Size = New System.Drawing.Size(217, 6)
        '
        'MultiReplaceEraseToolStripMenuItem
        '
        Me.MultiReplaceEraseToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DescriptionToolStripMenuItem, Me.NameToolStripMenuItem})
        Me.MultiReplaceEraseToolStripMenuItem.Name = "MultiReplaceEraseToolStripMenuItem"
        Me.MultiReplaceEraseToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.MultiReplaceEraseToolStripMenuItem.Text = "Multi-Replace/Erase"
        '
        'DescriptionToolStripMenuItem
        '
        Me.DescriptionToolStripMenuItem.Name = "DescriptionToolStripMenuItem"
        Me.DescriptionToolStripMenuItem.Size = New System.Drawing.Size(168, 26)
        Me.DescriptionToolStripMenuItem.Text = "Description"
        '
        'NameToolStripMenuItem
        '
        Me.NameToolStripMenuItem.Name = "NameToolStripMenuItem"
        Me.NameToolStripMenuItem.Size = New System.Drawing.Size(168, 26)
        Me.NameToolStripMenuItem.Text = "Name"
        '
        'AddGenericToolStripMenuItem
        '
        Me.AddGenericToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenericOutputFields, Me.mnuGenericRecipeFields})
        Me.AddGenericToolStripMenuItem.Name = "AddGenericToolStripMenuItem"
        Me.AddGenericToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.AddGenericToolStripMenuItem.Text = "Add Generic"
        '
        'mnuGenericOutputFields
        '
        Me.mnuGenericOutputFields.Name = "mnuGenericOutputFields"
        Me.mnuGenericOutputFields.Size = New System.Drawing.Size(180, 26)
        Me.mnuGenericOutputFields.Text = "Output Fields"
        '
        'mnuGenericRecipeFields
        '
        Me.mnuGenericRecipeFields.Name = "mnuGenericRecipeFields"
        Me.mnuGenericRecipeFields.Size = New System.Drawing.Size(180, 26)
        Me.mnuGenericRecipeFields.Text = "Recipe Fields"
        '
        'ChangeUnitsToolStripMenuItem
        '
        Me.ChangeUnitsToolStripMenuItem.Name = "ChangeUnitsToolStripMenuItem"
        Me.ChangeUnitsToolStripMenuItem.Size = New System.Drawing.Size(220, 24)
        Me.ChangeUnitsToolStripMenuItem.Text = "Change Units"
        '
        'AsdfdToolStripMenuItem
        '
        Me.AsdfdToolStripMenuItem.Name = "AsdfdToolStripMenuItem"
        Me.AsdfdToolStripMenuItem.Size = New System.Drawing.Size(217, 6)
        '
        'IdItem
        '
        Me.IdItem.Name = "IdItem"
        Me.IdItem.Size = New System.Drawing.Size(220, 24)
        Me.IdItem.Text = "Create IdLookup"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(217, 6)
        '
        'mnuAddToKey
        '
        Me.mnuAddToKey.Name = "mnuAddToKey"
        Me.mnuAddToKey.Size = New System.Drawing.Size(220, 24)
        Me.mnuAddToKey.Text = "Toggle Primary Key"
        '
        'mnuCodeField
        '
        Me.mnuCodeField.Name = "mnuCodeField"
        Me.mnuCodeField.Size = New System.Drawing.Size(220, 24)
        Me.mnuCodeField.Text = "Set as Code Field"
        '
        'mnuSetSerialField
        '
        Me.mnuSetSerialField.Name = "mnuSetSerialField"
        Me.mnuSetSerialField.Size = New System.Drawing.Size(220, 24)
        Me.mnuSetSerialField.Text = "Set as Serial Field"
        '
        'mnuSetModelField
        '
        Me.mnuSetModelField.Name = "mnuSetModelField"
        Me.mnuSetModelField.Size = New System.Drawing.Size(220, 24)
        Me.mnuSetModelField.Text = "Set as Model Field"
        '
        'mnuSetDateField
        '
        Me.mnuSetDateField.Name = "mnuSetDateField"
        Me.mnuSetDateField.Size = New System.Drawing.Size(220, 24)
        Me.mnuSetDateField.Text = "Set as Date Field"
        '
        'XxxToolStripMenuItem1
        '
        Me.XxxToolStripMenuItem1.Name = "XxxToolStripMenuItem1"
        Me.XxxToolStripMenuItem1.Size = New System.Drawing.Size(217, 6)
        '
        'mnuFieldDataType
        '
        Me.mnuFieldDataType.Name = "mnuFieldDataType"
        Me.mnuFieldDataType.Size = New System.Drawing.Size(220, 24)
        Me.mnuFieldDataType.Text = "Set Data Type"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(217, 6)
        '
        'mnuMoveToEnvironment
        '
        Me.mnuMoveToEnvironment.Name = "mnuMoveToEnvironment"
        Me.mnuMoveToEnvironment.Size = New System.Drawing.Size(220, 24)
        Me.mnuMoveToEnvironment.Text = "Move to Environment"
        '
        'AsddfToolStripMenuItem
        '
        Me.AsddfToolStripMenuItem.Name = "AsddfToolStripMenuItem"
        Me.AsddfToolStripMenuItem.Size = New System.Drawing.Size(217, 6)
        '
        'mnuDeleteField
        '
        Me.mnuDeleteField.Name = "mnuDeleteField"
        Me.mnuDeleteField.Size = New System.Drawing.Size(220, 24)
        Me.mnuDeleteField.Text = "Delete"
        '
        'lblGenSQL
        '
        Me.lblGenSQL.AutoSize = True
        Me.lblGenSQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenSQL.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblGenSQL.Location = New System.Drawing.Point(427, 86)
        Me.lblGenSQL.Name = "lblGenSQL"
        Me.lblGenSQL.Size = New System.Drawing.Size(26, 31)
        Me.lblGenSQL.TabIndex = 30
        Me.lblGenSQL.Text = "*"
        Me.lblGenSQL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSchema
        '
        Me.txtSchema.Enabled = False
        Me.txtSchema.Location = New System.Drawing.Point(336, 221)
        Me.txtSchema.Multiline = True
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.Size = New System.Drawing.Size(319, 60)
        Me.txtSchema.TabIndex = 13
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(336, 205)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(111, 16)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Schema Location"
        '
        'cboSchema
        '
        Me.cboSchema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchema.Enabled = False
        Me.cboSchema.FormattingEnabled = True
        Me.cboSchema.Location = New System.Drawing.Point(336, 181)
        Me.cboSchema.Name = "cboSchema"
        Me.cboSchema.Size = New System.Drawing.Size(157, 24)
        Me.cboSchema.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(336, 164)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(92, 16)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Schema Type"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(524, 193)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(126, 16)
        Me.Label13.TabIndex = 35
        Me.Label13.Text = "Show in Output View"
        '
        'chkShowInOutput
        '
        Me.chkShowInOutput.AutoSize = True
        Me.chkShowInOutput.Location = New System.Drawing.Point(503, 193)
        Me.chkShowInOutput.Name = "chkShowInOutput"
        Me.chkShowInOutput.Size = New System.Drawing.Size(18, 17)
        Me.chkShowInOutput.TabIndex = 12
        Me.chkShowInOutput.UseVisualStyleBackColor = True
        '
        'txtCodeField
        '
        Me.txtCodeField.Enabled = False
        Me.txtCodeField.Location = New System.Drawing.Point(12, 383)
        Me.txtCodeField.Name = "txtCodeField"
        Me.txtCodeField.Size = New System.Drawing.Size(318, 22)
        Me.txtCodeField.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 366)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(73, 16)
        Me.Label14.TabIndex = 37
        Me.Label14.Text = "Code Field"
        '
        'txtSerialField
        '
        Me.txtSerialField.Enabled = False
        Me.txtSerialField.Location = New System.Drawing.Point(12, 423)
        Me.txtSerialField.Name = "txtSerialField"
        Me.txtSerialField.Size = New System.Drawing.Size(318, 22)
        Me.txtSerialField.TabIndex = 5
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 406)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 16)
        Me.Label15.TabIndex = 39
        Me.Label15.Text = "Serial Field"
        '
        'txtModelField
        '
        Me.txtModelField.Enabled = False
        Me.txtModelField.Location = New System.Drawing.Point(12, 463)
        Me.txtModelField.Name = "txtModelField"
        Me.txtModelField.Size = New System.Drawing.Size(318, 22)
        Me.txtModelField.TabIndex = 6
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 446)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(78, 16)
        Me.Label16.TabIndex = 41
        Me.Label16.Text = "Model Field"
        '
        'txtDateField
        '
        Me.txtDateField.Enabled = False
        Me.txtDateField.Location = New System.Drawing.Point(337, 26)
        Me.txtDateField.Name = "txtDateField"
        Me.txtDateField.Size = New System.Drawing.Size(246, 22)
        Me.txtDateField.TabIndex = 7
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(337, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(114, 16)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "Default Date Field"
        '
        'txtTemplateFile
        '
        Me.txtTemplateFile.Enabled = False
        Me.txtTemplateFile.Location = New System.Drawing.Point(336, 341)
        Me.txtTemplateFile.Name = "txtTemplateFile"
        Me.txtTemplateFile.Size = New System.Drawing.Size(318, 22)
        Me.txtTemplateFile.TabIndex = 44
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(333, 325)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(90, 16)
        Me.Label18.TabIndex = 45
        Me.Label18.Text = "Template File"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(334, 364)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(121, 16)
        Me.Label19.TabIndex = 46
        Me.Label19.Text = "Local Cache Table"
        '
        'cboLocalCache
        '
        Me.cboLocalCache.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocalCache.Enabled = False
        Me.cboLocalCache.FormattingEnabled = True
        Me.cboLocalCache.Location = New System.Drawing.Point(336, 380)
        Me.cboLocalCache.Name = "cboLocalCache"
        Me.cboLocalCache.Size = New System.Drawing.Size(318, 24)
        Me.cboLocalCache.TabIndex = 47
        '
        'cboCacheStyle
        '
        Me.cboCacheStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCacheStyle.Enabled = False
        Me.cboCacheStyle.FormattingEnabled = True
        Me.cboCacheStyle.Location = New System.Drawing.Point(337, 420)
        Me.cboCacheStyle.Name = "cboCacheStyle"
        Me.cboCacheStyle.Size = New System.Drawing.Size(318, 24)
        Me.cboCacheStyle.TabIndex = 49
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(333, 404)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(79, 16)
        Me.Label20.TabIndex = 48
        Me.Label20.Text = "Cache Style"
        '
        'cboFailoverType
        '
        Me.cboFailoverType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFailoverType.Enabled = False
        Me.cboFailoverType.FormattingEnabled = True
        Me.cboFailoverType.Location = New System.Drawing.Point(337, 460)
        Me.cboFailoverType.Name = "cboFailoverType"
        Me.cboFailoverType.Size = New System.Drawing.Size(318, 24)
        Me.cboFailoverType.TabIndex = 51
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(333, 444)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(133, 16)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Cache Failover Type"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 556)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 23)
        Me.Button1.TabIndex = 52
        Me.Button1.Text = "Backup Database"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DisableTableProcessingCheckBox
        '
        Me.DisableTableProcessingCheckBox.AutoCheck = False
        Me.DisableTableProcessingCheckBox.AutoSize = True
        Me.DisableTableProcessingCheckBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisableTableProcessingCheckBox.Location = New System.Drawing.Point(12, 208)
        Me.DisableTableProcessingCheckBox.Name = "DisableTableProcessingCheckBox"
        Me.DisableTableProcessingCheckBox.Size = New System.Drawing.Size(295, 28)
        Me.DisableTableProcessingCheckBox.TabIndex = 53
        Me.DisableTableProcessingCheckBox.Text = "Disable Processing of Table"
        Me.DisableTableProcessingCheckBox.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(31, 234)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(299, 47)
        Me.Label22.TabIndex = 54
        Me.Label22.Text = "Table Cache Files will not be writen to disk or pushed to database. These records" & _
    " will be permanently lost while this is enabled."
        '
        'AutoLoadCheck
        '
        Me.AutoLoadCheck.AutoSize = True
        Me.AutoLoadCheck.Location = New System.Drawing.Point(503, 171)
        Me.AutoLoadCheck.Name = "AutoLoadCheck"
        Me.AutoLoadCheck.Size = New System.Drawing.Size(18, 17)
        Me.AutoLoadCheck.TabIndex = 55
        Me.AutoLoadCheck.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(524, 171)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(154, 16)
        Me.Label23.TabIndex = 56
        Me.Label23.Text = "Auto Load in Output View"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(12, 486)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(109, 16)
        Me.Label24.TabIndex = 57
        Me.Label24.Text = "Default Day Filter"
        '
        'LoadRangeNumeric
        '
        Me.LoadRangeNumeric.Location = New System.Drawing.Point(12, 502)
        Me.LoadRangeNumeric.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.LoadRangeNumeric.Name = "LoadRangeNumeric"
        Me.LoadRangeNumeric.Size = New System.Drawing.Size(131, 22)
        Me.LoadRangeNumeric.TabIndex = 58
        Me.LoadRangeNumeric.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Maroon
        Me.Button2.Location = New System.Drawing.Point(143, 501)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(17, 22)
        Me.Button2.TabIndex = 59
        Me.Button2.Text = "X"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'UseUTCCB
        '
        Me.UseUTCCB.AutoCheck = False
        Me.UseUTCCB.AutoSize = True
        Me.UseUTCCB.Location = New System.Drawing.Point(589, 26)
        Me.UseUTCCB.Name = "UseUTCCB"
        Me.UseUTCCB.Size = New System.Drawing.Size(85, 20)
        Me.UseUTCCB.TabIndex = 60
        Me.UseUTCCB.Text = "Use UTC"
        Me.UseUTCCB.UseVisualStyleBackColor = True
        '
        'RegisterTableAsOutputEnvironmentToolStripMenuItem
        '
        Me.RegisterTableAsOutputEnvironmentToolStripMenuItem.Name = "RegisterTableAsOutputEnvironmentToolStripMenuItem"
        Me.RegisterTableAsOutputEnvironmentToolStripMenuItem.Size = New System.Drawing.Size(253, 24)
        Me.RegisterTableAsOutputEnvironmentToolStripMenuItem.Text = "Register as Output (ENV)"
        '
        'AdministrationTable
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1302, 586)
        Me.Controls.Add(Me.UseUTCCB)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.LoadRangeNumeric)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.AutoLoadCheck)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.DisableTableProcessingCheckBox)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cboFailoverType)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.cboCacheStyle)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.cboLocalCache)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtTemplateFile)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtDateField)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtModelField)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtSerialField)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtCodeField)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.chkShowInOutput)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cboSchema)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtSchema)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cboCommandType)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtIdentity)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cmdEditField)
        Me.Controls.Add(Me.cmdAddField)
        Me.Controls.Add(Me.cmdDeleteField)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddTable)
        Me.Controls.Add(Me.cmdDeleteTable)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.Controls.Add(Me.txtDisplay)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cboAppendMethod)
        Me.Controls.Add(Me.cboStorageType)
        Me.Controls.Add(Me.txtConnectionString)
        Me.Controls.Add(Me.lvFields)
        Me.Controls.Add(Me.lvTable)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblImport)
        Me.Controls.Add(Me.lblDiscovery)
        Me.Controls.Add(Me.lblTest)
        Me.Controls.Add(Me.lblGenSQL)
        Me.MinimumSize = New System.Drawing.Size(959, 620)
        Me.Name = "AdministrationTable"
        Me.Text = "Table Designer"
        Me.mnuTable.ResumeLayout(False)
        Me.mnuConnectionString.ResumeLayout(False)
        Me.mnuDiscovery.ResumeLayout(False)
        Me.mnuTaglist.ResumeLayout(False)
        Me.mnuField.ResumeLayout(False)
        CType(Me.LoadRangeNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
