<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTag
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
        Me.lvGroups = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTagGroups = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ValidateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDefaultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTags = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveToGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FullPathCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateBitTagsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdEditGroup = New System.Windows.Forms.Button()
        Me.cmdAddGroup = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdEditTag = New System.Windows.Forms.Button()
        Me.cmdAddTag = New System.Windows.Forms.Button()
        Me.cmdDeleteTag = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.AliasImportBtn = New System.Windows.Forms.Button()
        Me.CreateNewPLCRouteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTagGroups.SuspendLayout()
        Me.mnuTags.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvGroups
        '
        Me.lvGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader6})
        Me.lvGroups.ContextMenuStrip = Me.mnuTagGroups
        Me.lvGroups.FullRowSelect = True
        Me.lvGroups.HideSelection = False
        Me.lvGroups.Location = New System.Drawing.Point(12, 29)
        Me.lvGroups.Name = "lvGroups"
        Me.lvGroups.Size = New System.Drawing.Size(525, 137)
        Me.lvGroups.TabIndex = 0
        Me.lvGroups.UseCompatibleStateImageBehavior = False
        Me.lvGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 155
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Source"
        Me.ColumnHeader2.Width = 145
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Frequency"
        Me.ColumnHeader3.Width = 72
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Designator Prefix"
        Me.ColumnHeader6.Width = 162
        '
        'mnuTagGroups
        '
        Me.mnuTagGroups.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.EditToolStripMenuItem, Me.XxxToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ValidateToolStripMenuItem, Me.AddDefaultsToolStripMenuItem, Me.CreateNewPLCRouteToolStripMenuItem})
        Me.mnuTagGroups.Name = "mnuTags"
        Me.mnuTagGroups.Size = New System.Drawing.Size(194, 164)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(177, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ValidateToolStripMenuItem
        '
        Me.ValidateToolStripMenuItem.Name = "ValidateToolStripMenuItem"
        Me.ValidateToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ValidateToolStripMenuItem.Text = "Validate"
        '
        'AddDefaultsToolStripMenuItem
        '
        Me.AddDefaultsToolStripMenuItem.Name = "AddDefaultsToolStripMenuItem"
        Me.AddDefaultsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AddDefaultsToolStripMenuItem.Text = "Add Defaults"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Groups"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 196)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Tags"
        '
        'lvTags
        '
        Me.lvTags.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader7})
        Me.lvTags.ContextMenuStrip = Me.mnuTags
        Me.lvTags.FullRowSelect = True
        Me.lvTags.HideSelection = False
        Me.lvTags.Location = New System.Drawing.Point(12, 212)
        Me.lvTags.Name = "lvTags"
        Me.lvTags.Size = New System.Drawing.Size(525, 333)
        Me.lvTags.TabIndex = 2
        Me.lvTags.UseCompatibleStateImageBehavior = False
        Me.lvTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 302
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Group"
        Me.ColumnHeader5.Width = 111
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "InitialValue"
        Me.ColumnHeader7.Width = 108
        '
        'mnuTags
        '
        Me.mnuTags.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddTag, Me.mnuEditTag, Me.MoveToGroupToolStripMenuItem, Me.FullPathCopyToolStripMenuItem, Me.ToolStripSeparator1, Me.CreateBitTagsToolStripMenuItem, Me.ToolStripSeparator2, Me.mnuDeleteTag})
        Me.mnuTags.Name = "mnuTags"
        Me.mnuTags.Size = New System.Drawing.Size(155, 148)
        '
        'mnuAddTag
        '
        Me.mnuAddTag.Name = "mnuAddTag"
        Me.mnuAddTag.Size = New System.Drawing.Size(154, 22)
        Me.mnuAddTag.Text = "Add"
        '
        'mnuEditTag
        '
        Me.mnuEditTag.Name = "mnuEditTag"
        Me.mnuEditTag.Size = New System.Drawing.Size(154, 22)
        Me.mnuEditTag.Text = "Edit"
        '
        'MoveToGroupToolStripMenuItem
        '
        Me.MoveToGroupToolStripMenuItem.Name = "MoveToGroupToolStripMenuItem"
        Me.MoveToGroupToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.MoveToGroupToolStripMenuItem.Text = "Move to Group"
        '
        'FullPathCopyToolStripMenuItem
        '
        Me.FullPathCopyToolStripMenuItem.Name = "FullPathCopyToolStripMenuItem"
        Me.FullPathCopyToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.FullPathCopyToolStripMenuItem.Text = "Full Path Copy"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(151, 6)
        '
        'CreateBitTagsToolStripMenuItem
        '
        Me.CreateBitTagsToolStripMenuItem.Name = "CreateBitTagsToolStripMenuItem"
        Me.CreateBitTagsToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.CreateBitTagsToolStripMenuItem.Text = "Create Bit Tags"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(151, 6)
        '
        'mnuDeleteTag
        '
        Me.mnuDeleteTag.Name = "mnuDeleteTag"
        Me.mnuDeleteTag.Size = New System.Drawing.Size(154, 22)
        Me.mnuDeleteTag.Text = "Delete"
        '
        'cmdEditGroup
        '
        Me.cmdEditGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditGroup.Location = New System.Drawing.Point(381, 172)
        Me.cmdEditGroup.Name = "cmdEditGroup"
        Me.cmdEditGroup.Size = New System.Drawing.Size(75, 22)
        Me.cmdEditGroup.TabIndex = 6
        Me.cmdEditGroup.Text = "Edit"
        Me.cmdEditGroup.UseVisualStyleBackColor = True
        '
        'cmdAddGroup
        '
        Me.cmdAddGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddGroup.Location = New System.Drawing.Point(300, 172)
        Me.cmdAddGroup.Name = "cmdAddGroup"
        Me.cmdAddGroup.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddGroup.TabIndex = 5
        Me.cmdAddGroup.Text = "Add"
        Me.cmdAddGroup.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(462, 172)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(75, 22)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdEditTag
        '
        Me.cmdEditTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditTag.Location = New System.Drawing.Point(381, 551)
        Me.cmdEditTag.Name = "cmdEditTag"
        Me.cmdEditTag.Size = New System.Drawing.Size(75, 22)
        Me.cmdEditTag.TabIndex = 9
        Me.cmdEditTag.Text = "Edit"
        Me.cmdEditTag.UseVisualStyleBackColor = True
        '
        'cmdAddTag
        '
        Me.cmdAddTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddTag.Location = New System.Drawing.Point(300, 551)
        Me.cmdAddTag.Name = "cmdAddTag"
        Me.cmdAddTag.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddTag.TabIndex = 8
        Me.cmdAddTag.Text = "Add"
        Me.cmdAddTag.UseVisualStyleBackColor = True
        '
        'cmdDeleteTag
        '
        Me.cmdDeleteTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteTag.Location = New System.Drawing.Point(462, 551)
        Me.cmdDeleteTag.Name = "cmdDeleteTag"
        Me.cmdDeleteTag.Size = New System.Drawing.Size(75, 22)
        Me.cmdDeleteTag.TabIndex = 7
        Me.cmdDeleteTag.Text = "Delete"
        Me.cmdDeleteTag.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(12, 551)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 22)
        Me.cmdSave.TabIndex = 10
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.Location = New System.Drawing.Point(96, 551)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(75, 22)
        Me.cmdImport.TabIndex = 11
        Me.cmdImport.Text = "Import"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Location = New System.Drawing.Point(12, 172)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(145, 17)
        Me.chkFilter.TabIndex = 12
        Me.chkFilter.Text = "Filter on Selected Groups"
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(219, 552)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 22)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "Add Many"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'AliasImportBtn
        '
        Me.AliasImportBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AliasImportBtn.Location = New System.Drawing.Point(96, 579)
        Me.AliasImportBtn.Name = "AliasImportBtn"
        Me.AliasImportBtn.Size = New System.Drawing.Size(75, 22)
        Me.AliasImportBtn.TabIndex = 14
        Me.AliasImportBtn.Text = "AliasImport"
        Me.AliasImportBtn.UseVisualStyleBackColor = True
        '
        'CreateNewPLCRouteToolStripMenuItem
        '
        Me.CreateNewPLCRouteToolStripMenuItem.Name = "CreateNewPLCRouteToolStripMenuItem"
        Me.CreateNewPLCRouteToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.CreateNewPLCRouteToolStripMenuItem.Text = "Create New PLC Route"
        '
        'AdministrationTag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(549, 606)
        Me.Controls.Add(Me.AliasImportBtn)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.chkFilter)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdEditTag)
        Me.Controls.Add(Me.cmdAddTag)
        Me.Controls.Add(Me.cmdDeleteTag)
        Me.Controls.Add(Me.cmdEditGroup)
        Me.Controls.Add(Me.cmdAddGroup)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvTags)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvGroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationTag"
        Me.Text = "AdministrationTag"
        Me.mnuTagGroups.ResumeLayout(False)
        Me.mnuTags.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvGroups As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvTags As System.Windows.Forms.ListView
    Friend WithEvents cmdEditGroup As System.Windows.Forms.Button
    Friend WithEvents cmdAddGroup As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdEditTag As System.Windows.Forms.Button
    Friend WithEvents cmdAddTag As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteTag As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents mnuTagGroups As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuTags As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateBitTagsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FullPathCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ValidateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MoveToGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDefaultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliasImportBtn As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CreateNewPLCRouteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
