<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationUniversalTagPicker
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
        Me.tbMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTags = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvGroups = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvEnvironment = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuEnvironment = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyEnvironment = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.tvSpecial = New System.Windows.Forms.TreeView()
        Me.lvSpecial = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuSpecials = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopySpecial = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.tvFlowmeters = New System.Windows.Forms.TreeView()
        Me.lvFlowTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuFlowmeters = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyFlowTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.tvInficons = New System.Windows.Forms.TreeView()
        Me.lvInficonTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuInficons = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyInficonTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.lvTables = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvColumns = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuTable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tbMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.mnuTags.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.mnuEnvironment.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.mnuSpecials.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.mnuFlowmeters.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.mnuInficons.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.mnuTable.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbMain
        '
        Me.tbMain.Controls.Add(Me.TabPage1)
        Me.tbMain.Controls.Add(Me.TabPage2)
        Me.tbMain.Controls.Add(Me.TabPage3)
        Me.tbMain.Controls.Add(Me.TabPage4)
        Me.tbMain.Controls.Add(Me.TabPage5)
        Me.tbMain.Controls.Add(Me.TabPage6)
        Me.tbMain.Controls.Add(Me.TabPage7)
        Me.tbMain.Controls.Add(Me.TabPage8)
        Me.tbMain.Location = New System.Drawing.Point(13, 13)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.SelectedIndex = 0
        Me.tbMain.Size = New System.Drawing.Size(1024, 327)
        Me.tbMain.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvTags)
        Me.TabPage1.Controls.Add(Me.lvGroups)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Taglist"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvTags
        '
        Me.lvTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader10})
        Me.lvTags.ContextMenuStrip = Me.mnuTags
        Me.lvTags.FullRowSelect = True
        Me.lvTags.HideSelection = False
        Me.lvTags.Location = New System.Drawing.Point(276, 6)
        Me.lvTags.MultiSelect = False
        Me.lvTags.Name = "lvTags"
        Me.lvTags.Size = New System.Drawing.Size(734, 289)
        Me.lvTags.TabIndex = 3
        Me.lvTags.UseCompatibleStateImageBehavior = False
        Me.lvTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Tag"
        Me.ColumnHeader4.Width = 423
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Alias"
        Me.ColumnHeader10.Width = 307
        '
        'mnuTags
        '
        Me.mnuTags.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyTag})
        Me.mnuTags.Name = "mnuTags"
        Me.mnuTags.Size = New System.Drawing.Size(112, 26)
        '
        'mnuCopyTag
        '
        Me.mnuCopyTag.Name = "mnuCopyTag"
        Me.mnuCopyTag.Size = New System.Drawing.Size(111, 22)
        Me.mnuCopyTag.Text = "Copy..."
        '
        'lvGroups
        '
        Me.lvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvGroups.FullRowSelect = True
        Me.lvGroups.HideSelection = False
        Me.lvGroups.Location = New System.Drawing.Point(6, 6)
        Me.lvGroups.MultiSelect = False
        Me.lvGroups.Name = "lvGroups"
        Me.lvGroups.Size = New System.Drawing.Size(264, 289)
        Me.lvGroups.TabIndex = 1
        Me.lvGroups.UseCompatibleStateImageBehavior = False
        Me.lvGroups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Tag Group"
        Me.ColumnHeader1.Width = 237
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvEnvironment)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Environment"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvEnvironment
        '
        Me.lvEnvironment.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvEnvironment.ContextMenuStrip = Me.mnuEnvironment
        Me.lvEnvironment.FullRowSelect = True
        Me.lvEnvironment.HideSelection = False
        Me.lvEnvironment.Location = New System.Drawing.Point(6, 6)
        Me.lvEnvironment.MultiSelect = False
        Me.lvEnvironment.Name = "lvEnvironment"
        Me.lvEnvironment.Size = New System.Drawing.Size(1004, 289)
        Me.lvEnvironment.TabIndex = 4
        Me.lvEnvironment.UseCompatibleStateImageBehavior = False
        Me.lvEnvironment.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Environment Tag Name"
        Me.ColumnHeader2.Width = 638
        '
        'mnuEnvironment
        '
        Me.mnuEnvironment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyEnvironment})
        Me.mnuEnvironment.Name = "mnuEnvironment"
        Me.mnuEnvironment.Size = New System.Drawing.Size(103, 26)
        '
        'mnuCopyEnvironment
        '
        Me.mnuCopyEnvironment.Name = "mnuCopyEnvironment"
        Me.mnuCopyEnvironment.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopyEnvironment.Text = "Copy"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.tvSpecial)
        Me.TabPage3.Controls.Add(Me.lvSpecial)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = """Specials"""
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'tvSpecial
        '
        Me.tvSpecial.Location = New System.Drawing.Point(7, 7)
        Me.tvSpecial.Name = "tvSpecial"
        Me.tvSpecial.Size = New System.Drawing.Size(348, 288)
        Me.tvSpecial.TabIndex = 6
        '
        'lvSpecial
        '
        Me.lvSpecial.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvSpecial.ContextMenuStrip = Me.mnuSpecials
        Me.lvSpecial.FullRowSelect = True
        Me.lvSpecial.HideSelection = False
        Me.lvSpecial.Location = New System.Drawing.Point(361, 6)
        Me.lvSpecial.MultiSelect = False
        Me.lvSpecial.Name = "lvSpecial"
        Me.lvSpecial.Size = New System.Drawing.Size(649, 289)
        Me.lvSpecial.TabIndex = 5
        Me.lvSpecial.UseCompatibleStateImageBehavior = False
        Me.lvSpecial.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Tag Name"
        Me.ColumnHeader3.Width = 638
        '
        'mnuSpecials
        '
        Me.mnuSpecials.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopySpecial})
        Me.mnuSpecials.Name = "mnuSpecials"
        Me.mnuSpecials.Size = New System.Drawing.Size(103, 26)
        '
        'mnuCopySpecial
        '
        Me.mnuCopySpecial.Name = "mnuCopySpecial"
        Me.mnuCopySpecial.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopySpecial.Text = "Copy"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.tvFlowmeters)
        Me.TabPage4.Controls.Add(Me.lvFlowTags)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Flowmeters"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'tvFlowmeters
        '
        Me.tvFlowmeters.Location = New System.Drawing.Point(7, 7)
        Me.tvFlowmeters.Name = "tvFlowmeters"
        Me.tvFlowmeters.Size = New System.Drawing.Size(348, 288)
        Me.tvFlowmeters.TabIndex = 8
        '
        'lvFlowTags
        '
        Me.lvFlowTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.lvFlowTags.ContextMenuStrip = Me.mnuFlowmeters
        Me.lvFlowTags.FullRowSelect = True
        Me.lvFlowTags.HideSelection = False
        Me.lvFlowTags.Location = New System.Drawing.Point(361, 6)
        Me.lvFlowTags.MultiSelect = False
        Me.lvFlowTags.Name = "lvFlowTags"
        Me.lvFlowTags.Size = New System.Drawing.Size(649, 289)
        Me.lvFlowTags.TabIndex = 7
        Me.lvFlowTags.UseCompatibleStateImageBehavior = False
        Me.lvFlowTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Tag Name"
        Me.ColumnHeader5.Width = 638
        '
        'mnuFlowmeters
        '
        Me.mnuFlowmeters.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyFlowTag})
        Me.mnuFlowmeters.Name = "mnuFlowmeters"
        Me.mnuFlowmeters.Size = New System.Drawing.Size(103, 26)
        '
        'mnuCopyFlowTag
        '
        Me.mnuCopyFlowTag.Name = "mnuCopyFlowTag"
        Me.mnuCopyFlowTag.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopyFlowTag.Text = "Copy"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.tvInficons)
        Me.TabPage5.Controls.Add(Me.lvInficonTags)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Inficons/GBIP Devices"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'tvInficons
        '
        Me.tvInficons.Location = New System.Drawing.Point(7, 7)
        Me.tvInficons.Name = "tvInficons"
        Me.tvInficons.Size = New System.Drawing.Size(348, 288)
        Me.tvInficons.TabIndex = 10
        '
        'lvInficonTags
        '
        Me.lvInficonTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.lvInficonTags.ContextMenuStrip = Me.mnuInficons
        Me.lvInficonTags.FullRowSelect = True
        Me.lvInficonTags.HideSelection = False
        Me.lvInficonTags.Location = New System.Drawing.Point(361, 6)
        Me.lvInficonTags.MultiSelect = False
        Me.lvInficonTags.Name = "lvInficonTags"
        Me.lvInficonTags.Size = New System.Drawing.Size(649, 289)
        Me.lvInficonTags.TabIndex = 9
        Me.lvInficonTags.UseCompatibleStateImageBehavior = False
        Me.lvInficonTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Tag Name"
        Me.ColumnHeader6.Width = 638
        '
        'mnuInficons
        '
        Me.mnuInficons.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyInficonTag})
        Me.mnuInficons.Name = "mnuInficons"
        Me.mnuInficons.Size = New System.Drawing.Size(103, 26)
        '
        'mnuCopyInficonTag
        '
        Me.mnuCopyInficonTag.Name = "mnuCopyInficonTag"
        Me.mnuCopyInficonTag.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopyInficonTag.Text = "Copy"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.lvTables)
        Me.TabPage6.Controls.Add(Me.lvColumns)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Table Fields"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'lvTables
        '
        Me.lvTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8})
        Me.lvTables.FullRowSelect = True
        Me.lvTables.HideSelection = False
        Me.lvTables.Location = New System.Drawing.Point(6, 6)
        Me.lvTables.MultiSelect = False
        Me.lvTables.Name = "lvTables"
        Me.lvTables.Size = New System.Drawing.Size(264, 289)
        Me.lvTables.TabIndex = 12
        Me.lvTables.UseCompatibleStateImageBehavior = False
        Me.lvTables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Tables"
        Me.ColumnHeader8.Width = 237
        '
        'lvColumns
        '
        Me.lvColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.lvColumns.ContextMenuStrip = Me.mnuTable
        Me.lvColumns.FullRowSelect = True
        Me.lvColumns.HideSelection = False
        Me.lvColumns.Location = New System.Drawing.Point(276, 6)
        Me.lvColumns.MultiSelect = False
        Me.lvColumns.Name = "lvColumns"
        Me.lvColumns.Size = New System.Drawing.Size(734, 289)
        Me.lvColumns.TabIndex = 11
        Me.lvColumns.UseCompatibleStateImageBehavior = False
        Me.lvColumns.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Column Name"
        Me.ColumnHeader7.Width = 638
        '
        'mnuTable
        '
        Me.mnuTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyColumn})
        Me.mnuTable.Name = "mnuTable"
        Me.mnuTable.Size = New System.Drawing.Size(103, 26)
        '
        'mnuCopyColumn
        '
        Me.mnuCopyColumn.Name = "mnuCopyColumn"
        Me.mnuCopyColumn.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopyColumn.Text = "Copy"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.TreeView1)
        Me.TabPage7.Controls.Add(Me.ListView1)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Modbus"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(7, 7)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(348, 288)
        Me.TreeView1.TabIndex = 12
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9})
        Me.ListView1.ContextMenuStrip = Me.mnuInficons
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(361, 6)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(649, 289)
        Me.ListView1.TabIndex = 11
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Tag Name"
        Me.ColumnHeader9.Width = 638
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.CheckBox1)
        Me.TabPage8.Controls.Add(Me.Label1)
        Me.TabPage8.Controls.Add(Me.TextBox1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(1016, 301)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Literal"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(418, 184)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(176, 17)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "Do not include LITERAL:: prefix"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(460, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Enter Literal Value"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(252, 144)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(483, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(471, 346)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(101, 25)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Select Tag"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'AdministrationUniversalTagPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 382)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationUniversalTagPicker"
        Me.Text = "Universal Tag Picker"
        Me.tbMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.mnuTags.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.mnuEnvironment.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.mnuSpecials.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.mnuFlowmeters.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.mnuInficons.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.mnuTable.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents lvGroups As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuTags As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvEnvironment As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuEnvironment As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyEnvironment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvSpecial As System.Windows.Forms.TreeView
    Friend WithEvents lvSpecial As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tvFlowmeters As System.Windows.Forms.TreeView
    Friend WithEvents lvFlowTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tvInficons As System.Windows.Forms.TreeView
    Friend WithEvents lvInficonTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents lvTables As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvColumns As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuSpecials As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopySpecial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFlowmeters As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyFlowTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInficons As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyInficonTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTable As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
