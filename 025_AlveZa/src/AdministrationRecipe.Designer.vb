<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationRecipe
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboLookupField = New System.Windows.Forms.ComboBox()
        Me.cboTriggerField = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lvField = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuField = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVerifyDestinations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTagBlock = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuReplaceErase = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvRecipe = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuRecipe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddRecipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyRecipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfdfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteRecipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdDeleteField = New System.Windows.Forms.Button()
        Me.cmdEditField = New System.Windows.Forms.Button()
        Me.cmdAddField = New System.Windows.Forms.Button()
        Me.cmdAddRecipe = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdDeleteRecipe = New System.Windows.Forms.Button()
        Me.txtXAMLFile = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkShowToUser = New System.Windows.Forms.CheckBox()
        Me.cmdQuickXAML = New System.Windows.Forms.Button()
        Me.cboKeyComponentMaster = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdSetText = New System.Windows.Forms.Button()
        Me.chkRequiresRevisions = New System.Windows.Forms.CheckBox()
        Me.ViewBtn = New System.Windows.Forms.Button()
        Me.mnuField.SuspendLayout()
        Me.mnuRecipe.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 191)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(13, 208)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(249, 20)
        Me.txtName.TabIndex = 2
        '
        'txtDisplay
        '
        Me.txtDisplay.Enabled = False
        Me.txtDisplay.Location = New System.Drawing.Point(13, 248)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.Size = New System.Drawing.Size(249, 20)
        Me.txtDisplay.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 231)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Display"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 271)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Table"
        '
        'cboTable
        '
        Me.cboTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTable.Enabled = False
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Location = New System.Drawing.Point(12, 287)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(249, 21)
        Me.cboTable.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 311)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Lookup Field"
        '
        'cboLookupField
        '
        Me.cboLookupField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLookupField.Enabled = False
        Me.cboLookupField.FormattingEnabled = True
        Me.cboLookupField.Location = New System.Drawing.Point(13, 327)
        Me.cboLookupField.Name = "cboLookupField"
        Me.cboLookupField.Size = New System.Drawing.Size(249, 21)
        Me.cboLookupField.TabIndex = 5
        '
        'cboTriggerField
        '
        Me.cboTriggerField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerField.Enabled = False
        Me.cboTriggerField.FormattingEnabled = True
        Me.cboTriggerField.Location = New System.Drawing.Point(12, 446)
        Me.cboTriggerField.Name = "cboTriggerField"
        Me.cboTriggerField.Size = New System.Drawing.Size(500, 21)
        Me.cboTriggerField.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 430)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Trigger Field"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(271, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(154, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Recipe Fields (Mapped to PLC)"
        '
        'lvField
        '
        Me.lvField.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4})
        Me.lvField.ContextMenuStrip = Me.mnuField
        Me.lvField.Enabled = False
        Me.lvField.FullRowSelect = True
        Me.lvField.HideSelection = False
        Me.lvField.Location = New System.Drawing.Point(274, 29)
        Me.lvField.Name = "lvField"
        Me.lvField.Size = New System.Drawing.Size(662, 358)
        Me.lvField.TabIndex = 21
        Me.lvField.UseCompatibleStateImageBehavior = False
        Me.lvField.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Source"
        Me.ColumnHeader1.Width = 175
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Destination"
        Me.ColumnHeader2.Width = 296
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Description"
        Me.ColumnHeader4.Width = 174
        '
        'mnuField
        '
        Me.mnuField.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddField, Me.mnuEditField, Me.mnuVerifyDestinations, Me.mnuTagBlock, Me.XxxToolStripMenuItem, Me.mnuReplaceErase, Me.AsdfToolStripMenuItem, Me.mnuDeleteField})
        Me.mnuField.Name = "mnuRecipe"
        Me.mnuField.Size = New System.Drawing.Size(232, 148)
        '
        'mnuAddField
        '
        Me.mnuAddField.Name = "mnuAddField"
        Me.mnuAddField.Size = New System.Drawing.Size(231, 22)
        Me.mnuAddField.Text = "Add"
        '
        'mnuEditField
        '
        Me.mnuEditField.Name = "mnuEditField"
        Me.mnuEditField.Size = New System.Drawing.Size(231, 22)
        Me.mnuEditField.Text = "Edit"
        '
        'mnuVerifyDestinations
        '
        Me.mnuVerifyDestinations.Name = "mnuVerifyDestinations"
        Me.mnuVerifyDestinations.Size = New System.Drawing.Size(231, 22)
        Me.mnuVerifyDestinations.Text = "Verify Destinations"
        '
        'mnuTagBlock
        '
        Me.mnuTagBlock.Name = "mnuTagBlock"
        Me.mnuTagBlock.Size = New System.Drawing.Size(231, 22)
        Me.mnuTagBlock.Text = "Import from Tag Block"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(228, 6)
        '
        'mnuReplaceErase
        '
        Me.mnuReplaceErase.Name = "mnuReplaceErase"
        Me.mnuReplaceErase.Size = New System.Drawing.Size(231, 22)
        Me.mnuReplaceErase.Text = "Multi-Replace / Erase"
        '
        'AsdfToolStripMenuItem
        '
        Me.AsdfToolStripMenuItem.Name = "AsdfToolStripMenuItem"
        Me.AsdfToolStripMenuItem.Size = New System.Drawing.Size(228, 6)
        '
        'mnuDeleteField
        '
        Me.mnuDeleteField.Name = "mnuDeleteField"
        Me.mnuDeleteField.Size = New System.Drawing.Size(231, 22)
        Me.mnuDeleteField.Text = "Delete"
        '
        'lvRecipe
        '
        Me.lvRecipe.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvRecipe.ContextMenuStrip = Me.mnuRecipe
        Me.lvRecipe.FullRowSelect = True
        Me.lvRecipe.HideSelection = False
        Me.lvRecipe.Location = New System.Drawing.Point(12, 29)
        Me.lvRecipe.Name = "lvRecipe"
        Me.lvRecipe.Size = New System.Drawing.Size(249, 159)
        Me.lvRecipe.TabIndex = 1
        Me.lvRecipe.UseCompatibleStateImageBehavior = False
        Me.lvRecipe.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Recipe"
        Me.ColumnHeader3.Width = 238
        '
        'mnuRecipe
        '
        Me.mnuRecipe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddRecipe, Me.mnuCopyRecipe, Me.AsdfdfToolStripMenuItem, Me.mnuDeleteRecipe})
        Me.mnuRecipe.Name = "mnuRecipe"
        Me.mnuRecipe.Size = New System.Drawing.Size(124, 76)
        '
        'mnuAddRecipe
        '
        Me.mnuAddRecipe.Name = "mnuAddRecipe"
        Me.mnuAddRecipe.Size = New System.Drawing.Size(123, 22)
        Me.mnuAddRecipe.Text = "Add"
        '
        'mnuCopyRecipe
        '
        Me.mnuCopyRecipe.Name = "mnuCopyRecipe"
        Me.mnuCopyRecipe.Size = New System.Drawing.Size(123, 22)
        Me.mnuCopyRecipe.Text = "Copy"
        '
        'AsdfdfToolStripMenuItem
        '
        Me.AsdfdfToolStripMenuItem.Name = "AsdfdfToolStripMenuItem"
        Me.AsdfdfToolStripMenuItem.Size = New System.Drawing.Size(120, 6)
        '
        'mnuDeleteRecipe
        '
        Me.mnuDeleteRecipe.Name = "mnuDeleteRecipe"
        Me.mnuDeleteRecipe.Size = New System.Drawing.Size(123, 22)
        Me.mnuDeleteRecipe.Text = "Delete"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Recipes"
        '
        'cmdDeleteField
        '
        Me.cmdDeleteField.Location = New System.Drawing.Point(689, 444)
        Me.cmdDeleteField.Name = "cmdDeleteField"
        Me.cmdDeleteField.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteField.TabIndex = 18
        Me.cmdDeleteField.Text = "Delete"
        Me.cmdDeleteField.UseVisualStyleBackColor = True
        '
        'cmdEditField
        '
        Me.cmdEditField.Location = New System.Drawing.Point(608, 444)
        Me.cmdEditField.Name = "cmdEditField"
        Me.cmdEditField.Size = New System.Drawing.Size(75, 23)
        Me.cmdEditField.TabIndex = 17
        Me.cmdEditField.Text = "Edit"
        Me.cmdEditField.UseVisualStyleBackColor = True
        '
        'cmdAddField
        '
        Me.cmdAddField.Location = New System.Drawing.Point(527, 444)
        Me.cmdAddField.Name = "cmdAddField"
        Me.cmdAddField.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddField.TabIndex = 16
        Me.cmdAddField.Text = "Add"
        Me.cmdAddField.UseVisualStyleBackColor = True
        '
        'cmdAddRecipe
        '
        Me.cmdAddRecipe.Location = New System.Drawing.Point(12, 502)
        Me.cmdAddRecipe.Name = "cmdAddRecipe"
        Me.cmdAddRecipe.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddRecipe.TabIndex = 13
        Me.cmdAddRecipe.Text = "Add"
        Me.cmdAddRecipe.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(596, 502)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(168, 23)
        Me.cmdSave.TabIndex = 19
        Me.cmdSave.Text = "Save Recipe File"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdDeleteRecipe
        '
        Me.cmdDeleteRecipe.Location = New System.Drawing.Point(93, 502)
        Me.cmdDeleteRecipe.Name = "cmdDeleteRecipe"
        Me.cmdDeleteRecipe.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteRecipe.TabIndex = 14
        Me.cmdDeleteRecipe.Text = "Delete"
        Me.cmdDeleteRecipe.UseVisualStyleBackColor = True
        '
        'txtXAMLFile
        '
        Me.txtXAMLFile.Enabled = False
        Me.txtXAMLFile.Location = New System.Drawing.Point(12, 367)
        Me.txtXAMLFile.Name = "txtXAMLFile"
        Me.txtXAMLFile.Size = New System.Drawing.Size(156, 20)
        Me.txtXAMLFile.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 351)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "XAML File Name"
        '
        'chkShowToUser
        '
        Me.chkShowToUser.AutoSize = True
        Me.chkShowToUser.Location = New System.Drawing.Point(12, 473)
        Me.chkShowToUser.Name = "chkShowToUser"
        Me.chkShowToUser.Size = New System.Drawing.Size(159, 17)
        Me.chkShowToUser.TabIndex = 12
        Me.chkShowToUser.Text = "Display In Recipe Interfaces"
        Me.chkShowToUser.UseVisualStyleBackColor = True
        '
        'cmdQuickXAML
        '
        Me.cmdQuickXAML.Location = New System.Drawing.Point(274, 473)
        Me.cmdQuickXAML.Name = "cmdQuickXAML"
        Me.cmdQuickXAML.Size = New System.Drawing.Size(238, 52)
        Me.cmdQuickXAML.TabIndex = 15
        Me.cmdQuickXAML.Text = "QuickXAML"
        Me.cmdQuickXAML.UseVisualStyleBackColor = True
        '
        'cboKeyComponentMaster
        '
        Me.cboKeyComponentMaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKeyComponentMaster.Enabled = False
        Me.cboKeyComponentMaster.FormattingEnabled = True
        Me.cboKeyComponentMaster.Location = New System.Drawing.Point(12, 406)
        Me.cboKeyComponentMaster.Name = "cboKeyComponentMaster"
        Me.cboKeyComponentMaster.Size = New System.Drawing.Size(249, 21)
        Me.cboKeyComponentMaster.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 390)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(117, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Key Component Master"
        '
        'cmdSetText
        '
        Me.cmdSetText.Location = New System.Drawing.Point(174, 366)
        Me.cmdSetText.Name = "cmdSetText"
        Me.cmdSetText.Size = New System.Drawing.Size(26, 21)
        Me.cmdSetText.TabIndex = 7
        Me.cmdSetText.Text = "..."
        Me.cmdSetText.UseVisualStyleBackColor = True
        '
        'chkRequiresRevisions
        '
        Me.chkRequiresRevisions.AutoSize = True
        Me.chkRequiresRevisions.Enabled = False
        Me.chkRequiresRevisions.Location = New System.Drawing.Point(274, 409)
        Me.chkRequiresRevisions.Name = "chkRequiresRevisions"
        Me.chkRequiresRevisions.Size = New System.Drawing.Size(143, 17)
        Me.chkRequiresRevisions.TabIndex = 10
        Me.chkRequiresRevisions.Text = "Requires Revision Notes"
        Me.chkRequiresRevisions.UseVisualStyleBackColor = True
        '
        'ViewBtn
        '
        Me.ViewBtn.Location = New System.Drawing.Point(205, 366)
        Me.ViewBtn.Name = "ViewBtn"
        Me.ViewBtn.Size = New System.Drawing.Size(60, 21)
        Me.ViewBtn.TabIndex = 8
        Me.ViewBtn.TabStop = False
        Me.ViewBtn.Text = "View"
        Me.ViewBtn.UseVisualStyleBackColor = True
        '
        'AdministrationRecipe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(948, 536)
        Me.Controls.Add(Me.ViewBtn)
        Me.Controls.Add(Me.chkRequiresRevisions)
        Me.Controls.Add(Me.cmdSetText)
        Me.Controls.Add(Me.cboKeyComponentMaster)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cmdQuickXAML)
        Me.Controls.Add(Me.chkShowToUser)
        Me.Controls.Add(Me.txtXAMLFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdDeleteRecipe)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddRecipe)
        Me.Controls.Add(Me.cmdAddField)
        Me.Controls.Add(Me.cmdEditField)
        Me.Controls.Add(Me.cmdDeleteField)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvRecipe)
        Me.Controls.Add(Me.lvField)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboTriggerField)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboLookupField)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboTable)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDisplay)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationRecipe"
        Me.Text = "AdministrationRecipe"
        Me.mnuField.ResumeLayout(False)
        Me.mnuRecipe.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboLookupField As System.Windows.Forms.ComboBox
    Friend WithEvents cboTriggerField As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lvField As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvRecipe As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteField As System.Windows.Forms.Button
    Friend WithEvents cmdEditField As System.Windows.Forms.Button
    Friend WithEvents cmdAddField As System.Windows.Forms.Button
    Friend WithEvents cmdAddRecipe As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuRecipe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddRecipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteRecipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdDeleteRecipe As System.Windows.Forms.Button
    Friend WithEvents txtXAMLFile As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkShowToUser As System.Windows.Forms.CheckBox
    Friend WithEvents mnuField As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AsdfToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdQuickXAML As System.Windows.Forms.Button
    Friend WithEvents mnuCopyRecipe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AsdfdfToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVerifyDestinations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboKeyComponentMaster As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents mnuTagBlock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSetText As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuReplaceErase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkRequiresRevisions As System.Windows.Forms.CheckBox
    Friend WithEvents ViewBtn As System.Windows.Forms.Button
End Class
