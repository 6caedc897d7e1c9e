<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Rule_UpdateForm_Remote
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
        Me.SaveBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.GeneralPage = New System.Windows.Forms.TabPage
        Me.OptionComboBox = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TypeComboBox = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.EnabledCkB = New System.Windows.Forms.CheckBox
        Me.OneShotCkB = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.DescriptionTB = New System.Windows.Forms.TextBox
        Me.NameTB = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.RulePage = New System.Windows.Forms.TabPage
        Me.ModeToggleBtn = New System.Windows.Forms.Button
        Me.SimpleModePanel = New System.Windows.Forms.Panel
        Me.LessFieldsBtn = New System.Windows.Forms.Button
        Me.EvalTB = New System.Windows.Forms.TextBox
        Me.MoreFieldsBtn = New System.Windows.Forms.Button
        Me.OperatorCB = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SimpleRuleStartTB = New System.Windows.Forms.TextBox
        Me.AdvancedModePanel = New System.Windows.Forms.Panel
        Me.AdvancedTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MailPage = New System.Windows.Forms.TabPage
        Me.AddAddressBtn = New System.Windows.Forms.Button
        Me.RemoveMailBtn = New System.Windows.Forms.Button
        Me.SingleAddressTB = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.MailList = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.AddressGroupList = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.MessageTB = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lvValues = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.AliasLV = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Label11 = New System.Windows.Forms.Label
        Me.lDataSourceListViewLabel = New System.Windows.Forms.Label
        Me.lvDataSources = New System.Windows.Forms.ListView
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ValuesLabel = New System.Windows.Forms.Label
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TabControl1.SuspendLayout()
        Me.GeneralPage.SuspendLayout()
        Me.RulePage.SuspendLayout()
        Me.SimpleModePanel.SuspendLayout()
        Me.AdvancedModePanel.SuspendLayout()
        Me.MailPage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveBtn
        '
        Me.SaveBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveBtn.Location = New System.Drawing.Point(1123, 543)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 0
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.Location = New System.Drawing.Point(1042, 543)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.GeneralPage)
        Me.TabControl1.Controls.Add(Me.RulePage)
        Me.TabControl1.Controls.Add(Me.MailPage)
        Me.TabControl1.Location = New System.Drawing.Point(13, 13)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(912, 524)
        Me.TabControl1.TabIndex = 2
        '
        'GeneralPage
        '
        Me.GeneralPage.Controls.Add(Me.OptionComboBox)
        Me.GeneralPage.Controls.Add(Me.Label10)
        Me.GeneralPage.Controls.Add(Me.TypeComboBox)
        Me.GeneralPage.Controls.Add(Me.Label9)
        Me.GeneralPage.Controls.Add(Me.EnabledCkB)
        Me.GeneralPage.Controls.Add(Me.OneShotCkB)
        Me.GeneralPage.Controls.Add(Me.Label8)
        Me.GeneralPage.Controls.Add(Me.DescriptionTB)
        Me.GeneralPage.Controls.Add(Me.NameTB)
        Me.GeneralPage.Controls.Add(Me.Label1)
        Me.GeneralPage.Location = New System.Drawing.Point(4, 22)
        Me.GeneralPage.Name = "GeneralPage"
        Me.GeneralPage.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralPage.Size = New System.Drawing.Size(904, 498)
        Me.GeneralPage.TabIndex = 0
        Me.GeneralPage.Text = "General"
        Me.GeneralPage.UseVisualStyleBackColor = True
        '
        'OptionComboBox
        '
        Me.OptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptionComboBox.FormattingEnabled = True
        Me.OptionComboBox.Location = New System.Drawing.Point(5, 269)
        Me.OptionComboBox.Name = "OptionComboBox"
        Me.OptionComboBox.Size = New System.Drawing.Size(121, 21)
        Me.OptionComboBox.TabIndex = 39
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(2, 252)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Choice Options:"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(5, 228)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(121, 21)
        Me.TypeComboBox.TabIndex = 37
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(2, 211)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 13)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Grouping:"
        '
        'EnabledCkB
        '
        Me.EnabledCkB.AutoSize = True
        Me.EnabledCkB.Location = New System.Drawing.Point(3, 168)
        Me.EnabledCkB.Name = "EnabledCkB"
        Me.EnabledCkB.Size = New System.Drawing.Size(65, 17)
        Me.EnabledCkB.TabIndex = 35
        Me.EnabledCkB.Text = "Enabled"
        Me.EnabledCkB.UseVisualStyleBackColor = True
        '
        'OneShotCkB
        '
        Me.OneShotCkB.AutoSize = True
        Me.OneShotCkB.Location = New System.Drawing.Point(3, 189)
        Me.OneShotCkB.Name = "OneShotCkB"
        Me.OneShotCkB.Size = New System.Drawing.Size(71, 17)
        Me.OneShotCkB.TabIndex = 34
        Me.OneShotCkB.Text = "One Shot"
        Me.OneShotCkB.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Description:"
        '
        'DescriptionTB
        '
        Me.DescriptionTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionTB.Location = New System.Drawing.Point(5, 65)
        Me.DescriptionTB.Multiline = True
        Me.DescriptionTB.Name = "DescriptionTB"
        Me.DescriptionTB.Size = New System.Drawing.Size(533, 97)
        Me.DescriptionTB.TabIndex = 32
        '
        'NameTB
        '
        Me.NameTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameTB.Location = New System.Drawing.Point(5, 20)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(533, 26)
        Me.NameTB.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Name:"
        '
        'RulePage
        '
        Me.RulePage.Controls.Add(Me.ModeToggleBtn)
        Me.RulePage.Controls.Add(Me.SimpleModePanel)
        Me.RulePage.Controls.Add(Me.AdvancedModePanel)
        Me.RulePage.Location = New System.Drawing.Point(4, 22)
        Me.RulePage.Name = "RulePage"
        Me.RulePage.Padding = New System.Windows.Forms.Padding(3)
        Me.RulePage.Size = New System.Drawing.Size(904, 498)
        Me.RulePage.TabIndex = 1
        Me.RulePage.Text = "Rule"
        Me.RulePage.UseVisualStyleBackColor = True
        '
        'ModeToggleBtn
        '
        Me.ModeToggleBtn.Location = New System.Drawing.Point(427, 472)
        Me.ModeToggleBtn.Name = "ModeToggleBtn"
        Me.ModeToggleBtn.Size = New System.Drawing.Size(75, 23)
        Me.ModeToggleBtn.TabIndex = 8
        Me.ModeToggleBtn.TabStop = False
        Me.ModeToggleBtn.Text = "Advanced"
        Me.ModeToggleBtn.UseVisualStyleBackColor = True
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
        Me.SimpleModePanel.Location = New System.Drawing.Point(6, 6)
        Me.SimpleModePanel.Name = "SimpleModePanel"
        Me.SimpleModePanel.Size = New System.Drawing.Size(892, 457)
        Me.SimpleModePanel.TabIndex = 6
        '
        'LessFieldsBtn
        '
        Me.LessFieldsBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LessFieldsBtn.Location = New System.Drawing.Point(366, 431)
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
        Me.MoreFieldsBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoreFieldsBtn.Location = New System.Drawing.Point(466, 431)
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
        'AdvancedModePanel
        '
        Me.AdvancedModePanel.Controls.Add(Me.AdvancedTB)
        Me.AdvancedModePanel.Controls.Add(Me.Label2)
        Me.AdvancedModePanel.Location = New System.Drawing.Point(7, 6)
        Me.AdvancedModePanel.Name = "AdvancedModePanel"
        Me.AdvancedModePanel.Size = New System.Drawing.Size(891, 460)
        Me.AdvancedModePanel.TabIndex = 7
        '
        'AdvancedTB
        '
        Me.AdvancedTB.Location = New System.Drawing.Point(7, 21)
        Me.AdvancedTB.Multiline = True
        Me.AdvancedTB.Name = "AdvancedTB"
        Me.AdvancedTB.Size = New System.Drawing.Size(874, 436)
        Me.AdvancedTB.TabIndex = 0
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
        'MailPage
        '
        Me.MailPage.Controls.Add(Me.AddAddressBtn)
        Me.MailPage.Controls.Add(Me.RemoveMailBtn)
        Me.MailPage.Controls.Add(Me.SingleAddressTB)
        Me.MailPage.Controls.Add(Me.Label6)
        Me.MailPage.Controls.Add(Me.MailList)
        Me.MailPage.Controls.Add(Me.Label4)
        Me.MailPage.Controls.Add(Me.AddressGroupList)
        Me.MailPage.Controls.Add(Me.Label5)
        Me.MailPage.Controls.Add(Me.Label7)
        Me.MailPage.Controls.Add(Me.MessageTB)
        Me.MailPage.Location = New System.Drawing.Point(4, 22)
        Me.MailPage.Name = "MailPage"
        Me.MailPage.Size = New System.Drawing.Size(904, 498)
        Me.MailPage.TabIndex = 2
        Me.MailPage.Text = "Mail"
        Me.MailPage.UseVisualStyleBackColor = True
        '
        'AddAddressBtn
        '
        Me.AddAddressBtn.Location = New System.Drawing.Point(178, 461)
        Me.AddAddressBtn.Name = "AddAddressBtn"
        Me.AddAddressBtn.Size = New System.Drawing.Size(75, 23)
        Me.AddAddressBtn.TabIndex = 32
        Me.AddAddressBtn.Text = "Add"
        Me.AddAddressBtn.UseVisualStyleBackColor = True
        '
        'RemoveMailBtn
        '
        Me.RemoveMailBtn.Location = New System.Drawing.Point(178, 439)
        Me.RemoveMailBtn.Name = "RemoveMailBtn"
        Me.RemoveMailBtn.Size = New System.Drawing.Size(75, 23)
        Me.RemoveMailBtn.TabIndex = 30
        Me.RemoveMailBtn.TabStop = False
        Me.RemoveMailBtn.Text = "Remove"
        Me.RemoveMailBtn.UseVisualStyleBackColor = True
        '
        'SingleAddressTB
        '
        Me.SingleAddressTB.Location = New System.Drawing.Point(6, 464)
        Me.SingleAddressTB.Name = "SingleAddressTB"
        Me.SingleAddressTB.Size = New System.Drawing.Size(166, 20)
        Me.SingleAddressTB.TabIndex = 31
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 447)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Add Address:"
        '
        'MailList
        '
        Me.MailList.FormattingEnabled = True
        Me.MailList.Location = New System.Drawing.Point(6, 303)
        Me.MailList.Name = "MailList"
        Me.MailList.Size = New System.Drawing.Size(247, 134)
        Me.MailList.TabIndex = 28
        Me.MailList.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 287)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Mail List:"
        '
        'AddressGroupList
        '
        Me.AddressGroupList.FormattingEnabled = True
        Me.AddressGroupList.Location = New System.Drawing.Point(259, 303)
        Me.AddressGroupList.Name = "AddressGroupList"
        Me.AddressGroupList.Size = New System.Drawing.Size(247, 186)
        Me.AddressGroupList.TabIndex = 27
        Me.AddressGroupList.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(259, 287)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Address Groups:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Message:"
        '
        'MessageTB
        '
        Me.MessageTB.Location = New System.Drawing.Point(3, 19)
        Me.MessageTB.Multiline = True
        Me.MessageTB.Name = "MessageTB"
        Me.MessageTB.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageTB.Size = New System.Drawing.Size(898, 181)
        Me.MessageTB.TabIndex = 24
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.lvValues)
        Me.Panel1.Controls.Add(Me.AliasLV)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.lDataSourceListViewLabel)
        Me.Panel1.Controls.Add(Me.lvDataSources)
        Me.Panel1.Controls.Add(Me.ValuesLabel)
        Me.Panel1.Location = New System.Drawing.Point(931, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(267, 520)
        Me.Panel1.TabIndex = 3
        '
        'lvValues
        '
        Me.lvValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvValues.FullRowSelect = True
        Me.lvValues.HideSelection = False
        Me.lvValues.Location = New System.Drawing.Point(2, 117)
        Me.lvValues.MultiSelect = False
        Me.lvValues.Name = "lvValues"
        Me.lvValues.Size = New System.Drawing.Size(262, 209)
        Me.lvValues.TabIndex = 50
        Me.lvValues.TabStop = False
        Me.lvValues.UseCompatibleStateImageBehavior = False
        Me.lvValues.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "DataSource"
        Me.ColumnHeader3.Width = 70
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Tag"
        Me.ColumnHeader4.Width = 130
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Value"
        Me.ColumnHeader5.Width = 58
        '
        'AliasLV
        '
        Me.AliasLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.AliasLV.FullRowSelect = True
        Me.AliasLV.HideSelection = False
        Me.AliasLV.Location = New System.Drawing.Point(2, 346)
        Me.AliasLV.MultiSelect = False
        Me.AliasLV.Name = "AliasLV"
        Me.AliasLV.Size = New System.Drawing.Size(262, 171)
        Me.AliasLV.TabIndex = 49
        Me.AliasLV.UseCompatibleStateImageBehavior = False
        Me.AliasLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Alias"
        Me.ColumnHeader1.Width = 136
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Tag"
        Me.ColumnHeader2.Width = 122
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 329)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(43, 13)
        Me.Label11.TabIndex = 48
        Me.Label11.Text = "Aliases:"
        '
        'lDataSourceListViewLabel
        '
        Me.lDataSourceListViewLabel.AutoSize = True
        Me.lDataSourceListViewLabel.Location = New System.Drawing.Point(3, 0)
        Me.lDataSourceListViewLabel.Name = "lDataSourceListViewLabel"
        Me.lDataSourceListViewLabel.Size = New System.Drawing.Size(75, 13)
        Me.lDataSourceListViewLabel.TabIndex = 46
        Me.lDataSourceListViewLabel.Text = "Data Sources:"
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(2, 19)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(262, 79)
        Me.lvDataSources.TabIndex = 45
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
        'ValuesLabel
        '
        Me.ValuesLabel.AutoSize = True
        Me.ValuesLabel.Location = New System.Drawing.Point(2, 101)
        Me.ValuesLabel.Name = "ValuesLabel"
        Me.ValuesLabel.Size = New System.Drawing.Size(102, 13)
        Me.ValuesLabel.TabIndex = 44
        Me.ValuesLabel.Text = "DataSource Values:"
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
        'Rule_UpdateForm_Remote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1210, 578)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Name = "Rule_UpdateForm_Remote"
        Me.Text = "Rule_UpdateForm_Remote"
        Me.TabControl1.ResumeLayout(False)
        Me.GeneralPage.ResumeLayout(False)
        Me.GeneralPage.PerformLayout()
        Me.RulePage.ResumeLayout(False)
        Me.SimpleModePanel.ResumeLayout(False)
        Me.SimpleModePanel.PerformLayout()
        Me.AdvancedModePanel.ResumeLayout(False)
        Me.AdvancedModePanel.PerformLayout()
        Me.MailPage.ResumeLayout(False)
        Me.MailPage.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GeneralPage As System.Windows.Forms.TabPage
    Friend WithEvents RulePage As System.Windows.Forms.TabPage
    Friend WithEvents MailPage As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AliasLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lDataSourceListViewLabel As System.Windows.Forms.Label
    Friend WithEvents lvDataSources As System.Windows.Forms.ListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents ValuesLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionTB As System.Windows.Forms.TextBox
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents EnabledCkB As System.Windows.Forms.CheckBox
    Friend WithEvents OneShotCkB As System.Windows.Forms.CheckBox
    Friend WithEvents SimpleModePanel As System.Windows.Forms.Panel
    Friend WithEvents LessFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents EvalTB As System.Windows.Forms.TextBox
    Friend WithEvents MoreFieldsBtn As System.Windows.Forms.Button
    Friend WithEvents OperatorCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SimpleRuleStartTB As System.Windows.Forms.TextBox
    Friend WithEvents AdvancedModePanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AdvancedTB As System.Windows.Forms.TextBox
    Friend WithEvents ModeToggleBtn As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MessageTB As System.Windows.Forms.TextBox
    Friend WithEvents AddAddressBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveMailBtn As System.Windows.Forms.Button
    Friend WithEvents SingleAddressTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MailList As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AddressGroupList As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lvValues As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
