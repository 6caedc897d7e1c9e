<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationFileTemplate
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
        Me.components = New System.ComponentModel.Container()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lvTemplates = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTemplate = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbcToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvMappings = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuMappings = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewMapping = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteMapping = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTemplateType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTemplateFilePath = New System.Windows.Forms.TextBox()
        Me.txtDestinationPath = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkReadSchema = New System.Windows.Forms.CheckBox()
        Me.chkWriteSchema = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.cmdSetSource = New System.Windows.Forms.Button()
        Me.txtIdentifier = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDestination = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtSample = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.udDestinationIndex = New System.Windows.Forms.NumericUpDown()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdUpload = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cboWordFormat = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.udDecimalPlaces = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PrintedCB = New System.Windows.Forms.CheckBox()
        Me.PrintPanel = New System.Windows.Forms.Panel()
        Me.PrintConditionTB = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cboPrinter = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GenerateCachedResultOutputMappingsBtn = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.AvailableAsUnitReportChkBox = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.CanUserOverrideChkBox = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CanDisableChkBox = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ParseMappingsFromTemplateBtn = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.mnuTemplate.SuspendLayout()
        Me.mnuMappings.SuspendLayout()
        CType(Me.udDestinationIndex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udDecimalPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PrintPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 69
        Me.Label11.Text = "Templates"
        '
        'lvTemplates
        '
        Me.lvTemplates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvTemplates.ContextMenuStrip = Me.mnuTemplate
        Me.lvTemplates.FullRowSelect = True
        Me.lvTemplates.HideSelection = False
        Me.lvTemplates.LabelEdit = True
        Me.lvTemplates.Location = New System.Drawing.Point(12, 25)
        Me.lvTemplates.Name = "lvTemplates"
        Me.lvTemplates.Size = New System.Drawing.Size(330, 129)
        Me.lvTemplates.TabIndex = 68
        Me.lvTemplates.UseCompatibleStateImageBehavior = False
        Me.lvTemplates.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name / Description"
        Me.ColumnHeader3.Width = 314
        '
        'mnuTemplate
        '
        Me.mnuTemplate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewTemplate, Me.AbcToolStripMenuItem, Me.mnuDeleteTemplate})
        Me.mnuTemplate.Name = "mnuTemplate"
        Me.mnuTemplate.Size = New System.Drawing.Size(108, 54)
        '
        'mnuNewTemplate
        '
        Me.mnuNewTemplate.Name = "mnuNewTemplate"
        Me.mnuNewTemplate.Size = New System.Drawing.Size(107, 22)
        Me.mnuNewTemplate.Text = "New"
        '
        'AbcToolStripMenuItem
        '
        Me.AbcToolStripMenuItem.Name = "AbcToolStripMenuItem"
        Me.AbcToolStripMenuItem.Size = New System.Drawing.Size(104, 6)
        '
        'mnuDeleteTemplate
        '
        Me.mnuDeleteTemplate.Name = "mnuDeleteTemplate"
        Me.mnuDeleteTemplate.Size = New System.Drawing.Size(107, 22)
        Me.mnuDeleteTemplate.Text = "Delete"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(348, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 71
        Me.Label1.Text = "Mappings"
        '
        'lvMappings
        '
        Me.lvMappings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvMappings.ContextMenuStrip = Me.mnuMappings
        Me.lvMappings.FullRowSelect = True
        Me.lvMappings.HideSelection = False
        Me.lvMappings.Location = New System.Drawing.Point(351, 25)
        Me.lvMappings.Name = "lvMappings"
        Me.lvMappings.Size = New System.Drawing.Size(327, 454)
        Me.lvMappings.TabIndex = 70
        Me.lvMappings.UseCompatibleStateImageBehavior = False
        Me.lvMappings.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Destination"
        Me.ColumnHeader1.Width = 314
        '
        'mnuMappings
        '
        Me.mnuMappings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewMapping, Me.XxxToolStripMenuItem, Me.mnuDeleteMapping})
        Me.mnuMappings.Name = "ContextMenuStrip1"
        Me.mnuMappings.Size = New System.Drawing.Size(108, 54)
        '
        'mnuNewMapping
        '
        Me.mnuNewMapping.Name = "mnuNewMapping"
        Me.mnuNewMapping.Size = New System.Drawing.Size(107, 22)
        Me.mnuNewMapping.Text = "New"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(104, 6)
        '
        'mnuDeleteMapping
        '
        Me.mnuDeleteMapping.Name = "mnuDeleteMapping"
        Me.mnuDeleteMapping.Size = New System.Drawing.Size(107, 22)
        Me.mnuDeleteMapping.Text = "Delete"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 157)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "File Type"
        '
        'cboTemplateType
        '
        Me.cboTemplateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplateType.Enabled = False
        Me.cboTemplateType.FormattingEnabled = True
        Me.cboTemplateType.Location = New System.Drawing.Point(9, 174)
        Me.cboTemplateType.Name = "cboTemplateType"
        Me.cboTemplateType.Size = New System.Drawing.Size(330, 21)
        Me.cboTemplateType.TabIndex = 73
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 336)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Template Path"
        '
        'txtTemplateFilePath
        '
        Me.txtTemplateFilePath.Enabled = False
        Me.txtTemplateFilePath.Location = New System.Drawing.Point(12, 353)
        Me.txtTemplateFilePath.Multiline = True
        Me.txtTemplateFilePath.Name = "txtTemplateFilePath"
        Me.txtTemplateFilePath.Size = New System.Drawing.Size(330, 39)
        Me.txtTemplateFilePath.TabIndex = 75
        '
        'txtDestinationPath
        '
        Me.txtDestinationPath.Enabled = False
        Me.txtDestinationPath.Location = New System.Drawing.Point(9, 482)
        Me.txtDestinationPath.Multiline = True
        Me.txtDestinationPath.Name = "txtDestinationPath"
        Me.txtDestinationPath.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDestinationPath.Size = New System.Drawing.Size(330, 67)
        Me.txtDestinationPath.TabIndex = 77
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 466)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "Destination Path"
        '
        'chkReadSchema
        '
        Me.chkReadSchema.AutoSize = True
        Me.chkReadSchema.Enabled = False
        Me.chkReadSchema.Location = New System.Drawing.Point(36, 222)
        Me.chkReadSchema.Name = "chkReadSchema"
        Me.chkReadSchema.Size = New System.Drawing.Size(15, 14)
        Me.chkReadSchema.TabIndex = 78
        Me.chkReadSchema.UseVisualStyleBackColor = True
        '
        'chkWriteSchema
        '
        Me.chkWriteSchema.AutoSize = True
        Me.chkWriteSchema.Enabled = False
        Me.chkWriteSchema.Location = New System.Drawing.Point(123, 222)
        Me.chkWriteSchema.Name = "chkWriteSchema"
        Me.chkWriteSchema.Size = New System.Drawing.Size(15, 14)
        Me.chkWriteSchema.TabIndex = 79
        Me.chkWriteSchema.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 202)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 80
        Me.Label5.Text = "Read Schema"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(94, 202)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 81
        Me.Label6.Text = "Write Schema"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(681, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 82
        Me.Label7.Text = "Source"
        '
        'txtSource
        '
        Me.txtSource.Enabled = False
        Me.txtSource.Location = New System.Drawing.Point(684, 44)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(351, 20)
        Me.txtSource.TabIndex = 83
        '
        'cmdSetSource
        '
        Me.cmdSetSource.Location = New System.Drawing.Point(1041, 42)
        Me.cmdSetSource.Name = "cmdSetSource"
        Me.cmdSetSource.Size = New System.Drawing.Size(75, 23)
        Me.cmdSetSource.TabIndex = 88
        Me.cmdSetSource.Text = "Set Source"
        Me.cmdSetSource.UseVisualStyleBackColor = True
        '
        'txtIdentifier
        '
        Me.txtIdentifier.Enabled = False
        Me.txtIdentifier.Location = New System.Drawing.Point(684, 89)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(432, 20)
        Me.txtIdentifier.TabIndex = 90
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(681, 70)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(103, 13)
        Me.Label10.TabIndex = 89
        Me.Label10.Text = "Destination Identifier"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(681, 115)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 91
        Me.Label12.Text = "Destination Index"
        '
        'txtDestination
        '
        Me.txtDestination.Enabled = False
        Me.txtDestination.Location = New System.Drawing.Point(684, 179)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(432, 20)
        Me.txtDestination.TabIndex = 94
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(681, 160)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 13)
        Me.Label13.TabIndex = 93
        Me.Label13.Text = "Destination"
        '
        'txtSample
        '
        Me.txtSample.Enabled = False
        Me.txtSample.Location = New System.Drawing.Point(684, 224)
        Me.txtSample.Name = "txtSample"
        Me.txtSample.Size = New System.Drawing.Size(432, 20)
        Me.txtSample.TabIndex = 96
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(681, 205)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 13)
        Me.Label14.TabIndex = 95
        Me.Label14.Text = "Sample Text"
        '
        'udDestinationIndex
        '
        Me.udDestinationIndex.Enabled = False
        Me.udDestinationIndex.Location = New System.Drawing.Point(684, 134)
        Me.udDestinationIndex.Name = "udDestinationIndex"
        Me.udDestinationIndex.Size = New System.Drawing.Size(120, 20)
        Me.udDestinationIndex.TabIndex = 97
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(6, 555)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 98
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdUpload
        '
        Me.cmdUpload.Location = New System.Drawing.Point(12, 398)
        Me.cmdUpload.Name = "cmdUpload"
        Me.cmdUpload.Size = New System.Drawing.Size(159, 23)
        Me.cmdUpload.TabIndex = 99
        Me.cmdUpload.Text = "Upload File"
        Me.cmdUpload.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(183, 398)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(159, 23)
        Me.cmdEdit.TabIndex = 100
        Me.cmdEdit.Text = "Edit File"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'cboWordFormat
        '
        Me.cboWordFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWordFormat.Enabled = False
        Me.cboWordFormat.FormattingEnabled = True
        Me.cboWordFormat.Location = New System.Drawing.Point(174, 219)
        Me.cboWordFormat.Name = "cboWordFormat"
        Me.cboWordFormat.Size = New System.Drawing.Size(165, 21)
        Me.cboWordFormat.TabIndex = 102
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(174, 202)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 13)
        Me.Label8.TabIndex = 101
        Me.Label8.Text = "Word Output Format"
        '
        'udDecimalPlaces
        '
        Me.udDecimalPlaces.Enabled = False
        Me.udDecimalPlaces.Location = New System.Drawing.Point(684, 267)
        Me.udDecimalPlaces.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.udDecimalPlaces.Name = "udDecimalPlaces"
        Me.udDecimalPlaces.Size = New System.Drawing.Size(120, 20)
        Me.udDecimalPlaces.TabIndex = 104
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(681, 248)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(196, 13)
        Me.Label9.TabIndex = 103
        Me.Label9.Text = "Decimal Places (-1 to leave unchanged)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(22, 246)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 13)
        Me.Label15.TabIndex = 106
        Me.Label15.Text = "Printed"
        '
        'PrintedCB
        '
        Me.PrintedCB.AutoSize = True
        Me.PrintedCB.Location = New System.Drawing.Point(39, 266)
        Me.PrintedCB.Name = "PrintedCB"
        Me.PrintedCB.Size = New System.Drawing.Size(15, 14)
        Me.PrintedCB.TabIndex = 105
        Me.PrintedCB.UseVisualStyleBackColor = True
        '
        'PrintPanel
        '
        Me.PrintPanel.Controls.Add(Me.PrintConditionTB)
        Me.PrintPanel.Controls.Add(Me.Label17)
        Me.PrintPanel.Controls.Add(Me.cboPrinter)
        Me.PrintPanel.Controls.Add(Me.Label16)
        Me.PrintPanel.Location = New System.Drawing.Point(69, 246)
        Me.PrintPanel.Name = "PrintPanel"
        Me.PrintPanel.Size = New System.Drawing.Size(273, 87)
        Me.PrintPanel.TabIndex = 107
        Me.PrintPanel.Visible = False
        '
        'PrintConditionTB
        '
        Me.PrintConditionTB.Location = New System.Drawing.Point(6, 58)
        Me.PrintConditionTB.Name = "PrintConditionTB"
        Me.PrintConditionTB.Size = New System.Drawing.Size(261, 20)
        Me.PrintConditionTB.TabIndex = 28
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 41)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(86, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "Print Conditional:"
        '
        'cboPrinter
        '
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.FormattingEnabled = True
        Me.cboPrinter.Location = New System.Drawing.Point(6, 17)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Size = New System.Drawing.Size(261, 21)
        Me.cboPrinter.TabIndex = 26
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(37, 13)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Printer"
        '
        'GenerateCachedResultOutputMappingsBtn
        '
        Me.GenerateCachedResultOutputMappingsBtn.Location = New System.Drawing.Point(87, 555)
        Me.GenerateCachedResultOutputMappingsBtn.Name = "GenerateCachedResultOutputMappingsBtn"
        Me.GenerateCachedResultOutputMappingsBtn.Size = New System.Drawing.Size(249, 23)
        Me.GenerateCachedResultOutputMappingsBtn.TabIndex = 108
        Me.GenerateCachedResultOutputMappingsBtn.Text = "Add Output Mappings from CachedResult"
        Me.GenerateCachedResultOutputMappingsBtn.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 287)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(61, 13)
        Me.Label18.TabIndex = 110
        Me.Label18.Text = "Unit Report"
        '
        'AvailableAsUnitReportChkBox
        '
        Me.AvailableAsUnitReportChkBox.AutoSize = True
        Me.AvailableAsUnitReportChkBox.Location = New System.Drawing.Point(39, 307)
        Me.AvailableAsUnitReportChkBox.Name = "AvailableAsUnitReportChkBox"
        Me.AvailableAsUnitReportChkBox.Size = New System.Drawing.Size(15, 14)
        Me.AvailableAsUnitReportChkBox.TabIndex = 109
        Me.AvailableAsUnitReportChkBox.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 13)
        Me.Label19.TabIndex = 112
        Me.Label19.Text = "Can User Override"
        '
        'CanUserOverrideChkBox
        '
        Me.CanUserOverrideChkBox.AutoSize = True
        Me.CanUserOverrideChkBox.Location = New System.Drawing.Point(6, 40)
        Me.CanUserOverrideChkBox.Name = "CanUserOverrideChkBox"
        Me.CanUserOverrideChkBox.Size = New System.Drawing.Size(15, 14)
        Me.CanUserOverrideChkBox.TabIndex = 111
        Me.CanUserOverrideChkBox.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.CanDisableChkBox)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.CanUserOverrideChkBox)
        Me.Panel1.Location = New System.Drawing.Point(684, 294)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(432, 98)
        Me.Panel1.TabIndex = 113
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(3, 60)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(64, 13)
        Me.Label21.TabIndex = 115
        Me.Label21.Text = "Can Disable"
        '
        'CanDisableChkBox
        '
        Me.CanDisableChkBox.AutoSize = True
        Me.CanDisableChkBox.Location = New System.Drawing.Point(6, 76)
        Me.CanDisableChkBox.Name = "CanDisableChkBox"
        Me.CanDisableChkBox.Size = New System.Drawing.Size(15, 14)
        Me.CanDisableChkBox.TabIndex = 114
        Me.CanDisableChkBox.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(3, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(102, 13)
        Me.Label20.TabIndex = 113
        Me.Label20.Text = "Unit Report Settings"
        '
        'ParseMappingsFromTemplateBtn
        '
        Me.ParseMappingsFromTemplateBtn.Location = New System.Drawing.Point(12, 427)
        Me.ParseMappingsFromTemplateBtn.Name = "ParseMappingsFromTemplateBtn"
        Me.ParseMappingsFromTemplateBtn.Size = New System.Drawing.Size(159, 23)
        Me.ParseMappingsFromTemplateBtn.TabIndex = 114
        Me.ParseMappingsFromTemplateBtn.Text = "Parse Mappings"
        Me.ParseMappingsFromTemplateBtn.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(351, 486)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(327, 34)
        Me.Label22.TabIndex = 115
        Me.Label22.Text = "* There is a Admin -> Utilities -> Tests -> File Template Test that can be used t" & _
    "o validate once setup on a circuit."
        '
        'AdministrationFileTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1124, 590)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.ParseMappingsFromTemplateBtn)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.AvailableAsUnitReportChkBox)
        Me.Controls.Add(Me.GenerateCachedResultOutputMappingsBtn)
        Me.Controls.Add(Me.PrintPanel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PrintedCB)
        Me.Controls.Add(Me.udDecimalPlaces)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cboWordFormat)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdUpload)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.udDestinationIndex)
        Me.Controls.Add(Me.txtSample)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtDestination)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtIdentifier)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmdSetSource)
        Me.Controls.Add(Me.txtSource)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkWriteSchema)
        Me.Controls.Add(Me.chkReadSchema)
        Me.Controls.Add(Me.txtDestinationPath)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtTemplateFilePath)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboTemplateType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvMappings)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lvTemplates)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationFileTemplate"
        Me.Text = "File Template Administration"
        Me.mnuTemplate.ResumeLayout(False)
        Me.mnuMappings.ResumeLayout(False)
        CType(Me.udDestinationIndex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udDecimalPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PrintPanel.ResumeLayout(False)
        Me.PrintPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lvTemplates As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvMappings As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTemplateType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTemplateFilePath As System.Windows.Forms.TextBox
    Friend WithEvents txtDestinationPath As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkReadSchema As System.Windows.Forms.CheckBox
    Friend WithEvents chkWriteSchema As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents cmdSetSource As System.Windows.Forms.Button
    Friend WithEvents txtIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtSample As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents udDestinationIndex As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuTemplate As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbcToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMappings As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewMapping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteMapping As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdUpload As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cboWordFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents udDecimalPlaces As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PrintedCB As System.Windows.Forms.CheckBox
    Friend WithEvents PrintPanel As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PrintConditionTB As System.Windows.Forms.TextBox
    Friend WithEvents GenerateCachedResultOutputMappingsBtn As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents AvailableAsUnitReportChkBox As CheckBox
    Friend WithEvents Label19 As Label
    Friend WithEvents CanUserOverrideChkBox As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label21 As Label
    Friend WithEvents CanDisableChkBox As CheckBox
    Friend WithEvents Label20 As Label
    Friend WithEvents ParseMappingsFromTemplateBtn As Button
    Friend WithEvents Label22 As Label
End Class
