<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationWatchdog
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
        Me.lvRules = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvLocations = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuLocation = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLocationUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLocationDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tabWatchdog = New System.Windows.Forms.TabControl()
        Me.tabParameters = New System.Windows.Forms.TabPage()
        Me.txtSortField = New System.Windows.Forms.TextBox()
        Me.txtFieldList = New System.Windows.Forms.TextBox()
        Me.lblFieldList = New System.Windows.Forms.Label()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.cboSortDirection = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtLocationName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tabCriterion = New System.Windows.Forms.TabPage()
        Me.txtParameterName = New System.Windows.Forms.TextBox()
        Me.cboParmDirection = New System.Windows.Forms.ComboBox()
        Me.cboParmScanItem = New System.Windows.Forms.ComboBox()
        Me.cboParmDataType = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lvParameters = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvCriteria = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvExceptions = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuRules = New System.Windows.Forms.ContextMenu()
        Me.mnuNewRule = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteRule = New System.Windows.Forms.MenuItem()
        Me.mnuParameter = New System.Windows.Forms.ContextMenu()
        Me.mnuAddParameter = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteParameter = New System.Windows.Forms.MenuItem()
        Me.mnuCriteria = New System.Windows.Forms.ContextMenu()
        Me.mnuNewCriterion = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteCriterion = New System.Windows.Forms.MenuItem()
        Me.mnuException = New System.Windows.Forms.ContextMenu()
        Me.mnuAddException = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteException = New System.Windows.Forms.MenuItem()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.chkUsedInQuery = New System.Windows.Forms.CheckBox()
        Me.mnuLocation.SuspendLayout()
        Me.tabWatchdog.SuspendLayout()
        Me.tabParameters.SuspendLayout()
        Me.tabCriterion.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvRules
        '
        Me.lvRules.CheckBoxes = True
        Me.lvRules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvRules.FullRowSelect = True
        Me.lvRules.HideSelection = False
        Me.lvRules.LabelEdit = True
        Me.lvRules.Location = New System.Drawing.Point(8, 25)
        Me.lvRules.MultiSelect = False
        Me.lvRules.Name = "lvRules"
        Me.lvRules.Size = New System.Drawing.Size(220, 179)
        Me.lvRules.TabIndex = 0
        Me.lvRules.UseCompatibleStateImageBehavior = False
        Me.lvRules.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Rule Description"
        Me.ColumnHeader1.Width = 199
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Rules"
        '
        'lvLocations
        '
        Me.lvLocations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvLocations.ContextMenuStrip = Me.mnuLocation
        Me.lvLocations.Enabled = False
        Me.lvLocations.FullRowSelect = True
        Me.lvLocations.HideSelection = False
        Me.lvLocations.Location = New System.Drawing.Point(238, 25)
        Me.lvLocations.MultiSelect = False
        Me.lvLocations.Name = "lvLocations"
        Me.lvLocations.Size = New System.Drawing.Size(299, 179)
        Me.lvLocations.TabIndex = 0
        Me.lvLocations.UseCompatibleStateImageBehavior = False
        Me.lvLocations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 190
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Test Index"
        Me.ColumnHeader3.Width = 94
        '
        'mnuLocation
        '
        Me.mnuLocation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddLocation, Me.mnuLocationUp, Me.mnuLocationDown, Me.mnuSetPosition, Me.XxxToolStripMenuItem, Me.mnuDeleteLocation})
        Me.mnuLocation.Name = "ContextMenuStrip1"
        Me.mnuLocation.Size = New System.Drawing.Size(181, 120)
        '
        'mnuAddLocation
        '
        Me.mnuAddLocation.Name = "mnuAddLocation"
        Me.mnuAddLocation.Size = New System.Drawing.Size(180, 22)
        Me.mnuAddLocation.Text = "New Location"
        '
        'mnuLocationUp
        '
        Me.mnuLocationUp.Name = "mnuLocationUp"
        Me.mnuLocationUp.Size = New System.Drawing.Size(180, 22)
        Me.mnuLocationUp.Text = "Move Up"
        '
        'mnuLocationDown
        '
        Me.mnuLocationDown.Name = "mnuLocationDown"
        Me.mnuLocationDown.Size = New System.Drawing.Size(180, 22)
        Me.mnuLocationDown.Text = "Move Down"
        '
        'mnuSetPosition
        '
        Me.mnuSetPosition.Name = "mnuSetPosition"
        Me.mnuSetPosition.Size = New System.Drawing.Size(180, 22)
        Me.mnuSetPosition.Text = "Set Specific Position"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(177, 6)
        '
        'mnuDeleteLocation
        '
        Me.mnuDeleteLocation.Name = "mnuDeleteLocation"
        Me.mnuDeleteLocation.Size = New System.Drawing.Size(180, 22)
        Me.mnuDeleteLocation.Text = "Delete"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Location"
        '
        'tabWatchdog
        '
        Me.tabWatchdog.Controls.Add(Me.tabParameters)
        Me.tabWatchdog.Controls.Add(Me.tabCriterion)
        Me.tabWatchdog.Controls.Add(Me.TabPage1)
        Me.tabWatchdog.Controls.Add(Me.TabPage2)
        Me.tabWatchdog.Location = New System.Drawing.Point(8, 210)
        Me.tabWatchdog.Name = "tabWatchdog"
        Me.tabWatchdog.SelectedIndex = 0
        Me.tabWatchdog.Size = New System.Drawing.Size(529, 337)
        Me.tabWatchdog.TabIndex = 3
        '
        'tabParameters
        '
        Me.tabParameters.Controls.Add(Me.txtSortField)
        Me.tabParameters.Controls.Add(Me.txtFieldList)
        Me.tabParameters.Controls.Add(Me.lblFieldList)
        Me.tabParameters.Controls.Add(Me.cboTable)
        Me.tabParameters.Controls.Add(Me.cboSortDirection)
        Me.tabParameters.Controls.Add(Me.Label15)
        Me.tabParameters.Controls.Add(Me.Label14)
        Me.tabParameters.Controls.Add(Me.Label13)
        Me.tabParameters.Controls.Add(Me.txtLocationName)
        Me.tabParameters.Controls.Add(Me.Label10)
        Me.tabParameters.Controls.Add(Me.Label9)
        Me.tabParameters.Controls.Add(Me.Label8)
        Me.tabParameters.Location = New System.Drawing.Point(4, 22)
        Me.tabParameters.Name = "tabParameters"
        Me.tabParameters.Padding = New System.Windows.Forms.Padding(3)
        Me.tabParameters.Size = New System.Drawing.Size(521, 311)
        Me.tabParameters.TabIndex = 0
        Me.tabParameters.Text = "Location Details"
        Me.tabParameters.UseVisualStyleBackColor = True
        '
        'txtSortField
        '
        Me.txtSortField.Enabled = False
        Me.txtSortField.Location = New System.Drawing.Point(6, 234)
        Me.txtSortField.Name = "txtSortField"
        Me.txtSortField.Size = New System.Drawing.Size(168, 20)
        Me.txtSortField.TabIndex = 18
        '
        'txtFieldList
        '
        Me.txtFieldList.Enabled = False
        Me.txtFieldList.Location = New System.Drawing.Point(6, 134)
        Me.txtFieldList.Multiline = True
        Me.txtFieldList.Name = "txtFieldList"
        Me.txtFieldList.Size = New System.Drawing.Size(509, 68)
        Me.txtFieldList.TabIndex = 13
        '
        'lblFieldList
        '
        Me.lblFieldList.AutoSize = True
        Me.lblFieldList.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFieldList.Location = New System.Drawing.Point(56, 109)
        Me.lblFieldList.Name = "lblFieldList"
        Me.lblFieldList.Size = New System.Drawing.Size(30, 25)
        Me.lblFieldList.TabIndex = 24
        Me.lblFieldList.Text = "..."
        '
        'cboTable
        '
        Me.cboTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTable.Enabled = False
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Items.AddRange(New Object() {"ASC", "DESC"})
        Me.cboTable.Location = New System.Drawing.Point(6, 79)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(509, 21)
        Me.cboTable.TabIndex = 23
        '
        'cboSortDirection
        '
        Me.cboSortDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortDirection.Enabled = False
        Me.cboSortDirection.FormattingEnabled = True
        Me.cboSortDirection.Items.AddRange(New Object() {"ASC", "DESC"})
        Me.cboSortDirection.Location = New System.Drawing.Point(194, 233)
        Me.cboSortDirection.Name = "cboSortDirection"
        Me.cboSortDirection.Size = New System.Drawing.Size(168, 21)
        Me.cboSortDirection.TabIndex = 22
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(191, 217)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(71, 13)
        Me.Label15.TabIndex = 21
        Me.Label15.Text = "Sort Direction"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(57, 208)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 25)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "..."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 217)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Sort Field"
        '
        'txtLocationName
        '
        Me.txtLocationName.Enabled = False
        Me.txtLocationName.Location = New System.Drawing.Point(6, 30)
        Me.txtLocationName.MaxLength = 50
        Me.txtLocationName.Name = "txtLocationName"
        Me.txtLocationName.Size = New System.Drawing.Size(509, 20)
        Me.txtLocationName.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 118)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Field List"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 63)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Beltador Table"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 14)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Name"
        '
        'tabCriterion
        '
        Me.tabCriterion.Controls.Add(Me.chkUsedInQuery)
        Me.tabCriterion.Controls.Add(Me.txtParameterName)
        Me.tabCriterion.Controls.Add(Me.cboParmDirection)
        Me.tabCriterion.Controls.Add(Me.cboParmScanItem)
        Me.tabCriterion.Controls.Add(Me.cboParmDataType)
        Me.tabCriterion.Controls.Add(Me.Label7)
        Me.tabCriterion.Controls.Add(Me.Label6)
        Me.tabCriterion.Controls.Add(Me.Label5)
        Me.tabCriterion.Controls.Add(Me.Label3)
        Me.tabCriterion.Controls.Add(Me.lvParameters)
        Me.tabCriterion.Location = New System.Drawing.Point(4, 22)
        Me.tabCriterion.Name = "tabCriterion"
        Me.tabCriterion.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCriterion.Size = New System.Drawing.Size(521, 311)
        Me.tabCriterion.TabIndex = 1
        Me.tabCriterion.Text = "Parameters"
        Me.tabCriterion.UseVisualStyleBackColor = True
        '
        'txtParameterName
        '
        Me.txtParameterName.Enabled = False
        Me.txtParameterName.Location = New System.Drawing.Point(6, 174)
        Me.txtParameterName.MaxLength = 50
        Me.txtParameterName.Name = "txtParameterName"
        Me.txtParameterName.Size = New System.Drawing.Size(132, 20)
        Me.txtParameterName.TabIndex = 12
        '
        'cboParmDirection
        '
        Me.cboParmDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmDirection.Enabled = False
        Me.cboParmDirection.FormattingEnabled = True
        Me.cboParmDirection.Location = New System.Drawing.Point(271, 174)
        Me.cboParmDirection.Name = "cboParmDirection"
        Me.cboParmDirection.Size = New System.Drawing.Size(117, 21)
        Me.cboParmDirection.TabIndex = 13
        '
        'cboParmScanItem
        '
        Me.cboParmScanItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmScanItem.Enabled = False
        Me.cboParmScanItem.FormattingEnabled = True
        Me.cboParmScanItem.Location = New System.Drawing.Point(144, 174)
        Me.cboParmScanItem.Name = "cboParmScanItem"
        Me.cboParmScanItem.Size = New System.Drawing.Size(121, 21)
        Me.cboParmScanItem.TabIndex = 15
        '
        'cboParmDataType
        '
        Me.cboParmDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmDataType.Enabled = False
        Me.cboParmDataType.FormattingEnabled = True
        Me.cboParmDataType.Location = New System.Drawing.Point(394, 174)
        Me.cboParmDataType.Name = "cboParmDataType"
        Me.cboParmDataType.Size = New System.Drawing.Size(121, 21)
        Me.cboParmDataType.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(141, 157)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Scan Item"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(394, 157)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Data Type"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(272, 157)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Direction"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 157)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Name"
        '
        'lvParameters
        '
        Me.lvParameters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvParameters.Enabled = False
        Me.lvParameters.FullRowSelect = True
        Me.lvParameters.HideSelection = False
        Me.lvParameters.Location = New System.Drawing.Point(0, 0)
        Me.lvParameters.MultiSelect = False
        Me.lvParameters.Name = "lvParameters"
        Me.lvParameters.Size = New System.Drawing.Size(521, 135)
        Me.lvParameters.TabIndex = 7
        Me.lvParameters.UseCompatibleStateImageBehavior = False
        Me.lvParameters.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Name"
        Me.ColumnHeader5.Width = 147
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Direction"
        Me.ColumnHeader6.Width = 120
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvCriteria)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(521, 311)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Criteria"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvCriteria
        '
        Me.lvCriteria.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.lvCriteria.Enabled = False
        Me.lvCriteria.FullRowSelect = True
        Me.lvCriteria.HideSelection = False
        Me.lvCriteria.LabelEdit = True
        Me.lvCriteria.Location = New System.Drawing.Point(0, 0)
        Me.lvCriteria.MultiSelect = False
        Me.lvCriteria.Name = "lvCriteria"
        Me.lvCriteria.Size = New System.Drawing.Size(521, 280)
        Me.lvCriteria.TabIndex = 8
        Me.lvCriteria.UseCompatibleStateImageBehavior = False
        Me.lvCriteria.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Criterion"
        Me.ColumnHeader7.Width = 483
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvExceptions)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(521, 311)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Exceptions"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvExceptions
        '
        Me.lvExceptions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8})
        Me.lvExceptions.Enabled = False
        Me.lvExceptions.FullRowSelect = True
        Me.lvExceptions.HideSelection = False
        Me.lvExceptions.LabelEdit = True
        Me.lvExceptions.Location = New System.Drawing.Point(0, 0)
        Me.lvExceptions.MultiSelect = False
        Me.lvExceptions.Name = "lvExceptions"
        Me.lvExceptions.Size = New System.Drawing.Size(521, 280)
        Me.lvExceptions.TabIndex = 9
        Me.lvExceptions.UseCompatibleStateImageBehavior = False
        Me.lvExceptions.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Exceptions"
        Me.ColumnHeader8.Width = 483
        '
        'mnuRules
        '
        Me.mnuRules.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewRule, Me.mnuDeleteRule})
        '
        'mnuNewRule
        '
        Me.mnuNewRule.Index = 0
        Me.mnuNewRule.Text = "Add New Rule"
        '
        'mnuDeleteRule
        '
        Me.mnuDeleteRule.Index = 1
        Me.mnuDeleteRule.Text = "Delete Rule"
        '
        'mnuParameter
        '
        Me.mnuParameter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddParameter, Me.mnuDeleteParameter})
        '
        'mnuAddParameter
        '
        Me.mnuAddParameter.Index = 0
        Me.mnuAddParameter.Text = "Add New Parameter"
        '
        'mnuDeleteParameter
        '
        Me.mnuDeleteParameter.Index = 1
        Me.mnuDeleteParameter.Text = "Delete Parameter"
        '
        'mnuCriteria
        '
        Me.mnuCriteria.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewCriterion, Me.mnuDeleteCriterion})
        '
        'mnuNewCriterion
        '
        Me.mnuNewCriterion.Index = 0
        Me.mnuNewCriterion.Text = "Add New Criterion"
        '
        'mnuDeleteCriterion
        '
        Me.mnuDeleteCriterion.Index = 1
        Me.mnuDeleteCriterion.Text = "Delete Criterion"
        '
        'mnuException
        '
        Me.mnuException.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddException, Me.mnuDeleteException})
        '
        'mnuAddException
        '
        Me.mnuAddException.Index = 0
        Me.mnuAddException.Text = "Add New Exception"
        '
        'mnuDeleteException
        '
        Me.mnuDeleteException.Index = 1
        Me.mnuDeleteException.Text = "Delete Exception"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(457, 554)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Save Data"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'chkUsedInQuery
        '
        Me.chkUsedInQuery.AutoSize = True
        Me.chkUsedInQuery.Location = New System.Drawing.Point(9, 216)
        Me.chkUsedInQuery.Name = "chkUsedInQuery"
        Me.chkUsedInQuery.Size = New System.Drawing.Size(94, 17)
        Me.chkUsedInQuery.TabIndex = 16
        Me.chkUsedInQuery.Text = "Used In Query"
        Me.chkUsedInQuery.UseVisualStyleBackColor = True
        '
        'AdministrationWatchdog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(544, 585)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.tabWatchdog)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvLocations)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvRules)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationWatchdog"
        Me.Text = "Rule Configuration"
        Me.mnuLocation.ResumeLayout(False)
        Me.tabWatchdog.ResumeLayout(False)
        Me.tabParameters.ResumeLayout(False)
        Me.tabParameters.PerformLayout()
        Me.tabCriterion.ResumeLayout(False)
        Me.tabCriterion.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvRules As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvLocations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabWatchdog As System.Windows.Forms.TabControl
    Friend WithEvents tabParameters As System.Windows.Forms.TabPage
    Friend WithEvents tabCriterion As System.Windows.Forms.TabPage
    Friend WithEvents txtParameterName As System.Windows.Forms.TextBox
    Friend WithEvents cboParmDirection As System.Windows.Forms.ComboBox
    Friend WithEvents cboParmScanItem As System.Windows.Forms.ComboBox
    Friend WithEvents cboParmDataType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lvParameters As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtFieldList As System.Windows.Forms.TextBox
    Friend WithEvents txtLocationName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mnuRules As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuNewRule As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteRule As System.Windows.Forms.MenuItem
    Friend WithEvents lvCriteria As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuParameter As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddParameter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteParameter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCriteria As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuNewCriterion As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteCriterion As System.Windows.Forms.MenuItem
    Friend WithEvents txtSortField As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvExceptions As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuException As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddException As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteException As System.Windows.Forms.MenuItem
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents cboSortDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents mnuLocation As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLocationUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLocationDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteLocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFieldList As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuSetPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkUsedInQuery As System.Windows.Forms.CheckBox
End Class
