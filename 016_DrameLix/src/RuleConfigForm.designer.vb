<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleConfigForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleConfigForm))
        Me.RulesLV = New System.Windows.Forms.ListView()
        Me.NameColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RuleColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EnabledColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RulesLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.OptionComboBox = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DescriptionTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.EnabledCkB = New System.Windows.Forms.CheckBox()
        Me.OneShotCkB = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MessageTB = New System.Windows.Forms.TextBox()
        Me.SimpleModePanel = New System.Windows.Forms.Panel()
        Me.LessFieldsBtn = New System.Windows.Forms.Button()
        Me.EvalTB = New System.Windows.Forms.TextBox()
        Me.MoreFieldsBtn = New System.Windows.Forms.Button()
        Me.OperatorCB = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SimpleRuleStartTB = New System.Windows.Forms.TextBox()
        Me.AddAddressBtn = New System.Windows.Forms.Button()
        Me.RemoveMailBtn = New System.Windows.Forms.Button()
        Me.SingleAddressTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MailList = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.ModeToggleBtn = New System.Windows.Forms.Button()
        Me.NameTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AdvancedModePanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AdvancedTB = New System.Windows.Forms.TextBox()
        Me.ValuesLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AddressGroupList = New System.Windows.Forms.ListBox()
        Me.DoneBtn = New System.Windows.Forms.Button()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.lDataSourceListViewLabel = New System.Windows.Forms.Label()
        Me.lvDataSources = New System.Windows.Forms.ListView()
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DataSourcePLCValueMonitor1 = New DrameLix.DataSourcePLCValueMonitor()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.AliasLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.SimpleModePanel.SuspendLayout()
        Me.AdvancedModePanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RulesLV
        '
        Me.RulesLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.RuleColumn, Me.EnabledColumn})
        Me.RulesLV.Location = New System.Drawing.Point(13, 29)
        Me.RulesLV.MultiSelect = False
        Me.RulesLV.Name = "RulesLV"
        Me.RulesLV.Size = New System.Drawing.Size(247, 629)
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
        Me.Panel1.Controls.Add(Me.OptionComboBox)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.TypeComboBox)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.DescriptionTB)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.ClearBtn)
        Me.Panel1.Controls.Add(Me.EnabledCkB)
        Me.Panel1.Controls.Add(Me.OneShotCkB)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.MessageTB)
        Me.Panel1.Controls.Add(Me.SimpleModePanel)
        Me.Panel1.Controls.Add(Me.AddAddressBtn)
        Me.Panel1.Controls.Add(Me.RemoveMailBtn)
        Me.Panel1.Controls.Add(Me.SingleAddressTB)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.MailList)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.SaveBtn)
        Me.Panel1.Controls.Add(Me.ModeToggleBtn)
        Me.Panel1.Controls.Add(Me.NameTB)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.AdvancedModePanel)
        Me.Panel1.Location = New System.Drawing.Point(267, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(861, 661)
        Me.Panel1.TabIndex = 2
        '
        'OptionComboBox
        '
        Me.OptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptionComboBox.FormattingEnabled = True
        Me.OptionComboBox.Location = New System.Drawing.Point(221, 635)
        Me.OptionComboBox.Name = "OptionComboBox"
        Me.OptionComboBox.Size = New System.Drawing.Size(121, 21)
        Me.OptionComboBox.TabIndex = 32
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(218, 618)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Choice Options:"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(90, 634)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(121, 21)
        Me.TypeComboBox.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(87, 617)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 13)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Grouping:"
        '
        'DescriptionTB
        '
        Me.DescriptionTB.Location = New System.Drawing.Point(325, 4)
        Me.DescriptionTB.Multiline = True
        Me.DescriptionTB.Name = "DescriptionTB"
        Me.DescriptionTB.Size = New System.Drawing.Size(533, 37)
        Me.DescriptionTB.TabIndex = 28
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(255, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Description:"
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(695, 634)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearBtn.TabIndex = 26
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'EnabledCkB
        '
        Me.EnabledCkB.AutoSize = True
        Me.EnabledCkB.Location = New System.Drawing.Point(9, 640)
        Me.EnabledCkB.Name = "EnabledCkB"
        Me.EnabledCkB.Size = New System.Drawing.Size(65, 17)
        Me.EnabledCkB.TabIndex = 24
        Me.EnabledCkB.Text = "Enabled"
        Me.EnabledCkB.UseVisualStyleBackColor = True
        '
        'OneShotCkB
        '
        Me.OneShotCkB.AutoSize = True
        Me.OneShotCkB.Location = New System.Drawing.Point(9, 617)
        Me.OneShotCkB.Name = "OneShotCkB"
        Me.OneShotCkB.Size = New System.Drawing.Size(71, 17)
        Me.OneShotCkB.TabIndex = 23
        Me.OneShotCkB.Text = "One Shot"
        Me.OneShotCkB.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 414)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Message:"
        '
        'MessageTB
        '
        Me.MessageTB.Location = New System.Drawing.Point(9, 430)
        Me.MessageTB.Multiline = True
        Me.MessageTB.Name = "MessageTB"
        Me.MessageTB.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageTB.Size = New System.Drawing.Size(590, 181)
        Me.MessageTB.TabIndex = 22
        '
        'SimpleModePanel
        '
        Me.SimpleModePanel.AutoScroll = True
        Me.SimpleModePanel.Controls.Add(Me.LessFieldsBtn)
        Me.SimpleModePanel.Controls.Add(Me.EvalTB)
        Me.SimpleModePanel.Controls.Add(Me.MoreFieldsBtn)
        Me.SimpleModePanel.Controls.Add(Me.OperatorCB)
        Me.SimpleModePanel.Controls.Add(Me.Label3)
        Me.SimpleModePanel.Controls.Add(Me.SimpleRuleStartTB)
        Me.SimpleModePanel.Location = New System.Drawing.Point(3, 47)
        Me.SimpleModePanel.Name = "SimpleModePanel"
        Me.SimpleModePanel.Size = New System.Drawing.Size(855, 228)
        Me.SimpleModePanel.TabIndex = 4
        '
        'LessFieldsBtn
        '
        Me.LessFieldsBtn.Location = New System.Drawing.Point(366, 202)
        Me.LessFieldsBtn.Name = "LessFieldsBtn"
        Me.LessFieldsBtn.Size = New System.Drawing.Size(75, 23)
        Me.LessFieldsBtn.TabIndex = 19
        Me.LessFieldsBtn.Text = "Less"
        Me.LessFieldsBtn.UseVisualStyleBackColor = True
        '
        'EvalTB
        '
        Me.EvalTB.Location = New System.Drawing.Point(478, 21)
        Me.EvalTB.Name = "EvalTB"
        Me.EvalTB.Size = New System.Drawing.Size(365, 20)
        Me.EvalTB.TabIndex = 5
        '
        'MoreFieldsBtn
        '
        Me.MoreFieldsBtn.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.MoreFieldsBtn.Location = New System.Drawing.Point(447, 202)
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
        Me.OperatorCB.Location = New System.Drawing.Point(421, 20)
        Me.OperatorCB.Name = "OperatorCB"
        Me.OperatorCB.Size = New System.Drawing.Size(51, 21)
        Me.OperatorCB.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Rule:"
        '
        'SimpleRuleStartTB
        '
        Me.SimpleRuleStartTB.Location = New System.Drawing.Point(4, 20)
        Me.SimpleRuleStartTB.Name = "SimpleRuleStartTB"
        Me.SimpleRuleStartTB.Size = New System.Drawing.Size(411, 20)
        Me.SimpleRuleStartTB.TabIndex = 1
        '
        'AddAddressBtn
        '
        Me.AddAddressBtn.Location = New System.Drawing.Point(777, 588)
        Me.AddAddressBtn.Name = "AddAddressBtn"
        Me.AddAddressBtn.Size = New System.Drawing.Size(75, 23)
        Me.AddAddressBtn.TabIndex = 21
        Me.AddAddressBtn.Text = "Add"
        Me.AddAddressBtn.UseVisualStyleBackColor = True
        '
        'RemoveMailBtn
        '
        Me.RemoveMailBtn.Location = New System.Drawing.Point(777, 566)
        Me.RemoveMailBtn.Name = "RemoveMailBtn"
        Me.RemoveMailBtn.Size = New System.Drawing.Size(75, 23)
        Me.RemoveMailBtn.TabIndex = 10
        Me.RemoveMailBtn.TabStop = False
        Me.RemoveMailBtn.Text = "Remove"
        Me.RemoveMailBtn.UseVisualStyleBackColor = True
        '
        'SingleAddressTB
        '
        Me.SingleAddressTB.Location = New System.Drawing.Point(605, 591)
        Me.SingleAddressTB.Name = "SingleAddressTB"
        Me.SingleAddressTB.Size = New System.Drawing.Size(166, 20)
        Me.SingleAddressTB.TabIndex = 20
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(613, 574)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Add Address:"
        '
        'MailList
        '
        Me.MailList.FormattingEnabled = True
        Me.MailList.Location = New System.Drawing.Point(605, 430)
        Me.MailList.Name = "MailList"
        Me.MailList.Size = New System.Drawing.Size(247, 134)
        Me.MailList.TabIndex = 7
        Me.MailList.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(610, 414)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Mail List:"
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(776, 634)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 25
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'ModeToggleBtn
        '
        Me.ModeToggleBtn.Location = New System.Drawing.Point(614, 634)
        Me.ModeToggleBtn.Name = "ModeToggleBtn"
        Me.ModeToggleBtn.Size = New System.Drawing.Size(75, 23)
        Me.ModeToggleBtn.TabIndex = 2
        Me.ModeToggleBtn.TabStop = False
        Me.ModeToggleBtn.Text = "Advanced"
        Me.ModeToggleBtn.UseVisualStyleBackColor = True
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(3, 21)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(248, 20)
        Me.NameTB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'AdvancedModePanel
        '
        Me.AdvancedModePanel.Controls.Add(Me.Label2)
        Me.AdvancedModePanel.Controls.Add(Me.AdvancedTB)
        Me.AdvancedModePanel.Location = New System.Drawing.Point(4, 47)
        Me.AdvancedModePanel.Name = "AdvancedModePanel"
        Me.AdvancedModePanel.Size = New System.Drawing.Size(854, 256)
        Me.AdvancedModePanel.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Rule:"
        '
        'AdvancedTB
        '
        Me.AdvancedTB.Location = New System.Drawing.Point(7, 21)
        Me.AdvancedTB.Multiline = True
        Me.AdvancedTB.Name = "AdvancedTB"
        Me.AdvancedTB.Size = New System.Drawing.Size(839, 232)
        Me.AdvancedTB.TabIndex = 0
        '
        'ValuesLabel
        '
        Me.ValuesLabel.AutoSize = True
        Me.ValuesLabel.Location = New System.Drawing.Point(1134, 114)
        Me.ValuesLabel.Name = "ValuesLabel"
        Me.ValuesLabel.Size = New System.Drawing.Size(102, 13)
        Me.ValuesLabel.TabIndex = 4
        Me.ValuesLabel.Text = "DataSource Values:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1134, 443)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Address Groups:"
        '
        'AddressGroupList
        '
        Me.AddressGroupList.FormattingEnabled = True
        Me.AddressGroupList.Location = New System.Drawing.Point(1134, 459)
        Me.AddressGroupList.Name = "AddressGroupList"
        Me.AddressGroupList.Size = New System.Drawing.Size(247, 186)
        Me.AddressGroupList.TabIndex = 6
        Me.AddressGroupList.TabStop = False
        '
        'DoneBtn
        '
        Me.DoneBtn.Location = New System.Drawing.Point(1309, 666)
        Me.DoneBtn.Name = "DoneBtn"
        Me.DoneBtn.Size = New System.Drawing.Size(75, 23)
        Me.DoneBtn.TabIndex = 7
        Me.DoneBtn.Text = "Done"
        Me.DoneBtn.UseVisualStyleBackColor = True
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(185, 663)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 41
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'lDataSourceListViewLabel
        '
        Me.lDataSourceListViewLabel.AutoSize = True
        Me.lDataSourceListViewLabel.Location = New System.Drawing.Point(1135, 13)
        Me.lDataSourceListViewLabel.Name = "lDataSourceListViewLabel"
        Me.lDataSourceListViewLabel.Size = New System.Drawing.Size(75, 13)
        Me.lDataSourceListViewLabel.TabIndex = 10
        Me.lDataSourceListViewLabel.Text = "Data Sources:"
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(1134, 32)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(247, 79)
        Me.lvDataSources.TabIndex = 9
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
        'DataSourcePLCValueMonitor1
        '
        Me.DataSourcePLCValueMonitor1.DataSource = Nothing
        Me.DataSourcePLCValueMonitor1.Location = New System.Drawing.Point(1134, 131)
        Me.DataSourcePLCValueMonitor1.Name = "DataSourcePLCValueMonitor1"
        Me.DataSourcePLCValueMonitor1.Size = New System.Drawing.Size(247, 204)
        Me.DataSourcePLCValueMonitor1.TabIndex = 11
        Me.DataSourcePLCValueMonitor1.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(1138, 342)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(43, 13)
        Me.Label11.TabIndex = 42
        Me.Label11.Text = "Aliases:"
        '
        'AliasLV
        '
        Me.AliasLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.AliasLV.FullRowSelect = True
        Me.AliasLV.HideSelection = False
        Me.AliasLV.Location = New System.Drawing.Point(1134, 359)
        Me.AliasLV.MultiSelect = False
        Me.AliasLV.Name = "AliasLV"
        Me.AliasLV.Size = New System.Drawing.Size(247, 81)
        Me.AliasLV.TabIndex = 43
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
        'RuleConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1387, 702)
        Me.Controls.Add(Me.AliasLV)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DataSourcePLCValueMonitor1)
        Me.Controls.Add(Me.lDataSourceListViewLabel)
        Me.Controls.Add(Me.lvDataSources)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.DoneBtn)
        Me.Controls.Add(Me.AddressGroupList)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ValuesLabel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RulesLabel)
        Me.Controls.Add(Me.RulesLV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RuleConfigForm"
        Me.Text = "frmRuleDesigner"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SimpleModePanel.ResumeLayout(False)
        Me.SimpleModePanel.PerformLayout()
        Me.AdvancedModePanel.ResumeLayout(False)
        Me.AdvancedModePanel.PerformLayout()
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
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ValuesLabel As System.Windows.Forms.Label
    Friend WithEvents SimpleModePanel As System.Windows.Forms.Panel
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents ModeToggleBtn As System.Windows.Forms.Button
    Friend WithEvents MoreFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SimpleRuleStartTB As System.Windows.Forms.TextBox
    Friend WithEvents AdvancedModePanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AdvancedTB As System.Windows.Forms.TextBox
    Friend WithEvents AddAddressBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveMailBtn As System.Windows.Forms.Button
    Friend WithEvents SingleAddressTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MailList As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AddressGroupList As System.Windows.Forms.ListBox
    Friend WithEvents EnabledCkB As System.Windows.Forms.CheckBox
    Friend WithEvents OneShotCkB As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MessageTB As System.Windows.Forms.TextBox
    Friend WithEvents DoneBtn As System.Windows.Forms.Button
    Friend WithEvents EvalTB As System.Windows.Forms.TextBox
    Friend WithEvents OperatorCB As System.Windows.Forms.ComboBox
    Friend WithEvents LessFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents lDataSourceListViewLabel As System.Windows.Forms.Label
    Friend WithEvents lvDataSources As System.Windows.Forms.ListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents DataSourcePLCValueMonitor1 As DataSourcePLCValueMonitor
    Friend WithEvents OptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents AliasLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
