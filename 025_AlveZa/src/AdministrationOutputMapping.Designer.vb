<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationOutputMapping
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
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdAddOutputMapping = New System.Windows.Forms.Button()
        Me.cmdAddField = New System.Windows.Forms.Button()
        Me.cmdEditField = New System.Windows.Forms.Button()
        Me.cmdDeleteField = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvOutput = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuOutput = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfdfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvField = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditField = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAppend = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrepend = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVerifyFields = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTagBlock = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdFromScratch = New System.Windows.Forms.Button()
        Me.mnuOutput.SuspendLayout()
        Me.mnuFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(96, 309)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(168, 23)
        Me.cmdSave.TabIndex = 37
        Me.cmdSave.Text = "Save Output Mapping File"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdAddOutputMapping
        '
        Me.cmdAddOutputMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddOutputMapping.Location = New System.Drawing.Point(15, 309)
        Me.cmdAddOutputMapping.Name = "cmdAddOutputMapping"
        Me.cmdAddOutputMapping.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddOutputMapping.TabIndex = 36
        Me.cmdAddOutputMapping.Text = "Add"
        Me.cmdAddOutputMapping.UseVisualStyleBackColor = True
        '
        'cmdAddField
        '
        Me.cmdAddField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddField.Location = New System.Drawing.Point(691, 309)
        Me.cmdAddField.Name = "cmdAddField"
        Me.cmdAddField.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddField.TabIndex = 35
        Me.cmdAddField.Text = "Add"
        Me.cmdAddField.UseVisualStyleBackColor = True
        '
        'cmdEditField
        '
        Me.cmdEditField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEditField.Location = New System.Drawing.Point(772, 309)
        Me.cmdEditField.Name = "cmdEditField"
        Me.cmdEditField.Size = New System.Drawing.Size(75, 23)
        Me.cmdEditField.TabIndex = 34
        Me.cmdEditField.Text = "Edit"
        Me.cmdEditField.UseVisualStyleBackColor = True
        '
        'cmdDeleteField
        '
        Me.cmdDeleteField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteField.Location = New System.Drawing.Point(853, 309)
        Me.cmdDeleteField.Name = "cmdDeleteField"
        Me.cmdDeleteField.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteField.TabIndex = 33
        Me.cmdDeleteField.Text = "Delete"
        Me.cmdDeleteField.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Output Mappings"
        '
        'lvOutput
        '
        Me.lvOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvOutput.ContextMenuStrip = Me.mnuOutput
        Me.lvOutput.FullRowSelect = True
        Me.lvOutput.HideSelection = False
        Me.lvOutput.Location = New System.Drawing.Point(14, 29)
        Me.lvOutput.Name = "lvOutput"
        Me.lvOutput.Size = New System.Drawing.Size(249, 154)
        Me.lvOutput.TabIndex = 31
        Me.lvOutput.UseCompatibleStateImageBehavior = False
        Me.lvOutput.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Output"
        Me.ColumnHeader3.Width = 238
        '
        'mnuOutput
        '
        Me.mnuOutput.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.CopyToolStripMenuItem, Me.AsdfdfToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.mnuOutput.Name = "mnuOutput"
        Me.mnuOutput.Size = New System.Drawing.Size(123, 82)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(122, 24)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(122, 24)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'AsdfdfToolStripMenuItem
        '
        Me.AsdfdfToolStripMenuItem.Name = "AsdfdfToolStripMenuItem"
        Me.AsdfdfToolStripMenuItem.Size = New System.Drawing.Size(119, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(122, 24)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'lvField
        '
        Me.lvField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvField.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvField.ContextMenuStrip = Me.mnuFields
        Me.lvField.Enabled = False
        Me.lvField.FullRowSelect = True
        Me.lvField.HideSelection = False
        Me.lvField.Location = New System.Drawing.Point(276, 29)
        Me.lvField.Name = "lvField"
        Me.lvField.Size = New System.Drawing.Size(651, 274)
        Me.lvField.TabIndex = 30
        Me.lvField.UseCompatibleStateImageBehavior = False
        Me.lvField.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Source"
        Me.ColumnHeader1.Width = 519
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Destination"
        Me.ColumnHeader2.Width = 103
        '
        'mnuFields
        '
        Me.mnuFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddField, Me.mnuEditField, Me.XxxToolStripMenuItem1, Me.mnuAppend, Me.mnuPrepend, Me.XxxToolStripMenuItem, Me.mnuVerifyFields, Me.mnuTagBlock, Me.ToolStripSeparator1, Me.mnuDeleteField})
        Me.mnuFields.Name = "mnuOutput"
        Me.mnuFields.Size = New System.Drawing.Size(291, 190)
        '
        'mnuAddField
        '
        Me.mnuAddField.Name = "mnuAddField"
        Me.mnuAddField.Size = New System.Drawing.Size(290, 24)
        Me.mnuAddField.Text = "Add"
        '
        'mnuEditField
        '
        Me.mnuEditField.Name = "mnuEditField"
        Me.mnuEditField.Size = New System.Drawing.Size(290, 24)
        Me.mnuEditField.Text = "Edit"
        '
        'XxxToolStripMenuItem1
        '
        Me.XxxToolStripMenuItem1.Name = "XxxToolStripMenuItem1"
        Me.XxxToolStripMenuItem1.Size = New System.Drawing.Size(287, 6)
        '
        'mnuAppend
        '
        Me.mnuAppend.Name = "mnuAppend"
        Me.mnuAppend.Size = New System.Drawing.Size(290, 24)
        Me.mnuAppend.Text = "Append to Selected..."
        '
        'mnuPrepend
        '
        Me.mnuPrepend.Name = "mnuPrepend"
        Me.mnuPrepend.Size = New System.Drawing.Size(290, 24)
        Me.mnuPrepend.Text = "Prepend to Selected..."
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(287, 6)
        '
        'mnuVerifyFields
        '
        Me.mnuVerifyFields.Name = "mnuVerifyFields"
        Me.mnuVerifyFields.Size = New System.Drawing.Size(290, 24)
        Me.mnuVerifyFields.Text = "Verify Fields"
        '
        'mnuTagBlock
        '
        Me.mnuTagBlock.Name = "mnuTagBlock"
        Me.mnuTagBlock.Size = New System.Drawing.Size(290, 24)
        Me.mnuTagBlock.Text = "Update Sources from Tag Group"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(287, 6)
        '
        'mnuDeleteField
        '
        Me.mnuDeleteField.Name = "mnuDeleteField"
        Me.mnuDeleteField.Size = New System.Drawing.Size(290, 24)
        Me.mnuDeleteField.Text = "Delete"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(273, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Output Fields"
        '
        'cboTable
        '
        Me.cboTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTable.Enabled = False
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Location = New System.Drawing.Point(15, 282)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(249, 21)
        Me.cboTable.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 266)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Table"
        '
        'txtDisplay
        '
        Me.txtDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDisplay.Enabled = False
        Me.txtDisplay.Location = New System.Drawing.Point(15, 243)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.Size = New System.Drawing.Size(249, 20)
        Me.txtDisplay.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 226)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Display"
        '
        'txtName
        '
        Me.txtName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(15, 203)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(249, 20)
        Me.txtName.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 186)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Name"
        '
        'cmdFromScratch
        '
        Me.cmdFromScratch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdFromScratch.Location = New System.Drawing.Point(277, 309)
        Me.cmdFromScratch.Name = "cmdFromScratch"
        Me.cmdFromScratch.Size = New System.Drawing.Size(144, 23)
        Me.cmdFromScratch.TabIndex = 38
        Me.cmdFromScratch.Text = "From Scratch By Table"
        Me.cmdFromScratch.UseVisualStyleBackColor = True
        '
        'AdministrationOutputMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(939, 342)
        Me.Controls.Add(Me.cmdFromScratch)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddOutputMapping)
        Me.Controls.Add(Me.cmdAddField)
        Me.Controls.Add(Me.cmdEditField)
        Me.Controls.Add(Me.cmdDeleteField)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvOutput)
        Me.Controls.Add(Me.lvField)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboTable)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDisplay)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "AdministrationOutputMapping"
        Me.Text = "AdministrationOutputMapping"
        Me.mnuOutput.ResumeLayout(False)
        Me.mnuFields.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdAddOutputMapping As Button
    Friend WithEvents cmdAddField As Button
    Friend WithEvents cmdEditField As Button
    Friend WithEvents cmdDeleteField As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents lvOutput As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents lvField As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Label6 As Label
    Friend WithEvents cboTable As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDisplay As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdFromScratch As Button
    Friend WithEvents mnuOutput As ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AsdfdfToolStripMenuItem As ToolStripSeparator
    Friend WithEvents mnuFields As ContextMenuStrip
    Friend WithEvents mnuAddField As ToolStripMenuItem
    Friend WithEvents mnuEditField As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents mnuDeleteField As ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuVerifyFields As ToolStripMenuItem
    Friend WithEvents mnuTagBlock As ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents mnuAppend As ToolStripMenuItem
    Friend WithEvents mnuPrepend As ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As ToolStripSeparator
End Class
