<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationManualOperation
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
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvSequence = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvOperations = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtSpecificScreen = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lvWriteGroups = New System.Windows.Forms.ListView()
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lvWriteTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lvReadGroups = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lvReadTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lvTables = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTriggerType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTriggerValue = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtTrigger = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cboParmLookupList = New System.Windows.Forms.ComboBox()
        Me.cboParmDataType = New System.Windows.Forms.ComboBox()
        Me.cboParmDirection = New System.Windows.Forms.ComboBox()
        Me.cboParmRequired = New System.Windows.Forms.ComboBox()
        Me.txtParmSource = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtParmDestination = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtParmDisplay = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtParmName = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtSpawnTriggerType = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtSpawnTriggerValue = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtSpawnTrigger = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lvSpawned = New System.Windows.Forms.ListView()
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lvOperationFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "Sequences"
        '
        'lvSequence
        '
        Me.lvSequence.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvSequence.FullRowSelect = True
        Me.lvSequence.HideSelection = False
        Me.lvSequence.LabelEdit = True
        Me.lvSequence.Location = New System.Drawing.Point(14, 25)
        Me.lvSequence.MultiSelect = False
        Me.lvSequence.Name = "lvSequence"
        Me.lvSequence.Size = New System.Drawing.Size(228, 218)
        Me.lvSequence.TabIndex = 1
        Me.lvSequence.UseCompatibleStateImageBehavior = False
        Me.lvSequence.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 213
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(246, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "Operations"
        '
        'lvOperations
        '
        Me.lvOperations.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvOperations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvOperations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvOperations.Enabled = False
        Me.lvOperations.FullRowSelect = True
        Me.lvOperations.HideSelection = False
        Me.lvOperations.Location = New System.Drawing.Point(248, 25)
        Me.lvOperations.Name = "lvOperations"
        Me.lvOperations.Size = New System.Drawing.Size(689, 218)
        Me.lvOperations.TabIndex = 2
        Me.lvOperations.UseCompatibleStateImageBehavior = False
        Me.lvOperations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 133
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 295
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(15, 249)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(922, 426)
        Me.TabControl1.TabIndex = 72
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtSpecificScreen)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.lvWriteGroups)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.lvWriteTags)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.lvReadGroups)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.lvReadTags)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.lvTables)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.cboTriggerType)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtTriggerValue)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtTrigger)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.cboType)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtDisplay)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(914, 400)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Operation Details"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtSpecificScreen
        '
        Me.txtSpecificScreen.Enabled = False
        Me.txtSpecificScreen.Location = New System.Drawing.Point(6, 267)
        Me.txtSpecificScreen.Name = "txtSpecificScreen"
        Me.txtSpecificScreen.Size = New System.Drawing.Size(217, 20)
        Me.txtSpecificScreen.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 250)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(200, 13)
        Me.Label10.TabIndex = 106
        Me.Label10.Text = "Specific Screen File Name (Blank for All):"
        '
        'lvWriteGroups
        '
        Me.lvWriteGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvWriteGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvWriteGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9})
        Me.lvWriteGroups.Enabled = False
        Me.lvWriteGroups.FullRowSelect = True
        Me.lvWriteGroups.HideSelection = False
        Me.lvWriteGroups.Location = New System.Drawing.Point(633, 218)
        Me.lvWriteGroups.Name = "lvWriteGroups"
        Me.lvWriteGroups.Size = New System.Drawing.Size(275, 176)
        Me.lvWriteGroups.TabIndex = 14
        Me.lvWriteGroups.UseCompatibleStateImageBehavior = False
        Me.lvWriteGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Name"
        Me.ColumnHeader9.Width = 262
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(630, 203)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 13)
        Me.Label14.TabIndex = 104
        Me.Label14.Text = "Write Tag Groups"
        '
        'lvWriteTags
        '
        Me.lvWriteTags.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvWriteTags.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvWriteTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader10})
        Me.lvWriteTags.Enabled = False
        Me.lvWriteTags.FullRowSelect = True
        Me.lvWriteTags.HideSelection = False
        Me.lvWriteTags.LabelEdit = True
        Me.lvWriteTags.Location = New System.Drawing.Point(230, 218)
        Me.lvWriteTags.Name = "lvWriteTags"
        Me.lvWriteTags.Size = New System.Drawing.Size(397, 176)
        Me.lvWriteTags.TabIndex = 13
        Me.lvWriteTags.UseCompatibleStateImageBehavior = False
        Me.lvWriteTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Name"
        Me.ColumnHeader10.Width = 501
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(230, 202)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(59, 13)
        Me.Label15.TabIndex = 102
        Me.Label15.Text = "Write Tags"
        '
        'lvReadGroups
        '
        Me.lvReadGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvReadGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvReadGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8})
        Me.lvReadGroups.Enabled = False
        Me.lvReadGroups.FullRowSelect = True
        Me.lvReadGroups.HideSelection = False
        Me.lvReadGroups.Location = New System.Drawing.Point(633, 59)
        Me.lvReadGroups.Name = "lvReadGroups"
        Me.lvReadGroups.Size = New System.Drawing.Size(275, 138)
        Me.lvReadGroups.TabIndex = 12
        Me.lvReadGroups.UseCompatibleStateImageBehavior = False
        Me.lvReadGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Name"
        Me.ColumnHeader8.Width = 262
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(630, 43)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 100
        Me.Label13.Text = "Read Groups"
        '
        'lvReadTags
        '
        Me.lvReadTags.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvReadTags.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvReadTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.lvReadTags.Enabled = False
        Me.lvReadTags.FullRowSelect = True
        Me.lvReadTags.HideSelection = False
        Me.lvReadTags.LabelEdit = True
        Me.lvReadTags.Location = New System.Drawing.Point(230, 59)
        Me.lvReadTags.Name = "lvReadTags"
        Me.lvReadTags.Size = New System.Drawing.Size(397, 138)
        Me.lvReadTags.TabIndex = 11
        Me.lvReadTags.UseCompatibleStateImageBehavior = False
        Me.lvReadTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Name"
        Me.ColumnHeader7.Width = 501
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(230, 43)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 98
        Me.Label12.Text = "Read Tags"
        '
        'lvTables
        '
        Me.lvTables.AllowDrop = True
        Me.lvTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvTables.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.lvTables.Enabled = False
        Me.lvTables.FullRowSelect = True
        Me.lvTables.HideSelection = False
        Me.lvTables.Location = New System.Drawing.Point(6, 306)
        Me.lvTables.Name = "lvTables"
        Me.lvTables.Size = New System.Drawing.Size(217, 88)
        Me.lvTables.TabIndex = 10
        Me.lvTables.UseCompatibleStateImageBehavior = False
        Me.lvTables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Name"
        Me.ColumnHeader6.Width = 213
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 290)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 96
        Me.Label11.Text = "Tables"
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerType.Enabled = False
        Me.cboTriggerType.FormattingEnabled = True
        Me.cboTriggerType.Items.AddRange(New Object() {"Incoming", "Outgoing"})
        Me.cboTriggerType.Location = New System.Drawing.Point(6, 185)
        Me.cboTriggerType.Name = "cboTriggerType"
        Me.cboTriggerType.Size = New System.Drawing.Size(218, 21)
        Me.cboTriggerType.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "Trigger Type"
        '
        'txtTriggerValue
        '
        Me.txtTriggerValue.Enabled = False
        Me.txtTriggerValue.Location = New System.Drawing.Point(6, 227)
        Me.txtTriggerValue.Name = "txtTriggerValue"
        Me.txtTriggerValue.Size = New System.Drawing.Size(217, 20)
        Me.txtTriggerValue.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 210)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 13)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "Trigger Value"
        '
        'txtTrigger
        '
        Me.txtTrigger.Enabled = False
        Me.txtTrigger.Location = New System.Drawing.Point(6, 144)
        Me.txtTrigger.Name = "txtTrigger"
        Me.txtTrigger.Size = New System.Drawing.Size(218, 20)
        Me.txtTrigger.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "Trigger"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Enabled = False
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {"Incoming", "Outgoing"})
        Me.cboType.Location = New System.Drawing.Point(6, 102)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(218, 21)
        Me.cboType.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 88
        Me.Label5.Text = "Type"
        '
        'txtDisplay
        '
        Me.txtDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplay.Enabled = False
        Me.txtDisplay.Location = New System.Drawing.Point(6, 20)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.Size = New System.Drawing.Size(902, 20)
        Me.txtDisplay.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 86
        Me.Label3.Text = "Description"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(6, 61)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(218, 20)
        Me.txtName.TabIndex = 85
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 84
        Me.Label2.Text = "Name"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cboParmLookupList)
        Me.TabPage2.Controls.Add(Me.cboParmDataType)
        Me.TabPage2.Controls.Add(Me.cboParmDirection)
        Me.TabPage2.Controls.Add(Me.cboParmRequired)
        Me.TabPage2.Controls.Add(Me.txtParmSource)
        Me.TabPage2.Controls.Add(Me.Label26)
        Me.TabPage2.Controls.Add(Me.txtParmDestination)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label28)
        Me.TabPage2.Controls.Add(Me.Label29)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.txtParmDisplay)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.txtParmName)
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.txtSpawnTriggerType)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Controls.Add(Me.txtSpawnTriggerValue)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Controls.Add(Me.txtSpawnTrigger)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.lvSpawned)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.lvOperationFields)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(914, 400)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Parameters and Spawned Operations"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cboParmLookupList
        '
        Me.cboParmLookupList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboParmLookupList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmLookupList.Enabled = False
        Me.cboParmLookupList.FormattingEnabled = True
        Me.cboParmLookupList.Items.AddRange(New Object() {"Yes", "No"})
        Me.cboParmLookupList.Location = New System.Drawing.Point(242, 152)
        Me.cboParmLookupList.Name = "cboParmLookupList"
        Me.cboParmLookupList.Size = New System.Drawing.Size(207, 21)
        Me.cboParmLookupList.TabIndex = 119
        '
        'cboParmDataType
        '
        Me.cboParmDataType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboParmDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmDataType.Enabled = False
        Me.cboParmDataType.FormattingEnabled = True
        Me.cboParmDataType.Items.AddRange(New Object() {"Yes", "No"})
        Me.cboParmDataType.Location = New System.Drawing.Point(242, 107)
        Me.cboParmDataType.Name = "cboParmDataType"
        Me.cboParmDataType.Size = New System.Drawing.Size(207, 21)
        Me.cboParmDataType.TabIndex = 18
        '
        'cboParmDirection
        '
        Me.cboParmDirection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboParmDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmDirection.Enabled = False
        Me.cboParmDirection.FormattingEnabled = True
        Me.cboParmDirection.Items.AddRange(New Object() {"Yes", "No"})
        Me.cboParmDirection.Location = New System.Drawing.Point(245, 232)
        Me.cboParmDirection.Name = "cboParmDirection"
        Me.cboParmDirection.Size = New System.Drawing.Size(204, 21)
        Me.cboParmDirection.TabIndex = 21
        '
        'cboParmRequired
        '
        Me.cboParmRequired.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboParmRequired.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParmRequired.Enabled = False
        Me.cboParmRequired.FormattingEnabled = True
        Me.cboParmRequired.Items.AddRange(New Object() {"Yes", "No"})
        Me.cboParmRequired.Location = New System.Drawing.Point(245, 193)
        Me.cboParmRequired.Name = "cboParmRequired"
        Me.cboParmRequired.Size = New System.Drawing.Size(204, 21)
        Me.cboParmRequired.TabIndex = 20
        '
        'txtParmSource
        '
        Me.txtParmSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParmSource.Enabled = False
        Me.txtParmSource.Location = New System.Drawing.Point(242, 271)
        Me.txtParmSource.Name = "txtParmSource"
        Me.txtParmSource.Size = New System.Drawing.Size(665, 20)
        Me.txtParmSource.TabIndex = 22
        '
        'Label26
        '
        Me.Label26.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(242, 255)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(41, 13)
        Me.Label26.TabIndex = 118
        Me.Label26.Text = "Source"
        '
        'txtParmDestination
        '
        Me.txtParmDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParmDestination.Enabled = False
        Me.txtParmDestination.Location = New System.Drawing.Point(242, 317)
        Me.txtParmDestination.Name = "txtParmDestination"
        Me.txtParmDestination.Size = New System.Drawing.Size(666, 20)
        Me.txtParmDestination.TabIndex = 23
        '
        'Label27
        '
        Me.Label27.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(242, 301)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(60, 13)
        Me.Label27.TabIndex = 116
        Me.Label27.Text = "Destination"
        '
        'Label28
        '
        Me.Label28.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(242, 216)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(49, 13)
        Me.Label28.TabIndex = 114
        Me.Label28.Text = "Direction"
        '
        'Label29
        '
        Me.Label29.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(242, 176)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(50, 13)
        Me.Label29.TabIndex = 112
        Me.Label29.Text = "Required"
        '
        'Label22
        '
        Me.Label22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(242, 91)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 13)
        Me.Label22.TabIndex = 110
        Me.Label22.Text = "Data Type"
        '
        'Label23
        '
        Me.Label23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(242, 137)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(62, 13)
        Me.Label23.TabIndex = 108
        Me.Label23.Text = "Lookup List"
        '
        'txtParmDisplay
        '
        Me.txtParmDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParmDisplay.Enabled = False
        Me.txtParmDisplay.Location = New System.Drawing.Point(242, 68)
        Me.txtParmDisplay.Name = "txtParmDisplay"
        Me.txtParmDisplay.Size = New System.Drawing.Size(208, 20)
        Me.txtParmDisplay.TabIndex = 17
        '
        'Label24
        '
        Me.Label24.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(242, 52)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(41, 13)
        Me.Label24.TabIndex = 106
        Me.Label24.Text = "Display"
        '
        'txtParmName
        '
        Me.txtParmName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParmName.Enabled = False
        Me.txtParmName.Location = New System.Drawing.Point(242, 29)
        Me.txtParmName.Name = "txtParmName"
        Me.txtParmName.Size = New System.Drawing.Size(208, 20)
        Me.txtParmName.TabIndex = 16
        '
        'Label25
        '
        Me.Label25.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(242, 12)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(35, 13)
        Me.Label25.TabIndex = 104
        Me.Label25.Text = "Name"
        '
        'Label21
        '
        Me.Label21.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label21.Location = New System.Drawing.Point(690, 13)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(218, 73)
        Me.Label21.TabIndex = 103
        Me.Label21.Text = "*NOTE:  The fields below are included for future compatibility should branching " & _
            "manual function workflow become supported.  Currently, changing these values will" & _
            " not alter behavior."
        '
        'txtSpawnTriggerType
        '
        Me.txtSpawnTriggerType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSpawnTriggerType.Enabled = False
        Me.txtSpawnTriggerType.Location = New System.Drawing.Point(690, 147)
        Me.txtSpawnTriggerType.Name = "txtSpawnTriggerType"
        Me.txtSpawnTriggerType.Size = New System.Drawing.Size(217, 20)
        Me.txtSpawnTriggerType.TabIndex = 26
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(690, 130)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 101
        Me.Label17.Text = "Trigger Type"
        '
        'txtSpawnTriggerValue
        '
        Me.txtSpawnTriggerValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSpawnTriggerValue.Enabled = False
        Me.txtSpawnTriggerValue.Location = New System.Drawing.Point(690, 186)
        Me.txtSpawnTriggerValue.Name = "txtSpawnTriggerValue"
        Me.txtSpawnTriggerValue.Size = New System.Drawing.Size(217, 20)
        Me.txtSpawnTriggerValue.TabIndex = 27
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(690, 170)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 13)
        Me.Label18.TabIndex = 99
        Me.Label18.Text = "Trigger Value"
        '
        'txtSpawnTrigger
        '
        Me.txtSpawnTrigger.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSpawnTrigger.Enabled = False
        Me.txtSpawnTrigger.Location = New System.Drawing.Point(690, 107)
        Me.txtSpawnTrigger.Name = "txtSpawnTrigger"
        Me.txtSpawnTrigger.Size = New System.Drawing.Size(218, 20)
        Me.txtSpawnTrigger.TabIndex = 25
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(690, 91)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(40, 13)
        Me.Label19.TabIndex = 97
        Me.Label19.Text = "Trigger"
        '
        'lvSpawned
        '
        Me.lvSpawned.AllowDrop = True
        Me.lvSpawned.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSpawned.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11})
        Me.lvSpawned.Enabled = False
        Me.lvSpawned.FullRowSelect = True
        Me.lvSpawned.HideSelection = False
        Me.lvSpawned.Location = New System.Drawing.Point(456, 29)
        Me.lvSpawned.Name = "lvSpawned"
        Me.lvSpawned.Size = New System.Drawing.Size(228, 218)
        Me.lvSpawned.TabIndex = 24
        Me.lvSpawned.UseCompatibleStateImageBehavior = False
        Me.lvSpawned.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Name"
        Me.ColumnHeader11.Width = 213
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(454, 13)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(106, 13)
        Me.Label16.TabIndex = 73
        Me.Label16.Text = "Spawned Operations"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lvOperationFields
        '
        Me.lvOperationFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvOperationFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvOperationFields.Enabled = False
        Me.lvOperationFields.FullRowSelect = True
        Me.lvOperationFields.HideSelection = False
        Me.lvOperationFields.Location = New System.Drawing.Point(6, 29)
        Me.lvOperationFields.Name = "lvOperationFields"
        Me.lvOperationFields.Size = New System.Drawing.Size(228, 346)
        Me.lvOperationFields.TabIndex = 15
        Me.lvOperationFields.UseCompatibleStateImageBehavior = False
        Me.lvOperationFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 158
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Direction"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 13)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "Operation Fields"
        '
        'mnuPopUp
        '
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(61, 4)
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(819, 681)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(114, 23)
        Me.cmdSave.TabIndex = 28
        Me.cmdSave.Text = "Save All"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'AdministrationManualOperation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(949, 711)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lvOperations)
        Me.Controls.Add(Me.lvSequence)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimumSize = New System.Drawing.Size(965, 750)
        Me.Name = "AdministrationManualOperation"
        Me.Text = "Manual Operations"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvSequence As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvOperations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cboTriggerType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTriggerValue As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTrigger As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvOperationFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lvTables As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lvWriteGroups As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lvWriteTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lvReadGroups As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lvReadTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtSpawnTriggerValue As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtSpawnTrigger As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lvSpawned As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtSpawnTriggerType As System.Windows.Forms.TextBox
    Friend WithEvents txtParmSource As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtParmDestination As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtParmDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtParmName As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cboParmDirection As System.Windows.Forms.ComboBox
    Friend WithEvents cboParmRequired As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cboParmDataType As System.Windows.Forms.ComboBox
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cboParmLookupList As System.Windows.Forms.ComboBox
    Friend WithEvents txtSpecificScreen As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
