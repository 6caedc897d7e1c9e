<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleConfigForm_LowRes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleConfigForm_LowRes))
        Me.RulesLV = New System.Windows.Forms.ListView()
        Me.NameColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RuleColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EnabledColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RulesLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.OptionComboBox = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.EnabledCkB = New System.Windows.Forms.CheckBox()
        Me.OneShotCkB = New System.Windows.Forms.CheckBox()
        Me.DescriptionTB = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.NameTB = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ValuesLabel = New System.Windows.Forms.Label()
        Me.SimpleModePanel = New System.Windows.Forms.Panel()
        Me.LessFieldsBtn = New System.Windows.Forms.Button()
        Me.EvalTB = New System.Windows.Forms.TextBox()
        Me.MoreFieldsBtn = New System.Windows.Forms.Button()
        Me.OperatorCB = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SimpleRuleStartTB = New System.Windows.Forms.TextBox()
        Me.AliasLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lDataSourceListViewLabel = New System.Windows.Forms.Label()
        Me.lvDataSources = New System.Windows.Forms.ListView()
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ModeToggleBtn = New System.Windows.Forms.Button()
        Me.AdvancedModePanel = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.AdvancedTB = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.AddressGroupList = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MessageTB = New System.Windows.Forms.TextBox()
        Me.AddAddressBtn = New System.Windows.Forms.Button()
        Me.RemoveMailBtn = New System.Windows.Forms.Button()
        Me.SingleAddressTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MailList = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.DoneBtn = New System.Windows.Forms.Button()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataSourcePLCValueMonitor1 = New DrameLix.DataSourcePLCValueMonitor()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SimpleModePanel.SuspendLayout()
        Me.AdvancedModePanel.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RulesLV
        '
        Me.RulesLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.RuleColumn, Me.EnabledColumn})
        Me.RulesLV.Location = New System.Drawing.Point(13, 29)
        Me.RulesLV.MultiSelect = False
        Me.RulesLV.Name = "RulesLV"
        Me.RulesLV.Size = New System.Drawing.Size(247, 524)
        Me.RulesLV.TabIndex = 40
        Me.RulesLV.UseCompatibleStateImageBehavior = False
        Me.RulesLV.View = System.Windows.Forms.View.Details
        '
        'NameColumn
        '
        Me.NameColumn.Text = "Name"
        Me.NameColumn.Width = 80
        '
        'RuleColumn
        '
        Me.RuleColumn.Text = "Rule"
        Me.RuleColumn.Width = 109
        '
        'EnabledColumn
        '
        Me.EnabledColumn.Text = "Enabled"
        Me.EnabledColumn.Width = 54
        '
        'RulesLabel
        '
        Me.RulesLabel.AutoSize = True
        Me.RulesLabel.Location = New System.Drawing.Point(13, 13)
        Me.RulesLabel.Name = "RulesLabel"
        Me.RulesLabel.Size = New System.Drawing.Size(97, 13)
        Me.RulesLabel.TabIndex = 1
        Me.RulesLabel.Text = "DataSource Rules:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ClearBtn)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Controls.Add(Me.SaveBtn)
        Me.Panel1.Location = New System.Drawing.Point(267, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(685, 524)
        Me.Panel1.TabIndex = 2
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(526, 495)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearBtn.TabIndex = 26
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(684, 489)
        Me.TabControl1.TabIndex = 44
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(676, 463)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.OptionComboBox)
        Me.Panel2.Controls.Add(Me.Label12)
        Me.Panel2.Controls.Add(Me.TypeComboBox)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.EnabledCkB)
        Me.Panel2.Controls.Add(Me.OneShotCkB)
        Me.Panel2.Controls.Add(Me.DescriptionTB)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.NameTB)
        Me.Panel2.Controls.Add(Me.Label19)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(676, 467)
        Me.Panel2.TabIndex = 3
        '
        'OptionComboBox
        '
        Me.OptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptionComboBox.FormattingEnabled = True
        Me.OptionComboBox.Location = New System.Drawing.Point(7, 230)
        Me.OptionComboBox.Name = "OptionComboBox"
        Me.OptionComboBox.Size = New System.Drawing.Size(121, 21)
        Me.OptionComboBox.TabIndex = 38
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(4, 213)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 13)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "Choice Options:"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(7, 189)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(121, 21)
        Me.TypeComboBox.TabIndex = 36
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 172)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 35
        Me.Label13.Text = "Grouping:"
        '
        'EnabledCkB
        '
        Me.EnabledCkB.AutoSize = True
        Me.EnabledCkB.Location = New System.Drawing.Point(7, 129)
        Me.EnabledCkB.Name = "EnabledCkB"
        Me.EnabledCkB.Size = New System.Drawing.Size(65, 17)
        Me.EnabledCkB.TabIndex = 34
        Me.EnabledCkB.Text = "Enabled"
        Me.EnabledCkB.UseVisualStyleBackColor = True
        '
        'OneShotCkB
        '
        Me.OneShotCkB.AutoSize = True
        Me.OneShotCkB.Location = New System.Drawing.Point(7, 152)
        Me.OneShotCkB.Name = "OneShotCkB"
        Me.OneShotCkB.Size = New System.Drawing.Size(71, 17)
        Me.OneShotCkB.TabIndex = 33
        Me.OneShotCkB.Text = "One Shot"
        Me.OneShotCkB.UseVisualStyleBackColor = True
        '
        'DescriptionTB
        '
        Me.DescriptionTB.Location = New System.Drawing.Point(7, 60)
        Me.DescriptionTB.Multiline = True
        Me.DescriptionTB.Name = "DescriptionTB"
        Me.DescriptionTB.Size = New System.Drawing.Size(360, 63)
        Me.DescriptionTB.TabIndex = 28
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 13)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "Description:"
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(7, 21)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(360, 20)
        Me.NameTB.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Name:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(676, 463)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Rule"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DataSourcePLCValueMonitor1)
        Me.Panel3.Controls.Add(Me.ValuesLabel)
        Me.Panel3.Controls.Add(Me.SimpleModePanel)
        Me.Panel3.Controls.Add(Me.AliasLV)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.lDataSourceListViewLabel)
        Me.Panel3.Controls.Add(Me.lvDataSources)
        Me.Panel3.Controls.Add(Me.ModeToggleBtn)
        Me.Panel3.Controls.Add(Me.AdvancedModePanel)
        Me.Panel3.Location = New System.Drawing.Point(3, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(667, 451)
        Me.Panel3.TabIndex = 3
        '
        'ValuesLabel
        '
        Me.ValuesLabel.AutoSize = True
        Me.ValuesLabel.Location = New System.Drawing.Point(252, 237)
        Me.ValuesLabel.Name = "ValuesLabel"
        Me.ValuesLabel.Size = New System.Drawing.Size(102, 13)
        Me.ValuesLabel.TabIndex = 46
        Me.ValuesLabel.Text = "DataSource Values:"
        '
        'SimpleModePanel
        '
        Me.SimpleModePanel.AutoScroll = True
        Me.SimpleModePanel.Controls.Add(Me.LessFieldsBtn)
        Me.SimpleModePanel.Controls.Add(Me.EvalTB)
        Me.SimpleModePanel.Controls.Add(Me.MoreFieldsBtn)
        Me.SimpleModePanel.Controls.Add(Me.OperatorCB)
        Me.SimpleModePanel.Controls.Add(Me.Label8)
        Me.SimpleModePanel.Controls.Add(Me.SimpleRuleStartTB)
        Me.SimpleModePanel.Location = New System.Drawing.Point(3, 3)
        Me.SimpleModePanel.Name = "SimpleModePanel"
        Me.SimpleModePanel.Size = New System.Drawing.Size(664, 231)
        Me.SimpleModePanel.TabIndex = 4
        '
        'LessFieldsBtn
        '
        Me.LessFieldsBtn.Location = New System.Drawing.Point(254, 42)
        Me.LessFieldsBtn.Name = "LessFieldsBtn"
        Me.LessFieldsBtn.Size = New System.Drawing.Size(75, 23)
        Me.LessFieldsBtn.TabIndex = 19
        Me.LessFieldsBtn.Text = "Less"
        Me.LessFieldsBtn.UseVisualStyleBackColor = True
        '
        'EvalTB
        '
        Me.EvalTB.Location = New System.Drawing.Point(357, 20)
        Me.EvalTB.Name = "EvalTB"
        Me.EvalTB.Size = New System.Drawing.Size(290, 20)
        Me.EvalTB.TabIndex = 5
        '
        'MoreFieldsBtn
        '
        Me.MoreFieldsBtn.Location = New System.Drawing.Point(335, 42)
        Me.MoreFieldsBtn.Name = "MoreFieldsBtn"
        Me.MoreFieldsBtn.Size = New System.Drawing.Size(76, 23)
        Me.MoreFieldsBtn.TabIndex = 18
        Me.MoreFieldsBtn.Text = "More"
        Me.MoreFieldsBtn.UseVisualStyleBackColor = True
        '
        'OperatorCB
        '
        Me.OperatorCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCB.FormattingEnabled = True
        Me.OperatorCB.Location = New System.Drawing.Point(300, 19)
        Me.OperatorCB.Name = "OperatorCB"
        Me.OperatorCB.Size = New System.Drawing.Size(51, 21)
        Me.OperatorCB.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Rule:"
        '
        'SimpleRuleStartTB
        '
        Me.SimpleRuleStartTB.Location = New System.Drawing.Point(4, 20)
        Me.SimpleRuleStartTB.Name = "SimpleRuleStartTB"
        Me.SimpleRuleStartTB.Size = New System.Drawing.Size(290, 20)
        Me.SimpleRuleStartTB.TabIndex = 1
        '
        'AliasLV
        '
        Me.AliasLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.AliasLV.FullRowSelect = True
        Me.AliasLV.HideSelection = False
        Me.AliasLV.Location = New System.Drawing.Point(0, 355)
        Me.AliasLV.MultiSelect = False
        Me.AliasLV.Name = "AliasLV"
        Me.AliasLV.Size = New System.Drawing.Size(247, 81)
        Me.AliasLV.TabIndex = 45
        Me.AliasLV.UseCompatibleStateImageBehavior = False
        Me.AliasLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Alias"
        Me.ColumnHeader1.Width = 121
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Tag"
        Me.ColumnHeader2.Width = 122
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 338)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(43, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "Aliases:"
        '
        'lDataSourceListViewLabel
        '
        Me.lDataSourceListViewLabel.AutoSize = True
        Me.lDataSourceListViewLabel.Location = New System.Drawing.Point(4, 237)
        Me.lDataSourceListViewLabel.Name = "lDataSourceListViewLabel"
        Me.lDataSourceListViewLabel.Size = New System.Drawing.Size(75, 13)
        Me.lDataSourceListViewLabel.TabIndex = 12
        Me.lDataSourceListViewLabel.Text = "Data Sources:"
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(3, 256)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(247, 79)
        Me.lvDataSources.TabIndex = 11
        Me.lvDataSources.TabStop = False
        Me.lvDataSources.UseCompatibleStateImageBehavior = False
        Me.lvDataSources.View = System.Windows.Forms.View.Details
        '
        'DataSourceName
        '
        Me.DataSourceName.Text = "DataSource Name:"
        Me.DataSourceName.Width = 123
        '
        'Active
        '
        Me.Active.Text = "Active"
        Me.Active.Width = 50
        '
        'Connected
        '
        Me.Connected.Text = "Connected"
        Me.Connected.Width = 70
        '
        'ModeToggleBtn
        '
        Me.ModeToggleBtn.Location = New System.Drawing.Point(589, 240)
        Me.ModeToggleBtn.Name = "ModeToggleBtn"
        Me.ModeToggleBtn.Size = New System.Drawing.Size(75, 23)
        Me.ModeToggleBtn.TabIndex = 2
        Me.ModeToggleBtn.TabStop = False
        Me.ModeToggleBtn.Text = "Advanced"
        Me.ModeToggleBtn.UseVisualStyleBackColor = True
        '
        'AdvancedModePanel
        '
        Me.AdvancedModePanel.Controls.Add(Me.Label15)
        Me.AdvancedModePanel.Controls.Add(Me.AdvancedTB)
        Me.AdvancedModePanel.Location = New System.Drawing.Point(4, 15)
        Me.AdvancedModePanel.Name = "AdvancedModePanel"
        Me.AdvancedModePanel.Size = New System.Drawing.Size(658, 219)
        Me.AdvancedModePanel.TabIndex = 5
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(4, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(32, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Rule:"
        '
        'AdvancedTB
        '
        Me.AdvancedTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.AdvancedTB.Location = New System.Drawing.Point(7, 21)
        Me.AdvancedTB.Multiline = True
        Me.AdvancedTB.Name = "AdvancedTB"
        Me.AdvancedTB.Size = New System.Drawing.Size(648, 191)
        Me.AdvancedTB.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.AddressGroupList)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.MessageTB)
        Me.TabPage3.Controls.Add(Me.AddAddressBtn)
        Me.TabPage3.Controls.Add(Me.RemoveMailBtn)
        Me.TabPage3.Controls.Add(Me.SingleAddressTB)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.MailList)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(676, 463)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Mail"
        '
        'AddressGroupList
        '
        Me.AddressGroupList.FormattingEnabled = True
        Me.AddressGroupList.Location = New System.Drawing.Point(261, 219)
        Me.AddressGroupList.Name = "AddressGroupList"
        Me.AddressGroupList.Size = New System.Drawing.Size(247, 186)
        Me.AddressGroupList.TabIndex = 32
        Me.AddressGroupList.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(261, 203)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Address Groups:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Message:"
        '
        'MessageTB
        '
        Me.MessageTB.Location = New System.Drawing.Point(8, 19)
        Me.MessageTB.Multiline = True
        Me.MessageTB.Name = "MessageTB"
        Me.MessageTB.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageTB.Size = New System.Drawing.Size(590, 181)
        Me.MessageTB.TabIndex = 30
        '
        'AddAddressBtn
        '
        Me.AddAddressBtn.Location = New System.Drawing.Point(180, 377)
        Me.AddAddressBtn.Name = "AddAddressBtn"
        Me.AddAddressBtn.Size = New System.Drawing.Size(75, 23)
        Me.AddAddressBtn.TabIndex = 29
        Me.AddAddressBtn.Text = "Add"
        Me.AddAddressBtn.UseVisualStyleBackColor = True
        '
        'RemoveMailBtn
        '
        Me.RemoveMailBtn.Location = New System.Drawing.Point(180, 355)
        Me.RemoveMailBtn.Name = "RemoveMailBtn"
        Me.RemoveMailBtn.Size = New System.Drawing.Size(75, 23)
        Me.RemoveMailBtn.TabIndex = 26
        Me.RemoveMailBtn.TabStop = False
        Me.RemoveMailBtn.Text = "Remove"
        Me.RemoveMailBtn.UseVisualStyleBackColor = True
        '
        'SingleAddressTB
        '
        Me.SingleAddressTB.Location = New System.Drawing.Point(8, 380)
        Me.SingleAddressTB.Name = "SingleAddressTB"
        Me.SingleAddressTB.Size = New System.Drawing.Size(166, 20)
        Me.SingleAddressTB.TabIndex = 28
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 363)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Add Address:"
        '
        'MailList
        '
        Me.MailList.FormattingEnabled = True
        Me.MailList.Location = New System.Drawing.Point(8, 219)
        Me.MailList.Name = "MailList"
        Me.MailList.Size = New System.Drawing.Size(247, 134)
        Me.MailList.TabIndex = 24
        Me.MailList.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 203)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Mail List:"
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(607, 495)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 25
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'DoneBtn
        '
        Me.DoneBtn.Location = New System.Drawing.Point(877, 559)
        Me.DoneBtn.Name = "DoneBtn"
        Me.DoneBtn.Size = New System.Drawing.Size(75, 23)
        Me.DoneBtn.TabIndex = 7
        Me.DoneBtn.Text = "Done"
        Me.DoneBtn.UseVisualStyleBackColor = True
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(185, 559)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 41
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 26)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'DataSourcePLCValueMonitor1
        '
        Me.DataSourcePLCValueMonitor1.DataSource = Nothing
        Me.DataSourcePLCValueMonitor1.Location = New System.Drawing.Point(252, 254)
        Me.DataSourcePLCValueMonitor1.Name = "DataSourcePLCValueMonitor1"
        Me.DataSourcePLCValueMonitor1.Size = New System.Drawing.Size(331, 182)
        Me.DataSourcePLCValueMonitor1.TabIndex = 47
        Me.DataSourcePLCValueMonitor1.TabStop = False
        '
        'RuleConfigForm_LowRes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 593)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.DoneBtn)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RulesLabel)
        Me.Controls.Add(Me.RulesLV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RuleConfigForm_LowRes"
        Me.Text = "frmRuleDesigner"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.SimpleModePanel.ResumeLayout(False)
        Me.SimpleModePanel.PerformLayout()
        Me.AdvancedModePanel.ResumeLayout(False)
        Me.AdvancedModePanel.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RulesLV As System.Windows.Forms.ListView
    Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents RuleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents EnabledColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents RulesLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents DoneBtn As System.Windows.Forms.Button
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents OptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents EnabledCkB As System.Windows.Forms.CheckBox
    Friend WithEvents OneShotCkB As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionTB As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents SimpleModePanel As System.Windows.Forms.Panel
    Friend WithEvents LessFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents EvalTB As System.Windows.Forms.TextBox
    Friend WithEvents MoreFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents OperatorCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SimpleRuleStartTB As System.Windows.Forms.TextBox
    Friend WithEvents ModeToggleBtn As System.Windows.Forms.Button
    Friend WithEvents AdvancedModePanel As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents AdvancedTB As System.Windows.Forms.TextBox
    Friend WithEvents DataSourcePLCValueMonitor1 As DrameLix.DataSourcePLCValueMonitor
    Friend WithEvents ValuesLabel As System.Windows.Forms.Label
    Friend WithEvents AliasLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lDataSourceListViewLabel As System.Windows.Forms.Label
    Friend WithEvents lvDataSources As System.Windows.Forms.ListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents AddressGroupList As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MessageTB As System.Windows.Forms.TextBox
    Friend WithEvents AddAddressBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveMailBtn As System.Windows.Forms.Button
    Friend WithEvents SingleAddressTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MailList As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
