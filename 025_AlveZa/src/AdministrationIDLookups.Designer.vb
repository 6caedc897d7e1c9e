<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationIDLookups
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
        Me.lvList = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvSource = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvItem = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUnknown = New System.Windows.Forms.TextBox()
        Me.cmdUnknownColors = New System.Windows.Forms.Button()
        Me.mnuItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditItemText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditItemColors = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditItemDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditItemSubmitable = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewItemLowest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewItemHighest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewItemSpecific = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEnterRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSources = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLists = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteList = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.TxtEdit = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuItems.SuspendLayout()
        Me.mnuSources.SuspendLayout()
        Me.mnuLists.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Lists"
        '
        'lvList
        '
        Me.lvList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvList.FullRowSelect = True
        Me.lvList.HideSelection = False
        Me.lvList.Location = New System.Drawing.Point(14, 29)
        Me.lvList.MultiSelect = False
        Me.lvList.Name = "lvList"
        Me.lvList.Size = New System.Drawing.Size(249, 154)
        Me.lvList.TabIndex = 15
        Me.lvList.UseCompatibleStateImageBehavior = False
        Me.lvList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Lookup Lists"
        Me.ColumnHeader3.Width = 238
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(277, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Source Tags"
        '
        'lvSource
        '
        Me.lvSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSource.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvSource.Enabled = False
        Me.lvSource.FullRowSelect = True
        Me.lvSource.HideSelection = False
        Me.lvSource.Location = New System.Drawing.Point(280, 29)
        Me.lvSource.Name = "lvSource"
        Me.lvSource.Size = New System.Drawing.Size(512, 154)
        Me.lvSource.TabIndex = 17
        Me.lvSource.UseCompatibleStateImageBehavior = False
        Me.lvSource.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Sources"
        Me.ColumnHeader1.Width = 298
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Parameter1"
        Me.ColumnHeader5.Width = 107
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Parameter 2"
        Me.ColumnHeader6.Width = 115
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 241)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Items"
        '
        'lvItem
        '
        Me.lvItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvItem.AutoArrange = False
        Me.lvItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lvItem.Enabled = False
        Me.lvItem.FullRowSelect = True
        Me.lvItem.HideSelection = False
        Me.lvItem.Location = New System.Drawing.Point(12, 258)
        Me.lvItem.Name = "lvItem"
        Me.lvItem.ShowItemToolTips = True
        Me.lvItem.Size = New System.Drawing.Size(780, 272)
        Me.lvItem.TabIndex = 19
        Me.lvItem.UseCompatibleStateImageBehavior = False
        Me.lvItem.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Value"
        Me.ColumnHeader2.Width = 66
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Display"
        Me.ColumnHeader4.Width = 491
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Is Default"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Is Submittable"
        Me.ColumnHeader8.Width = 75
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 186)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(311, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Unknown State (displayed when source tag value not in item list)"
        '
        'txtUnknown
        '
        Me.txtUnknown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUnknown.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtUnknown.Location = New System.Drawing.Point(15, 203)
        Me.txtUnknown.Name = "txtUnknown"
        Me.txtUnknown.Size = New System.Drawing.Size(777, 20)
        Me.txtUnknown.TabIndex = 22
        '
        'cmdUnknownColors
        '
        Me.cmdUnknownColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUnknownColors.Enabled = False
        Me.cmdUnknownColors.Location = New System.Drawing.Point(717, 229)
        Me.cmdUnknownColors.Name = "cmdUnknownColors"
        Me.cmdUnknownColors.Size = New System.Drawing.Size(75, 23)
        Me.cmdUnknownColors.TabIndex = 23
        Me.cmdUnknownColors.Text = "Colors..."
        Me.cmdUnknownColors.UseVisualStyleBackColor = True
        '
        'mnuItems
        '
        Me.mnuItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditItemText, Me.mnuEditItemColors, Me.ToolStripSeparator3, Me.mnuEditItemDefault, Me.mnuEditItemSubmitable, Me.ToolStripSeparator2, Me.mnuDeleteItem, Me.ToolStripSeparator1, Me.mnuNewItem})
        Me.mnuItems.Name = "mnuItems"
        Me.mnuItems.Size = New System.Drawing.Size(210, 188)
        '
        'mnuEditItemText
        '
        Me.mnuEditItemText.Name = "mnuEditItemText"
        Me.mnuEditItemText.Size = New System.Drawing.Size(209, 24)
        Me.mnuEditItemText.Text = "Edit Display Text"
        '
        'mnuEditItemColors
        '
        Me.mnuEditItemColors.Name = "mnuEditItemColors"
        Me.mnuEditItemColors.Size = New System.Drawing.Size(209, 24)
        Me.mnuEditItemColors.Text = "Edit Colors"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(206, 6)
        '
        'mnuEditItemDefault
        '
        Me.mnuEditItemDefault.Name = "mnuEditItemDefault"
        Me.mnuEditItemDefault.Size = New System.Drawing.Size(209, 24)
        Me.mnuEditItemDefault.Text = "Make Default"
        '
        'mnuEditItemSubmitable
        '
        Me.mnuEditItemSubmitable.Name = "mnuEditItemSubmitable"
        Me.mnuEditItemSubmitable.Size = New System.Drawing.Size(209, 24)
        Me.mnuEditItemSubmitable.Text = "Toggle Submittable"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(206, 6)
        '
        'mnuDeleteItem
        '
        Me.mnuDeleteItem.Name = "mnuDeleteItem"
        Me.mnuDeleteItem.Size = New System.Drawing.Size(209, 24)
        Me.mnuDeleteItem.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(206, 6)
        '
        'mnuNewItem
        '
        Me.mnuNewItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewItemLowest, Me.mnuNewItemHighest, Me.mnuNewItemSpecific, Me.mnuEnterRange})
        Me.mnuNewItem.Name = "mnuNewItem"
        Me.mnuNewItem.Size = New System.Drawing.Size(209, 24)
        Me.mnuNewItem.Text = "New"
        '
        'mnuNewItemLowest
        '
        Me.mnuNewItemLowest.Name = "mnuNewItemLowest"
        Me.mnuNewItemLowest.Size = New System.Drawing.Size(237, 24)
        Me.mnuNewItemLowest.Text = "Lowest Available Value"
        '
        'mnuNewItemHighest
        '
        Me.mnuNewItemHighest.Name = "mnuNewItemHighest"
        Me.mnuNewItemHighest.Size = New System.Drawing.Size(237, 24)
        Me.mnuNewItemHighest.Text = "Increment From Highest"
        '
        'mnuNewItemSpecific
        '
        Me.mnuNewItemSpecific.Name = "mnuNewItemSpecific"
        Me.mnuNewItemSpecific.Size = New System.Drawing.Size(237, 24)
        Me.mnuNewItemSpecific.Text = "Specific Value"
        '
        'mnuEnterRange
        '
        Me.mnuEnterRange.Name = "mnuEnterRange"
        Me.mnuEnterRange.Size = New System.Drawing.Size(237, 24)
        Me.mnuEnterRange.Text = "Enter Range"
        '
        'mnuSources
        '
        Me.mnuSources.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewSource, Me.mnuEditSource, Me.mnuDeleteSource})
        Me.mnuSources.Name = "mnuSources"
        Me.mnuSources.Size = New System.Drawing.Size(123, 76)
        '
        'mnuNewSource
        '
        Me.mnuNewSource.Name = "mnuNewSource"
        Me.mnuNewSource.Size = New System.Drawing.Size(122, 24)
        Me.mnuNewSource.Text = "New"
        '
        'mnuEditSource
        '
        Me.mnuEditSource.Name = "mnuEditSource"
        Me.mnuEditSource.Size = New System.Drawing.Size(122, 24)
        Me.mnuEditSource.Text = "Edit"
        '
        'mnuDeleteSource
        '
        Me.mnuDeleteSource.Name = "mnuDeleteSource"
        Me.mnuDeleteSource.Size = New System.Drawing.Size(122, 24)
        Me.mnuDeleteSource.Text = "Delete"
        '
        'mnuLists
        '
        Me.mnuLists.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewList, Me.mnuDeleteList})
        Me.mnuLists.Name = "mnuLists"
        Me.mnuLists.Size = New System.Drawing.Size(123, 52)
        '
        'mnuNewList
        '
        Me.mnuNewList.Name = "mnuNewList"
        Me.mnuNewList.Size = New System.Drawing.Size(122, 24)
        Me.mnuNewList.Text = "New"
        '
        'mnuDeleteList
        '
        Me.mnuDeleteList.Name = "mnuDeleteList"
        Me.mnuDeleteList.Size = New System.Drawing.Size(122, 24)
        Me.mnuDeleteList.Text = "Delete"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Enabled = False
        Me.cmdSave.Location = New System.Drawing.Point(637, 536)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(155, 23)
        Me.cmdSave.TabIndex = 25
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.Location = New System.Drawing.Point(495, 229)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(135, 23)
        Me.cmdImport.TabIndex = 26
        Me.cmdImport.Text = "Import DSE 2.5 Lookups"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'TxtEdit
        '
        Me.TxtEdit.Location = New System.Drawing.Point(472, 617)
        Me.TxtEdit.Name = "TxtEdit"
        Me.TxtEdit.Size = New System.Drawing.Size(100, 20)
        Me.TxtEdit.TabIndex = 27
        Me.TxtEdit.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1250
        '
        'AdministrationIDLookups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(804, 566)
        Me.Controls.Add(Me.TxtEdit)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdUnknownColors)
        Me.Controls.Add(Me.txtUnknown)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lvItem)
        Me.Controls.Add(Me.lvSource)
        Me.Controls.Add(Me.lvList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "AdministrationIDLookups"
        Me.Text = "AdministrationIDLookups"
        Me.mnuItems.ResumeLayout(False)
        Me.mnuSources.ResumeLayout(False)
        Me.mnuLists.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvSource As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvItem As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUnknown As System.Windows.Forms.TextBox
    Friend WithEvents cmdUnknownColors As System.Windows.Forms.Button
    Friend WithEvents mnuItems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditItemText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditItemColors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewItemLowest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewItemHighest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewItemSpecific As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSources As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDeleteSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLists As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuEditSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuEnterRange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents TxtEdit As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents mnuEditItemDefault As ToolStripMenuItem
    Friend WithEvents mnuEditItemSubmitable As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class
