Partial Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mnuVariable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddVariable = New System.Windows.Forms.ToolStripMenuItem()
        Me.TypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NormalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TitleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SerialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteVariable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintMapping = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtRevision = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.udDPI = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSampleText = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lvVariables = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pnlBackground = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.udWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.udHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvLayouts = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeparatorToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cmdSetDefaultHeight = New System.Windows.Forms.Button()
        Me.udForcedHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.cboLabelRotation = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtLabelBase = New System.Windows.Forms.TextBox()
        Me.mnuInsertVariable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pnlLabelBack = New System.Windows.Forms.Panel()
        Me.pnlLabelFore = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cForecolor = New System.Windows.Forms.Label()
        Me.cmdLabelFont = New System.Windows.Forms.Button()
        Me.udLabelY = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.udLabelX = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Labels = New System.Windows.Forms.Label()
        Me.lvLabels = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.udUnitSize = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.udBarHeight = New System.Windows.Forms.NumericUpDown()
        Me.lblBarHeight = New System.Windows.Forms.Label()
        Me.cboBarcodeRotation = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.chkCheckDigit = New System.Windows.Forms.CheckBox()
        Me.pnlBarcodeLabelBack = New System.Windows.Forms.Panel()
        Me.pnlBarcodeLabelFore = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtBarcodeLabelText = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cboSymbology = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cboLabelPosition = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtBarcodeBase = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pnlBarcodeBackcolor = New System.Windows.Forms.Panel()
        Me.pnlBarcodeForecolor = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmdBarcodeLabelFont = New System.Windows.Forms.Button()
        Me.udBarcodeY = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.udBarcodeX = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lvBarcodes = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.udBorderWeight = New System.Windows.Forms.NumericUpDown()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.pnlShapeInsideColor = New System.Windows.Forms.Panel()
        Me.pnlShapeBorderColor = New System.Windows.Forms.Panel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.udShapeWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.udShapeHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.cboShapeType = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.udShapeY = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.udShapeX = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.lvShapes = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cboSourceType = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cmdBrowseImage = New System.Windows.Forms.Button()
        Me.chkRatio = New System.Windows.Forms.CheckBox()
        Me.udImageWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.udImageHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtImageSource = New System.Windows.Forms.TextBox()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.cboImageRotation = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.udImageY = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.udImageX = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.lvImages = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.mnuImageObject = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.cmdCloneSelected = New System.Windows.Forms.Button()
        Me.cmdTextUp = New System.Windows.Forms.Button()
        Me.cmdTextDown = New System.Windows.Forms.Button()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdTemplates = New System.Windows.Forms.Button()
        Me.pnlPreview = New SeldaVex.BeltadorPanel()
        Me.doLayout = New SeldaVex.DisplayObject()
        Me.mnuVariable.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.udDPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuEdit.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.udForcedHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuInsertVariable.SuspendLayout()
        CType(Me.udLabelY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udLabelX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.udUnitSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udBarHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udBarcodeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udBarcodeX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.udBorderWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udShapeWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udShapeHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udShapeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udShapeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udImageWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udImageHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udImageY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udImageX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuVariable
        '
        Me.mnuVariable.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuVariable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddVariable, Me.TypeToolStripMenuItem, Me.mnuDeleteVariable, Me.mnuPrintMapping})
        Me.mnuVariable.Name = "mnuVariable"
        Me.mnuVariable.Size = New System.Drawing.Size(211, 92)
        '
        'mnuAddVariable
        '
        Me.mnuAddVariable.Name = "mnuAddVariable"
        Me.mnuAddVariable.Size = New System.Drawing.Size(210, 22)
        Me.mnuAddVariable.Text = "Add"
        '
        'TypeToolStripMenuItem
        '
        Me.TypeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem, Me.DateToolStripMenuItem, Me.TitleToolStripMenuItem, Me.SerialToolStripMenuItem, Me.ModelToolStripMenuItem})
        Me.TypeToolStripMenuItem.Name = "TypeToolStripMenuItem"
        Me.TypeToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.TypeToolStripMenuItem.Text = "Type"
        '
        'NormalToolStripMenuItem
        '
        Me.NormalToolStripMenuItem.Name = "NormalToolStripMenuItem"
        Me.NormalToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.NormalToolStripMenuItem.Text = "Normal"
        '
        'DateToolStripMenuItem
        '
        Me.DateToolStripMenuItem.Name = "DateToolStripMenuItem"
        Me.DateToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.DateToolStripMenuItem.Text = "Date"
        '
        'TitleToolStripMenuItem
        '
        Me.TitleToolStripMenuItem.Name = "TitleToolStripMenuItem"
        Me.TitleToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.TitleToolStripMenuItem.Text = "Title"
        '
        'SerialToolStripMenuItem
        '
        Me.SerialToolStripMenuItem.Name = "SerialToolStripMenuItem"
        Me.SerialToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.SerialToolStripMenuItem.Text = "Serial"
        '
        'ModelToolStripMenuItem
        '
        Me.ModelToolStripMenuItem.Name = "ModelToolStripMenuItem"
        Me.ModelToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ModelToolStripMenuItem.Text = "Model"
        '
        'mnuDeleteVariable
        '
        Me.mnuDeleteVariable.Name = "mnuDeleteVariable"
        Me.mnuDeleteVariable.Size = New System.Drawing.Size(210, 22)
        Me.mnuDeleteVariable.Text = "Delete"
        '
        'mnuPrintMapping
        '
        Me.mnuPrintMapping.Name = "mnuPrintMapping"
        Me.mnuPrintMapping.Size = New System.Drawing.Size(210, 22)
        Me.mnuPrintMapping.Text = "Load From Print Mapping"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(356, 567)
        Me.TabControl1.TabIndex = 85
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtRevision)
        Me.TabPage1.Controls.Add(Me.Label46)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.TabPage1.Controls.Add(Me.udDPI)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtSampleText)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.lvVariables)
        Me.TabPage1.Controls.Add(Me.pnlBackground)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.udWidth)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.udHeight)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.lvLayouts)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(348, 541)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Layouts and Variables"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtRevision
        '
        Me.txtRevision.Location = New System.Drawing.Point(176, 223)
        Me.txtRevision.MaxLength = 50
        Me.txtRevision.Name = "txtRevision"
        Me.txtRevision.Size = New System.Drawing.Size(62, 20)
        Me.txtRevision.TabIndex = 99
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(171, 204)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(48, 13)
        Me.Label46.TabIndex = 98
        Me.Label46.Text = "Revision"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(115, 206)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(25, 13)
        Me.Label44.TabIndex = 97
        Me.Label44.Text = "DPI"
        '
        'udDPI
        '
        Me.udDPI.Enabled = False
        Me.udDPI.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.udDPI.Location = New System.Drawing.Point(118, 222)
        Me.udDPI.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udDPI.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.udDPI.Name = "udDPI"
        Me.udDPI.Size = New System.Drawing.Size(50, 20)
        Me.udDPI.TabIndex = 96
        Me.udDPI.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 499)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 13)
        Me.Label6.TabIndex = 95
        Me.Label6.Text = "Sample Text"
        '
        'txtSampleText
        '
        Me.txtSampleText.Enabled = False
        Me.txtSampleText.Location = New System.Drawing.Point(8, 515)
        Me.txtSampleText.Name = "txtSampleText"
        Me.txtSampleText.Size = New System.Drawing.Size(330, 20)
        Me.txtSampleText.TabIndex = 94
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 460)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 93
        Me.Label5.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(8, 476)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(330, 20)
        Me.txtName.TabIndex = 92
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 243)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 91
        Me.Label4.Text = "Variables"
        '
        'lvVariables
        '
        Me.lvVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader7})
        Me.lvVariables.ContextMenuStrip = Me.mnuVariable
        Me.lvVariables.Enabled = False
        Me.lvVariables.FullRowSelect = True
        Me.lvVariables.HideSelection = False
        Me.lvVariables.Location = New System.Drawing.Point(8, 259)
        Me.lvVariables.Name = "lvVariables"
        Me.lvVariables.Size = New System.Drawing.Size(330, 198)
        Me.lvVariables.TabIndex = 90
        Me.lvVariables.UseCompatibleStateImageBehavior = False
        Me.lvVariables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 222
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Type"
        Me.ColumnHeader7.Width = 102
        '
        'pnlBackground
        '
        Me.pnlBackground.Enabled = False
        Me.pnlBackground.Location = New System.Drawing.Point(246, 222)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Size = New System.Drawing.Size(66, 21)
        Me.pnlBackground.TabIndex = 89
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(243, 205)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 88
        Me.Label3.Text = "Background"
        '
        'udWidth
        '
        Me.udWidth.DecimalPlaces = 3
        Me.udWidth.Enabled = False
        Me.udWidth.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udWidth.Location = New System.Drawing.Point(63, 222)
        Me.udWidth.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.udWidth.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.udWidth.Name = "udWidth"
        Me.udWidth.Size = New System.Drawing.Size(49, 20)
        Me.udWidth.TabIndex = 87
        Me.udWidth.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(60, 205)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 86
        Me.Label2.Text = "Width"
        '
        'udHeight
        '
        Me.udHeight.DecimalPlaces = 3
        Me.udHeight.Enabled = False
        Me.udHeight.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udHeight.Location = New System.Drawing.Point(8, 222)
        Me.udHeight.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.udHeight.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.udHeight.Name = "udHeight"
        Me.udHeight.Size = New System.Drawing.Size(50, 20)
        Me.udHeight.TabIndex = 85
        Me.udHeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 204)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 84
        Me.Label1.Text = "Height"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 83
        Me.Label7.Text = "Layouts"
        '
        'lvLayouts
        '
        Me.lvLayouts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvLayouts.ContextMenuStrip = Me.mnuEdit
        Me.lvLayouts.FullRowSelect = True
        Me.lvLayouts.HideSelection = False
        Me.lvLayouts.LabelEdit = True
        Me.lvLayouts.Location = New System.Drawing.Point(8, 19)
        Me.lvLayouts.Name = "lvLayouts"
        Me.lvLayouts.Size = New System.Drawing.Size(330, 182)
        Me.lvLayouts.TabIndex = 82
        Me.lvLayouts.UseCompatibleStateImageBehavior = False
        Me.lvLayouts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 314
        '
        'mnuEdit
        '
        Me.mnuEdit.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddItem, Me.mnuCopyLayout, Me.SeparatorToolStripMenuItem, Me.mnuDeleteItem})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(108, 76)
        '
        'mnuAddItem
        '
        Me.mnuAddItem.Name = "mnuAddItem"
        Me.mnuAddItem.Size = New System.Drawing.Size(107, 22)
        Me.mnuAddItem.Text = "Add"
        '
        'mnuCopyLayout
        '
        Me.mnuCopyLayout.Name = "mnuCopyLayout"
        Me.mnuCopyLayout.Size = New System.Drawing.Size(107, 22)
        Me.mnuCopyLayout.Text = "Copy"
        '
        'SeparatorToolStripMenuItem
        '
        Me.SeparatorToolStripMenuItem.Name = "SeparatorToolStripMenuItem"
        Me.SeparatorToolStripMenuItem.Size = New System.Drawing.Size(104, 6)
        '
        'mnuDeleteItem
        '
        Me.mnuDeleteItem.Name = "mnuDeleteItem"
        Me.mnuDeleteItem.Size = New System.Drawing.Size(107, 22)
        Me.mnuDeleteItem.Text = "Delete"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdSetDefaultHeight)
        Me.TabPage2.Controls.Add(Me.udForcedHeight)
        Me.TabPage2.Controls.Add(Me.Label45)
        Me.TabPage2.Controls.Add(Me.cboLabelRotation)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.txtLabelBase)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.pnlLabelBack)
        Me.TabPage2.Controls.Add(Me.pnlLabelFore)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.cForecolor)
        Me.TabPage2.Controls.Add(Me.cmdLabelFont)
        Me.TabPage2.Controls.Add(Me.udLabelY)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.udLabelX)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Labels)
        Me.TabPage2.Controls.Add(Me.lvLabels)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(348, 541)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Labels"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdSetDefaultHeight
        '
        Me.cmdSetDefaultHeight.Location = New System.Drawing.Point(120, 366)
        Me.cmdSetDefaultHeight.Name = "cmdSetDefaultHeight"
        Me.cmdSetDefaultHeight.Size = New System.Drawing.Size(75, 23)
        Me.cmdSetDefaultHeight.TabIndex = 118
        Me.cmdSetDefaultHeight.Text = "Default"
        Me.cmdSetDefaultHeight.UseVisualStyleBackColor = True
        '
        'udForcedHeight
        '
        Me.udForcedHeight.Enabled = False
        Me.udForcedHeight.Location = New System.Drawing.Point(9, 367)
        Me.udForcedHeight.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udForcedHeight.Name = "udForcedHeight"
        Me.udForcedHeight.Size = New System.Drawing.Size(104, 20)
        Me.udForcedHeight.TabIndex = 117
        Me.udForcedHeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 351)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(74, 13)
        Me.Label45.TabIndex = 116
        Me.Label45.Text = "Forced Height"
        '
        'cboLabelRotation
        '
        Me.cboLabelRotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLabelRotation.Enabled = False
        Me.cboLabelRotation.FormattingEnabled = True
        Me.cboLabelRotation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboLabelRotation.Location = New System.Drawing.Point(234, 327)
        Me.cboLabelRotation.Name = "cboLabelRotation"
        Me.cboLabelRotation.Size = New System.Drawing.Size(104, 21)
        Me.cboLabelRotation.TabIndex = 115
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(231, 311)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(47, 13)
        Me.Label21.TabIndex = 100
        Me.Label21.Text = "Rotation"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(235, 262)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(28, 13)
        Me.Label12.TabIndex = 99
        Me.Label12.Text = "Font"
        '
        'txtLabelBase
        '
        Me.txtLabelBase.ContextMenuStrip = Me.mnuInsertVariable
        Me.txtLabelBase.Enabled = False
        Me.txtLabelBase.Location = New System.Drawing.Point(9, 404)
        Me.txtLabelBase.Multiline = True
        Me.txtLabelBase.Name = "txtLabelBase"
        Me.txtLabelBase.Size = New System.Drawing.Size(329, 131)
        Me.txtLabelBase.TabIndex = 98
        '
        'mnuInsertVariable
        '
        Me.mnuInsertVariable.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuInsertVariable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertToolStripMenuItem})
        Me.mnuInsertVariable.Name = "mnuInsertVariable"
        Me.mnuInsertVariable.Size = New System.Drawing.Size(104, 26)
        '
        'InsertToolStripMenuItem
        '
        Me.InsertToolStripMenuItem.Name = "InsertToolStripMenuItem"
        Me.InsertToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.InsertToolStripMenuItem.Text = "Insert"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 388)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(55, 13)
        Me.Label11.TabIndex = 97
        Me.Label11.Text = "Base Text"
        '
        'pnlLabelBack
        '
        Me.pnlLabelBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLabelBack.Location = New System.Drawing.Point(120, 327)
        Me.pnlLabelBack.Name = "pnlLabelBack"
        Me.pnlLabelBack.Size = New System.Drawing.Size(101, 21)
        Me.pnlLabelBack.TabIndex = 96
        '
        'pnlLabelFore
        '
        Me.pnlLabelFore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLabelFore.Location = New System.Drawing.Point(9, 327)
        Me.pnlLabelFore.Name = "pnlLabelFore"
        Me.pnlLabelFore.Size = New System.Drawing.Size(105, 21)
        Me.pnlLabelFore.TabIndex = 95
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(117, 311)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 13)
        Me.Label10.TabIndex = 94
        Me.Label10.Text = "Backcolor"
        '
        'cForecolor
        '
        Me.cForecolor.AutoSize = True
        Me.cForecolor.Location = New System.Drawing.Point(6, 310)
        Me.cForecolor.Name = "cForecolor"
        Me.cForecolor.Size = New System.Drawing.Size(51, 13)
        Me.cForecolor.TabIndex = 93
        Me.cForecolor.Text = "Forecolor"
        '
        'cmdLabelFont
        '
        Me.cmdLabelFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLabelFont.Enabled = False
        Me.cmdLabelFont.Location = New System.Drawing.Point(234, 277)
        Me.cmdLabelFont.Name = "cmdLabelFont"
        Me.cmdLabelFont.Size = New System.Drawing.Size(105, 23)
        Me.cmdLabelFont.TabIndex = 92
        Me.cmdLabelFont.Text = "FONT"
        Me.cmdLabelFont.UseVisualStyleBackColor = True
        '
        'udLabelY
        '
        Me.udLabelY.Enabled = False
        Me.udLabelY.Location = New System.Drawing.Point(120, 278)
        Me.udLabelY.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udLabelY.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.udLabelY.Name = "udLabelY"
        Me.udLabelY.Size = New System.Drawing.Size(105, 20)
        Me.udLabelY.TabIndex = 91
        Me.udLabelY.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(117, 262)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.TabIndex = 90
        Me.Label8.Text = "Y-Position"
        '
        'udLabelX
        '
        Me.udLabelX.Enabled = False
        Me.udLabelX.Location = New System.Drawing.Point(10, 277)
        Me.udLabelX.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udLabelX.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.udLabelX.Name = "udLabelX"
        Me.udLabelX.Size = New System.Drawing.Size(104, 20)
        Me.udLabelX.TabIndex = 89
        Me.udLabelX.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 261)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 13)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "X-Position"
        '
        'Labels
        '
        Me.Labels.AutoSize = True
        Me.Labels.Location = New System.Drawing.Point(6, 3)
        Me.Labels.Name = "Labels"
        Me.Labels.Size = New System.Drawing.Size(38, 13)
        Me.Labels.TabIndex = 85
        Me.Labels.Text = "Labels"
        '
        'lvLabels
        '
        Me.lvLabels.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvLabels.ContextMenuStrip = Me.mnuEdit
        Me.lvLabels.FullRowSelect = True
        Me.lvLabels.HideSelection = False
        Me.lvLabels.Location = New System.Drawing.Point(8, 19)
        Me.lvLabels.Name = "lvLabels"
        Me.lvLabels.Size = New System.Drawing.Size(330, 239)
        Me.lvLabels.TabIndex = 84
        Me.lvLabels.UseCompatibleStateImageBehavior = False
        Me.lvLabels.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 326
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.udUnitSize)
        Me.TabPage3.Controls.Add(Me.Label27)
        Me.TabPage3.Controls.Add(Me.udBarHeight)
        Me.TabPage3.Controls.Add(Me.lblBarHeight)
        Me.TabPage3.Controls.Add(Me.cboBarcodeRotation)
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.chkCheckDigit)
        Me.TabPage3.Controls.Add(Me.pnlBarcodeLabelBack)
        Me.TabPage3.Controls.Add(Me.pnlBarcodeLabelFore)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.Label25)
        Me.TabPage3.Controls.Add(Me.txtBarcodeLabelText)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.Label22)
        Me.TabPage3.Controls.Add(Me.cboSymbology)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.cboLabelPosition)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.txtBarcodeBase)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.pnlBarcodeBackcolor)
        Me.TabPage3.Controls.Add(Me.pnlBarcodeForecolor)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.cmdBarcodeLabelFont)
        Me.TabPage3.Controls.Add(Me.udBarcodeY)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.udBarcodeX)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.lvBarcodes)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(348, 541)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Barcodes"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'udUnitSize
        '
        Me.udUnitSize.Enabled = False
        Me.udUnitSize.Location = New System.Drawing.Point(233, 257)
        Me.udUnitSize.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udUnitSize.Minimum = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.udUnitSize.Name = "udUnitSize"
        Me.udUnitSize.Size = New System.Drawing.Size(105, 20)
        Me.udUnitSize.TabIndex = 130
        Me.udUnitSize.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(228, 242)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(87, 13)
        Me.Label27.TabIndex = 129
        Me.Label27.Text = "Special Unit Size"
        '
        'udBarHeight
        '
        Me.udBarHeight.Enabled = False
        Me.udBarHeight.Location = New System.Drawing.Point(121, 257)
        Me.udBarHeight.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udBarHeight.Minimum = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.udBarHeight.Name = "udBarHeight"
        Me.udBarHeight.Size = New System.Drawing.Size(104, 20)
        Me.udBarHeight.TabIndex = 128
        Me.udBarHeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblBarHeight
        '
        Me.lblBarHeight.AutoSize = True
        Me.lblBarHeight.Location = New System.Drawing.Point(118, 241)
        Me.lblBarHeight.Name = "lblBarHeight"
        Me.lblBarHeight.Size = New System.Drawing.Size(57, 13)
        Me.lblBarHeight.TabIndex = 127
        Me.lblBarHeight.Text = "Bar Height"
        '
        'cboBarcodeRotation
        '
        Me.cboBarcodeRotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBarcodeRotation.Enabled = False
        Me.cboBarcodeRotation.FormattingEnabled = True
        Me.cboBarcodeRotation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboBarcodeRotation.Location = New System.Drawing.Point(8, 257)
        Me.cboBarcodeRotation.Name = "cboBarcodeRotation"
        Me.cboBarcodeRotation.Size = New System.Drawing.Size(104, 21)
        Me.cboBarcodeRotation.TabIndex = 126
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(5, 241)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(47, 13)
        Me.Label26.TabIndex = 125
        Me.Label26.Text = "Rotation"
        '
        'chkCheckDigit
        '
        Me.chkCheckDigit.AutoSize = True
        Me.chkCheckDigit.Enabled = False
        Me.chkCheckDigit.Location = New System.Drawing.Point(66, 335)
        Me.chkCheckDigit.Name = "chkCheckDigit"
        Me.chkCheckDigit.Size = New System.Drawing.Size(125, 17)
        Me.chkCheckDigit.TabIndex = 124
        Me.chkCheckDigit.Text = "(Include Check Digit)"
        Me.chkCheckDigit.UseVisualStyleBackColor = True
        '
        'pnlBarcodeLabelBack
        '
        Me.pnlBarcodeLabelBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBarcodeLabelBack.Enabled = False
        Me.pnlBarcodeLabelBack.Location = New System.Drawing.Point(176, 422)
        Me.pnlBarcodeLabelBack.Name = "pnlBarcodeLabelBack"
        Me.pnlBarcodeLabelBack.Size = New System.Drawing.Size(161, 26)
        Me.pnlBarcodeLabelBack.TabIndex = 123
        '
        'pnlBarcodeLabelFore
        '
        Me.pnlBarcodeLabelFore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBarcodeLabelFore.Enabled = False
        Me.pnlBarcodeLabelFore.Location = New System.Drawing.Point(9, 422)
        Me.pnlBarcodeLabelFore.Name = "pnlBarcodeLabelFore"
        Me.pnlBarcodeLabelFore.Size = New System.Drawing.Size(161, 26)
        Me.pnlBarcodeLabelFore.TabIndex = 122
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(178, 406)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(84, 13)
        Me.Label24.TabIndex = 121
        Me.Label24.Text = "Label Backcolor"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 405)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 13)
        Me.Label25.TabIndex = 120
        Me.Label25.Text = "Label Forecolor"
        '
        'txtBarcodeLabelText
        '
        Me.txtBarcodeLabelText.ContextMenuStrip = Me.mnuInsertVariable
        Me.txtBarcodeLabelText.Enabled = False
        Me.txtBarcodeLabelText.Location = New System.Drawing.Point(9, 468)
        Me.txtBarcodeLabelText.Multiline = True
        Me.txtBarcodeLabelText.Name = "txtBarcodeLabelText"
        Me.txtBarcodeLabelText.Size = New System.Drawing.Size(329, 67)
        Me.txtBarcodeLabelText.TabIndex = 119
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(5, 451)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(57, 13)
        Me.Label23.TabIndex = 118
        Me.Label23.Text = "Label Text"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 201)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 13)
        Me.Label22.TabIndex = 117
        Me.Label22.Text = "Symbology"
        '
        'cboSymbology
        '
        Me.cboSymbology.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSymbology.Enabled = False
        Me.cboSymbology.FormattingEnabled = True
        Me.cboSymbology.Location = New System.Drawing.Point(8, 217)
        Me.cboSymbology.Name = "cboSymbology"
        Me.cboSymbology.Size = New System.Drawing.Size(330, 21)
        Me.cboSymbology.TabIndex = 116
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 161)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(77, 13)
        Me.Label20.TabIndex = 115
        Me.Label20.Text = "Label Location"
        '
        'cboLabelPosition
        '
        Me.cboLabelPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLabelPosition.Enabled = False
        Me.cboLabelPosition.FormattingEnabled = True
        Me.cboLabelPosition.Location = New System.Drawing.Point(8, 177)
        Me.cboLabelPosition.Name = "cboLabelPosition"
        Me.cboLabelPosition.Size = New System.Drawing.Size(330, 21)
        Me.cboLabelPosition.TabIndex = 114
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(234, 123)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 13)
        Me.Label13.TabIndex = 113
        Me.Label13.Text = "Label Font"
        '
        'txtBarcodeBase
        '
        Me.txtBarcodeBase.ContextMenuStrip = Me.mnuInsertVariable
        Me.txtBarcodeBase.Enabled = False
        Me.txtBarcodeBase.Location = New System.Drawing.Point(9, 353)
        Me.txtBarcodeBase.Multiline = True
        Me.txtBarcodeBase.Name = "txtBarcodeBase"
        Me.txtBarcodeBase.Size = New System.Drawing.Size(329, 48)
        Me.txtBarcodeBase.TabIndex = 112
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 336)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(55, 13)
        Me.Label14.TabIndex = 111
        Me.Label14.Text = "Base Text"
        '
        'pnlBarcodeBackcolor
        '
        Me.pnlBarcodeBackcolor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBarcodeBackcolor.Enabled = False
        Me.pnlBarcodeBackcolor.Location = New System.Drawing.Point(177, 307)
        Me.pnlBarcodeBackcolor.Name = "pnlBarcodeBackcolor"
        Me.pnlBarcodeBackcolor.Size = New System.Drawing.Size(161, 26)
        Me.pnlBarcodeBackcolor.TabIndex = 110
        '
        'pnlBarcodeForecolor
        '
        Me.pnlBarcodeForecolor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBarcodeForecolor.Enabled = False
        Me.pnlBarcodeForecolor.Location = New System.Drawing.Point(9, 307)
        Me.pnlBarcodeForecolor.Name = "pnlBarcodeForecolor"
        Me.pnlBarcodeForecolor.Size = New System.Drawing.Size(161, 26)
        Me.pnlBarcodeForecolor.TabIndex = 109
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(178, 291)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 13)
        Me.Label15.TabIndex = 108
        Me.Label15.Text = "Barcode Backcolor"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 290)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(94, 13)
        Me.Label16.TabIndex = 107
        Me.Label16.Text = "Barcode Forecolor"
        '
        'cmdBarcodeLabelFont
        '
        Me.cmdBarcodeLabelFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBarcodeLabelFont.Enabled = False
        Me.cmdBarcodeLabelFont.Location = New System.Drawing.Point(233, 138)
        Me.cmdBarcodeLabelFont.Name = "cmdBarcodeLabelFont"
        Me.cmdBarcodeLabelFont.Size = New System.Drawing.Size(105, 23)
        Me.cmdBarcodeLabelFont.TabIndex = 106
        Me.cmdBarcodeLabelFont.Text = "FONT"
        Me.cmdBarcodeLabelFont.UseVisualStyleBackColor = True
        '
        'udBarcodeY
        '
        Me.udBarcodeY.Enabled = False
        Me.udBarcodeY.Location = New System.Drawing.Point(119, 138)
        Me.udBarcodeY.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udBarcodeY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udBarcodeY.Name = "udBarcodeY"
        Me.udBarcodeY.Size = New System.Drawing.Size(105, 20)
        Me.udBarcodeY.TabIndex = 105
        Me.udBarcodeY.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(116, 123)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(54, 13)
        Me.Label17.TabIndex = 104
        Me.Label17.Text = "Y-Position"
        '
        'udBarcodeX
        '
        Me.udBarcodeX.Enabled = False
        Me.udBarcodeX.Location = New System.Drawing.Point(9, 138)
        Me.udBarcodeX.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udBarcodeX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udBarcodeX.Name = "udBarcodeX"
        Me.udBarcodeX.Size = New System.Drawing.Size(104, 20)
        Me.udBarcodeX.TabIndex = 103
        Me.udBarcodeX.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 122)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 13)
        Me.Label18.TabIndex = 102
        Me.Label18.Text = "X-Position"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 3)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 13)
        Me.Label19.TabIndex = 101
        Me.Label19.Text = "Barcodes"
        '
        'lvBarcodes
        '
        Me.lvBarcodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvBarcodes.ContextMenuStrip = Me.mnuEdit
        Me.lvBarcodes.Enabled = False
        Me.lvBarcodes.FullRowSelect = True
        Me.lvBarcodes.HideSelection = False
        Me.lvBarcodes.Location = New System.Drawing.Point(8, 19)
        Me.lvBarcodes.Name = "lvBarcodes"
        Me.lvBarcodes.Size = New System.Drawing.Size(330, 100)
        Me.lvBarcodes.TabIndex = 100
        Me.lvBarcodes.UseCompatibleStateImageBehavior = False
        Me.lvBarcodes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 314
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.udBorderWeight)
        Me.TabPage4.Controls.Add(Me.Label43)
        Me.TabPage4.Controls.Add(Me.pnlShapeInsideColor)
        Me.TabPage4.Controls.Add(Me.pnlShapeBorderColor)
        Me.TabPage4.Controls.Add(Me.Label41)
        Me.TabPage4.Controls.Add(Me.Label42)
        Me.TabPage4.Controls.Add(Me.udShapeWidth)
        Me.TabPage4.Controls.Add(Me.Label32)
        Me.TabPage4.Controls.Add(Me.udShapeHeight)
        Me.TabPage4.Controls.Add(Me.Label36)
        Me.TabPage4.Controls.Add(Me.cboShapeType)
        Me.TabPage4.Controls.Add(Me.Label37)
        Me.TabPage4.Controls.Add(Me.udShapeY)
        Me.TabPage4.Controls.Add(Me.Label38)
        Me.TabPage4.Controls.Add(Me.udShapeX)
        Me.TabPage4.Controls.Add(Me.Label39)
        Me.TabPage4.Controls.Add(Me.Label40)
        Me.TabPage4.Controls.Add(Me.lvShapes)
        Me.TabPage4.Controls.Add(Me.cboSourceType)
        Me.TabPage4.Controls.Add(Me.Label35)
        Me.TabPage4.Controls.Add(Me.cmdBrowseImage)
        Me.TabPage4.Controls.Add(Me.chkRatio)
        Me.TabPage4.Controls.Add(Me.udImageWidth)
        Me.TabPage4.Controls.Add(Me.Label33)
        Me.TabPage4.Controls.Add(Me.udImageHeight)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.txtImageSource)
        Me.TabPage4.Controls.Add(Me.lblSource)
        Me.TabPage4.Controls.Add(Me.cboImageRotation)
        Me.TabPage4.Controls.Add(Me.Label29)
        Me.TabPage4.Controls.Add(Me.udImageY)
        Me.TabPage4.Controls.Add(Me.Label30)
        Me.TabPage4.Controls.Add(Me.udImageX)
        Me.TabPage4.Controls.Add(Me.Label31)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.lvImages)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(348, 541)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Images and Shapes"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'udBorderWeight
        '
        Me.udBorderWeight.Enabled = False
        Me.udBorderWeight.Location = New System.Drawing.Point(261, 515)
        Me.udBorderWeight.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udBorderWeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udBorderWeight.Name = "udBorderWeight"
        Me.udBorderWeight.Size = New System.Drawing.Size(76, 20)
        Me.udBorderWeight.TabIndex = 157
        Me.udBorderWeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(258, 499)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(75, 13)
        Me.Label43.TabIndex = 156
        Me.Label43.Text = "Border Weight"
        '
        'pnlShapeInsideColor
        '
        Me.pnlShapeInsideColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlShapeInsideColor.Enabled = False
        Me.pnlShapeInsideColor.Location = New System.Drawing.Point(189, 514)
        Me.pnlShapeInsideColor.Name = "pnlShapeInsideColor"
        Me.pnlShapeInsideColor.Size = New System.Drawing.Size(63, 22)
        Me.pnlShapeInsideColor.TabIndex = 155
        '
        'pnlShapeBorderColor
        '
        Me.pnlShapeBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlShapeBorderColor.Enabled = False
        Me.pnlShapeBorderColor.Location = New System.Drawing.Point(119, 514)
        Me.pnlShapeBorderColor.Name = "pnlShapeBorderColor"
        Me.pnlShapeBorderColor.Size = New System.Drawing.Size(63, 22)
        Me.pnlShapeBorderColor.TabIndex = 154
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(187, 498)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(35, 13)
        Me.Label41.TabIndex = 153
        Me.Label41.Text = "Inside"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(116, 498)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(38, 13)
        Me.Label42.TabIndex = 152
        Me.Label42.Text = "Border"
        '
        'udShapeWidth
        '
        Me.udShapeWidth.Enabled = False
        Me.udShapeWidth.Location = New System.Drawing.Point(261, 476)
        Me.udShapeWidth.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udShapeWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udShapeWidth.Name = "udShapeWidth"
        Me.udShapeWidth.Size = New System.Drawing.Size(76, 20)
        Me.udShapeWidth.TabIndex = 151
        Me.udShapeWidth.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(258, 460)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(35, 13)
        Me.Label32.TabIndex = 150
        Me.Label32.Text = "Width"
        '
        'udShapeHeight
        '
        Me.udShapeHeight.Enabled = False
        Me.udShapeHeight.Location = New System.Drawing.Point(176, 476)
        Me.udShapeHeight.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udShapeHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udShapeHeight.Name = "udShapeHeight"
        Me.udShapeHeight.Size = New System.Drawing.Size(76, 20)
        Me.udShapeHeight.TabIndex = 149
        Me.udShapeHeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(170, 460)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(38, 13)
        Me.Label36.TabIndex = 148
        Me.Label36.Text = "Height"
        '
        'cboShapeType
        '
        Me.cboShapeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShapeType.Enabled = False
        Me.cboShapeType.FormattingEnabled = True
        Me.cboShapeType.Items.AddRange(New Object() {"Ellipse", "Rectangle"})
        Me.cboShapeType.Location = New System.Drawing.Point(9, 514)
        Me.cboShapeType.Name = "cboShapeType"
        Me.cboShapeType.Size = New System.Drawing.Size(104, 21)
        Me.cboShapeType.TabIndex = 147
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 498)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 13)
        Me.Label37.TabIndex = 146
        Me.Label37.Text = "Shape"
        '
        'udShapeY
        '
        Me.udShapeY.Enabled = False
        Me.udShapeY.Location = New System.Drawing.Point(92, 476)
        Me.udShapeY.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udShapeY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udShapeY.Name = "udShapeY"
        Me.udShapeY.Size = New System.Drawing.Size(76, 20)
        Me.udShapeY.TabIndex = 145
        Me.udShapeY.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(88, 460)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(54, 13)
        Me.Label38.TabIndex = 144
        Me.Label38.Text = "Y-Position"
        '
        'udShapeX
        '
        Me.udShapeX.Enabled = False
        Me.udShapeX.Location = New System.Drawing.Point(9, 476)
        Me.udShapeX.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udShapeX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udShapeX.Name = "udShapeX"
        Me.udShapeX.Size = New System.Drawing.Size(76, 20)
        Me.udShapeX.TabIndex = 143
        Me.udShapeX.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 460)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(54, 13)
        Me.Label39.TabIndex = 142
        Me.Label39.Text = "X-Position"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(6, 341)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(43, 13)
        Me.Label40.TabIndex = 141
        Me.Label40.Text = "Shapes"
        '
        'lvShapes
        '
        Me.lvShapes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.lvShapes.ContextMenuStrip = Me.mnuEdit
        Me.lvShapes.Enabled = False
        Me.lvShapes.FullRowSelect = True
        Me.lvShapes.HideSelection = False
        Me.lvShapes.Location = New System.Drawing.Point(8, 357)
        Me.lvShapes.Name = "lvShapes"
        Me.lvShapes.Size = New System.Drawing.Size(330, 100)
        Me.lvShapes.TabIndex = 140
        Me.lvShapes.UseCompatibleStateImageBehavior = False
        Me.lvShapes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Name"
        Me.ColumnHeader6.Width = 314
        '
        'cboSourceType
        '
        Me.cboSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceType.Enabled = False
        Me.cboSourceType.FormattingEnabled = True
        Me.cboSourceType.Location = New System.Drawing.Point(8, 217)
        Me.cboSourceType.Name = "cboSourceType"
        Me.cboSourceType.Size = New System.Drawing.Size(105, 21)
        Me.cboSourceType.TabIndex = 134
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 200)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(68, 13)
        Me.Label35.TabIndex = 130
        Me.Label35.Text = "Source Type"
        '
        'cmdBrowseImage
        '
        Me.cmdBrowseImage.Location = New System.Drawing.Point(119, 215)
        Me.cmdBrowseImage.Name = "cmdBrowseImage"
        Me.cmdBrowseImage.Size = New System.Drawing.Size(56, 23)
        Me.cmdBrowseImage.TabIndex = 129
        Me.cmdBrowseImage.Text = "Browse..."
        Me.cmdBrowseImage.UseVisualStyleBackColor = True
        '
        'chkRatio
        '
        Me.chkRatio.Checked = True
        Me.chkRatio.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRatio.Location = New System.Drawing.Point(230, 170)
        Me.chkRatio.Name = "chkRatio"
        Me.chkRatio.Size = New System.Drawing.Size(104, 34)
        Me.chkRatio.TabIndex = 128
        Me.chkRatio.Text = "Maintain Aspect Ratio"
        Me.chkRatio.UseVisualStyleBackColor = True
        '
        'udImageWidth
        '
        Me.udImageWidth.Enabled = False
        Me.udImageWidth.Location = New System.Drawing.Point(119, 178)
        Me.udImageWidth.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udImageWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udImageWidth.Name = "udImageWidth"
        Me.udImageWidth.Size = New System.Drawing.Size(105, 20)
        Me.udImageWidth.TabIndex = 127
        Me.udImageWidth.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(116, 162)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(35, 13)
        Me.Label33.TabIndex = 126
        Me.Label33.Text = "Width"
        '
        'udImageHeight
        '
        Me.udImageHeight.Enabled = False
        Me.udImageHeight.Location = New System.Drawing.Point(9, 177)
        Me.udImageHeight.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udImageHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udImageHeight.Name = "udImageHeight"
        Me.udImageHeight.Size = New System.Drawing.Size(104, 20)
        Me.udImageHeight.TabIndex = 125
        Me.udImageHeight.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(6, 161)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(38, 13)
        Me.Label34.TabIndex = 124
        Me.Label34.Text = "Height"
        '
        'txtImageSource
        '
        Me.txtImageSource.ContextMenuStrip = Me.mnuInsertVariable
        Me.txtImageSource.Enabled = False
        Me.txtImageSource.Location = New System.Drawing.Point(9, 264)
        Me.txtImageSource.Multiline = True
        Me.txtImageSource.Name = "txtImageSource"
        Me.txtImageSource.Size = New System.Drawing.Size(329, 55)
        Me.txtImageSource.TabIndex = 123
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.ForeColor = System.Drawing.Color.Blue
        Me.lblSource.Location = New System.Drawing.Point(6, 248)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(141, 13)
        Me.lblSource.TabIndex = 122
        Me.lblSource.Text = "Source ( Click to Apply)"
        '
        'cboImageRotation
        '
        Me.cboImageRotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImageRotation.Enabled = False
        Me.cboImageRotation.FormattingEnabled = True
        Me.cboImageRotation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboImageRotation.Location = New System.Drawing.Point(233, 139)
        Me.cboImageRotation.Name = "cboImageRotation"
        Me.cboImageRotation.Size = New System.Drawing.Size(104, 21)
        Me.cboImageRotation.TabIndex = 121
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(230, 123)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(47, 13)
        Me.Label29.TabIndex = 120
        Me.Label29.Text = "Rotation"
        '
        'udImageY
        '
        Me.udImageY.Enabled = False
        Me.udImageY.Location = New System.Drawing.Point(119, 139)
        Me.udImageY.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udImageY.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udImageY.Name = "udImageY"
        Me.udImageY.Size = New System.Drawing.Size(105, 20)
        Me.udImageY.TabIndex = 119
        Me.udImageY.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(116, 123)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(54, 13)
        Me.Label30.TabIndex = 118
        Me.Label30.Text = "Y-Position"
        '
        'udImageX
        '
        Me.udImageX.Enabled = False
        Me.udImageX.Location = New System.Drawing.Point(9, 138)
        Me.udImageX.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.udImageX.Minimum = New Decimal(New Integer() {500, 0, 0, -2147483648})
        Me.udImageX.Name = "udImageX"
        Me.udImageX.Size = New System.Drawing.Size(104, 20)
        Me.udImageX.TabIndex = 117
        Me.udImageX.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(6, 122)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(54, 13)
        Me.Label31.TabIndex = 116
        Me.Label31.Text = "X-Position"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 3)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(41, 13)
        Me.Label28.TabIndex = 103
        Me.Label28.Text = "Images"
        '
        'lvImages
        '
        Me.lvImages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.lvImages.ContextMenuStrip = Me.mnuEdit
        Me.lvImages.Enabled = False
        Me.lvImages.FullRowSelect = True
        Me.lvImages.HideSelection = False
        Me.lvImages.Location = New System.Drawing.Point(8, 19)
        Me.lvImages.Name = "lvImages"
        Me.lvImages.Size = New System.Drawing.Size(330, 100)
        Me.lvImages.TabIndex = 102
        Me.lvImages.UseCompatibleStateImageBehavior = False
        Me.lvImages.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Name"
        Me.ColumnHeader5.Width = 314
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(253, 585)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(115, 23)
        Me.cmdSave.TabIndex = 97
        Me.cmdSave.Text = "Save Layouts"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'mnuImageObject
        '
        Me.mnuImageObject.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuImageObject.Name = "mnuImageObject"
        Me.mnuImageObject.Size = New System.Drawing.Size(61, 4)
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(171, 585)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(75, 23)
        Me.cmdPreview.TabIndex = 98
        Me.cmdPreview.Text = "Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdCloneSelected
        '
        Me.cmdCloneSelected.Location = New System.Drawing.Point(380, 1)
        Me.cmdCloneSelected.Name = "cmdCloneSelected"
        Me.cmdCloneSelected.Size = New System.Drawing.Size(75, 20)
        Me.cmdCloneSelected.TabIndex = 99
        Me.cmdCloneSelected.Text = "Clone"
        Me.cmdCloneSelected.UseVisualStyleBackColor = True
        '
        'cmdTextUp
        '
        Me.cmdTextUp.Location = New System.Drawing.Point(474, 1)
        Me.cmdTextUp.Name = "cmdTextUp"
        Me.cmdTextUp.Size = New System.Drawing.Size(65, 21)
        Me.cmdTextUp.TabIndex = 100
        Me.cmdTextUp.Text = "Text Up"
        Me.cmdTextUp.UseVisualStyleBackColor = True
        '
        'cmdTextDown
        '
        Me.cmdTextDown.Location = New System.Drawing.Point(545, 1)
        Me.cmdTextDown.Name = "cmdTextDown"
        Me.cmdTextDown.Size = New System.Drawing.Size(104, 21)
        Me.cmdTextDown.TabIndex = 101
        Me.cmdTextDown.Text = "Text Down"
        Me.cmdTextDown.UseVisualStyleBackColor = True
        '
        'lblLocation
        '
        Me.lblLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Location = New System.Drawing.Point(989, 5)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(16, 13)
        Me.lblLocation.TabIndex = 102
        Me.lblLocation.Text = "..."
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(709, 3)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(58, 20)
        Me.NumericUpDown1.TabIndex = 103
        Me.NumericUpDown1.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(655, 6)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(49, 13)
        Me.Label47.TabIndex = 104
        Me.Label47.Text = "Grid Size"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(773, 5)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox1.TabIndex = 105
        Me.CheckBox1.Text = "Show Grid"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'cmdTemplates
        '
        Me.cmdTemplates.Location = New System.Drawing.Point(15, 585)
        Me.cmdTemplates.Name = "cmdTemplates"
        Me.cmdTemplates.Size = New System.Drawing.Size(75, 23)
        Me.cmdTemplates.TabIndex = 106
        Me.cmdTemplates.Text = "Templates"
        Me.cmdTemplates.UseVisualStyleBackColor = True
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.AutoScroll = True
        Me.pnlPreview.AutoScrollMargin = New System.Drawing.Size(20, 20)
        Me.pnlPreview.AutoScrollMinSize = New System.Drawing.Size(20, 20)
        Me.pnlPreview.Controls.Add(Me.doLayout)
        Me.pnlPreview.Location = New System.Drawing.Point(380, 25)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(698, 583)
        Me.pnlPreview.TabIndex = 82
        '
        'doLayout
        '
        Me.doLayout.ActivelyEditing = False
        Me.doLayout.Alignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.doLayout.BackColor = System.Drawing.Color.Silver
        Me.doLayout.BackgroundColor = System.Drawing.Color.Silver
        Me.doLayout.DisplayBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.doLayout.Editing = False
        Me.doLayout.ForegroundColor = System.Drawing.SystemColors.ControlText
        Me.doLayout.InFront = True
        Me.doLayout.Location = New System.Drawing.Point(0, 0)
        Me.doLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.doLayout.MinimumSize = New System.Drawing.Size(10, 10)
        Me.doLayout.Movable = True
        Me.doLayout.Name = "doLayout"
        Me.doLayout.ParentDisplayObject = Nothing
        Me.doLayout.Pastable = True
        Me.doLayout.Selected = CType(0, SeldaVex.DisplayObject.SelectedType)
        Me.doLayout.Sizable = True
        Me.doLayout.Size = New System.Drawing.Size(648, 526)
        Me.doLayout.TabIndex = 86
        Me.doLayout.TakeParentColors = False
        Me.doLayout.TextFont = Nothing
        Me.doLayout.ZOrder = 0
        '
        'AdministrationPrintLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1076, 620)
        Me.Controls.Add(Me.cmdTemplates)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.cmdTextDown)
        Me.Controls.Add(Me.cmdTextUp)
        Me.Controls.Add(Me.cmdCloneSelected)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pnlPreview)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "AdministrationPrintLayout"
        Me.Text = "Print Layout Designer"
        Me.mnuVariable.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.udDPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuEdit.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.udForcedHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuInsertVariable.ResumeLayout(False)
        CType(Me.udLabelY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udLabelX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.udUnitSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udBarHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udBarcodeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udBarcodeX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.udBorderWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udShapeWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udShapeHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udShapeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udShapeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udImageWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udImageHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udImageY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udImageX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPreview.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
