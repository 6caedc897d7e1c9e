<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationScannerConfiguration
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
        Me.lvItem = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuItem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenInValidatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvValidation = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuValidation = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.FunctionListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtStop = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.cboShowManual = New System.Windows.Forms.ComboBox()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cboSubstringType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtBranchCondition = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.mnuItem.SuspendLayout()
        Me.mnuValidation.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvItem
        '
        Me.lvItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader5, Me.ColumnHeader2})
        Me.lvItem.ContextMenuStrip = Me.mnuItem
        Me.lvItem.FullRowSelect = True
        Me.lvItem.HideSelection = False
        Me.lvItem.Location = New System.Drawing.Point(18, 38)
        Me.lvItem.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lvItem.Name = "lvItem"
        Me.lvItem.Size = New System.Drawing.Size(420, 178)
        Me.lvItem.TabIndex = 1
        Me.lvItem.UseCompatibleStateImageBehavior = False
        Me.lvItem.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 126
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Display"
        Me.ColumnHeader5.Width = 67
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 81
        '
        'mnuItem
        '
        Me.mnuItem.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.mnuItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewItem, Me.OpenInValidatorToolStripMenuItem, Me.mnuDeleteItem})
        Me.mnuItem.Name = "mnuItem"
        Me.mnuItem.Size = New System.Drawing.Size(223, 100)
        '
        'mnuNewItem
        '
        Me.mnuNewItem.Name = "mnuNewItem"
        Me.mnuNewItem.Size = New System.Drawing.Size(222, 32)
        Me.mnuNewItem.Text = "New"
        '
        'OpenInValidatorToolStripMenuItem
        '
        Me.OpenInValidatorToolStripMenuItem.Name = "OpenInValidatorToolStripMenuItem"
        Me.OpenInValidatorToolStripMenuItem.Size = New System.Drawing.Size(222, 32)
        Me.OpenInValidatorToolStripMenuItem.Text = "Open in Validator"
        '
        'mnuDeleteItem
        '
        Me.mnuDeleteItem.Name = "mnuDeleteItem"
        Me.mnuDeleteItem.Size = New System.Drawing.Size(222, 32)
        Me.mnuDeleteItem.Text = "Delete"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Scan Items"
        '
        'lvValidation
        '
        Me.lvValidation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvValidation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvValidation.ContextMenuStrip = Me.mnuValidation
        Me.lvValidation.Enabled = False
        Me.lvValidation.FullRowSelect = True
        Me.lvValidation.HideSelection = False
        Me.lvValidation.LabelEdit = True
        Me.lvValidation.Location = New System.Drawing.Point(458, 38)
        Me.lvValidation.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lvValidation.Name = "lvValidation"
        Me.lvValidation.Size = New System.Drawing.Size(583, 735)
        Me.lvValidation.TabIndex = 12
        Me.lvValidation.UseCompatibleStateImageBehavior = False
        Me.lvValidation.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Rule"
        Me.ColumnHeader3.Width = 291
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Action"
        Me.ColumnHeader4.Width = 78
        '
        'mnuValidation
        '
        Me.mnuValidation.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.mnuValidation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewRule, Me.mnuDeleteRule, Me.XxToolStripMenuItem, Me.FunctionListToolStripMenuItem})
        Me.mnuValidation.Name = "mnuItem"
        Me.mnuValidation.Size = New System.Drawing.Size(184, 106)
        '
        'mnuNewRule
        '
        Me.mnuNewRule.Name = "mnuNewRule"
        Me.mnuNewRule.Size = New System.Drawing.Size(183, 32)
        Me.mnuNewRule.Text = "New"
        '
        'mnuDeleteRule
        '
        Me.mnuDeleteRule.Name = "mnuDeleteRule"
        Me.mnuDeleteRule.Size = New System.Drawing.Size(183, 32)
        Me.mnuDeleteRule.Text = "Delete"
        '
        'XxToolStripMenuItem
        '
        Me.XxToolStripMenuItem.Name = "XxToolStripMenuItem"
        Me.XxToolStripMenuItem.Size = New System.Drawing.Size(180, 6)
        '
        'FunctionListToolStripMenuItem
        '
        Me.FunctionListToolStripMenuItem.Name = "FunctionListToolStripMenuItem"
        Me.FunctionListToolStripMenuItem.Size = New System.Drawing.Size(183, 32)
        Me.FunctionListToolStripMenuItem.Text = "Function List"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(453, 14)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Validation Criteria"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(18, 250)
        Me.txtName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(420, 26)
        Me.txtName.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 224)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 20)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Name"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 407)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Source"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(226, 696)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 20)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Stop Index"
        '
        'txtStop
        '
        Me.txtStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtStop.Enabled = False
        Me.txtStop.Location = New System.Drawing.Point(226, 720)
        Me.txtStop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStop.Name = "txtStop"
        Me.txtStop.Size = New System.Drawing.Size(202, 26)
        Me.txtStop.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(286, 756)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 20)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Show Manual"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 756)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 20)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Length"
        '
        'txtLength
        '
        Me.txtLength.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtLength.Enabled = False
        Me.txtLength.Location = New System.Drawing.Point(18, 785)
        Me.txtLength.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(264, 26)
        Me.txtLength.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 696)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 20)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Start Index"
        '
        'txtStart
        '
        Me.txtStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtStart.Enabled = False
        Me.txtStart.Location = New System.Drawing.Point(18, 720)
        Me.txtStart.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(202, 26)
        Me.txtStart.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 344)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 20)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Type"
        '
        'cboType
        '
        Me.cboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Enabled = False
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {"Incoming", "Outgoing", "Branch", "Conditional_Incoming"})
        Me.cboType.Location = New System.Drawing.Point(18, 370)
        Me.cboType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(420, 28)
        Me.cboType.TabIndex = 4
        '
        'cboShowManual
        '
        Me.cboShowManual.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboShowManual.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShowManual.Enabled = False
        Me.cboShowManual.FormattingEnabled = True
        Me.cboShowManual.Items.AddRange(New Object() {"True", "False"})
        Me.cboShowManual.Location = New System.Drawing.Point(291, 785)
        Me.cboShowManual.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboShowManual.Name = "cboShowManual"
        Me.cboShowManual.Size = New System.Drawing.Size(138, 28)
        Me.cboShowManual.TabIndex = 11
        '
        'cboSource
        '
        Me.cboSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.Enabled = False
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(18, 431)
        Me.cboSource.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(420, 28)
        Me.cboSource.TabIndex = 5
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(819, 780)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(224, 35)
        Me.cmdSave.TabIndex = 13
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cboSubstringType
        '
        Me.cboSubstringType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSubstringType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubstringType.Enabled = False
        Me.cboSubstringType.FormattingEnabled = True
        Me.cboSubstringType.Location = New System.Drawing.Point(18, 493)
        Me.cboSubstringType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboSubstringType.Name = "cboSubstringType"
        Me.cboSubstringType.Size = New System.Drawing.Size(420, 28)
        Me.cboSubstringType.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 468)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(115, 20)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Substring Type"
        '
        'txtBranchCondition
        '
        Me.txtBranchCondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBranchCondition.Enabled = False
        Me.txtBranchCondition.Location = New System.Drawing.Point(18, 554)
        Me.txtBranchCondition.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtBranchCondition.Multiline = True
        Me.txtBranchCondition.Name = "txtBranchCondition"
        Me.txtBranchCondition.Size = New System.Drawing.Size(420, 135)
        Me.txtBranchCondition.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 530)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(288, 20)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Branch Conditional / Concatenation List"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(586, 780)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(224, 35)
        Me.Button1.TabIndex = 27
        Me.Button1.TabStop = False
        Me.Button1.Text = "Set to Serial/Model Defaults"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtDisplay
        '
        Me.txtDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplay.Enabled = False
        Me.txtDisplay.Location = New System.Drawing.Point(18, 308)
        Me.txtDisplay.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.Size = New System.Drawing.Size(420, 26)
        Me.txtDisplay.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(14, 284)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 20)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "Display"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(430, 785)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(154, 20)
        Me.LinkLabel1.TabIndex = 30
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "SubString Functions"
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(227, 221)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(156, 24)
        Me.CheckBox1.TabIndex = 31
        Me.CheckBox1.Text = "Force Early Scan"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'AdministrationScannerConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1060, 827)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.txtDisplay)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtBranchCondition)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cboSubstringType)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.cboShowManual)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.txtLength)
        Me.Controls.Add(Me.txtStart)
        Me.Controls.Add(Me.txtStop)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lvValidation)
        Me.Controls.Add(Me.lvItem)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "AdministrationScannerConfiguration"
        Me.Text = "AdministrationScannerConfiguration"
        Me.mnuItem.ResumeLayout(False)
        Me.mnuValidation.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvItem As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvValidation As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtStop As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents cboShowManual As System.Windows.Forms.ComboBox
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents mnuItem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuValidation As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cboSubstringType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtBranchCondition As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FunctionListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents OpenInValidatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
