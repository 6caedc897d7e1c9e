<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTableRelation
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
        Me.lvParentTable = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvChildTable = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvRelations = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuRelation = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Relations = New System.Windows.Forms.Label()
        Me.lvChildFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lvParentFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.mnuRelation.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvParentTable
        '
        Me.lvParentTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvParentTable.HideSelection = False
        Me.lvParentTable.Location = New System.Drawing.Point(15, 259)
        Me.lvParentTable.MultiSelect = False
        Me.lvParentTable.Name = "lvParentTable"
        Me.lvParentTable.Size = New System.Drawing.Size(393, 102)
        Me.lvParentTable.TabIndex = 2
        Me.lvParentTable.UseCompatibleStateImageBehavior = False
        Me.lvParentTable.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Table"
        Me.ColumnHeader1.Width = 380
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 243)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Parent Table"
        '
        'lvChildTable
        '
        Me.lvChildTable.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvChildTable.HideSelection = False
        Me.lvChildTable.Location = New System.Drawing.Point(425, 259)
        Me.lvChildTable.MultiSelect = False
        Me.lvChildTable.Name = "lvChildTable"
        Me.lvChildTable.Size = New System.Drawing.Size(393, 102)
        Me.lvChildTable.TabIndex = 4
        Me.lvChildTable.UseCompatibleStateImageBehavior = False
        Me.lvChildTable.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Table"
        Me.ColumnHeader2.Width = 376
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(425, 243)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Child Table"
        '
        'lvRelations
        '
        Me.lvRelations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lvRelations.ContextMenuStrip = Me.mnuRelation
        Me.lvRelations.FullRowSelect = True
        Me.lvRelations.HideSelection = False
        Me.lvRelations.Location = New System.Drawing.Point(12, 25)
        Me.lvRelations.Name = "lvRelations"
        Me.lvRelations.Size = New System.Drawing.Size(806, 197)
        Me.lvRelations.TabIndex = 6
        Me.lvRelations.UseCompatibleStateImageBehavior = False
        Me.lvRelations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Parent Table"
        Me.ColumnHeader3.Width = 200
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Child Table"
        Me.ColumnHeader6.Width = 200
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Parent Field"
        Me.ColumnHeader7.Width = 200
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Child Field"
        Me.ColumnHeader8.Width = 200
        '
        'mnuRelation
        '
        Me.mnuRelation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem})
        Me.mnuRelation.Name = "mnuRelation"
        Me.mnuRelation.Size = New System.Drawing.Size(108, 26)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'Relations
        '
        Me.Relations.AutoSize = True
        Me.Relations.Location = New System.Drawing.Point(12, 9)
        Me.Relations.Name = "Relations"
        Me.Relations.Size = New System.Drawing.Size(51, 13)
        Me.Relations.TabIndex = 7
        Me.Relations.Text = "Relations"
        '
        'lvChildFields
        '
        Me.lvChildFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvChildFields.HideSelection = False
        Me.lvChildFields.Location = New System.Drawing.Point(425, 382)
        Me.lvChildFields.MultiSelect = False
        Me.lvChildFields.Name = "lvChildFields"
        Me.lvChildFields.Size = New System.Drawing.Size(393, 136)
        Me.lvChildFields.TabIndex = 10
        Me.lvChildFields.UseCompatibleStateImageBehavior = False
        Me.lvChildFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Field"
        Me.ColumnHeader4.Width = 376
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(425, 366)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Child Field"
        '
        'lvParentFields
        '
        Me.lvParentFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.lvParentFields.HideSelection = False
        Me.lvParentFields.Location = New System.Drawing.Point(15, 382)
        Me.lvParentFields.MultiSelect = False
        Me.lvParentFields.Name = "lvParentFields"
        Me.lvParentFields.Size = New System.Drawing.Size(393, 136)
        Me.lvParentFields.TabIndex = 8
        Me.lvParentFields.UseCompatibleStateImageBehavior = False
        Me.lvParentFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Field"
        Me.ColumnHeader5.Width = 374
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 366)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Parent Field"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(670, 524)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(148, 23)
        Me.cmdAdd.TabIndex = 13
        Me.cmdAdd.Text = "Add This Relation"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(670, 228)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(148, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Delete Selected Relations"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(15, 524)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(148, 23)
        Me.cmdSave.TabIndex = 15
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'AdministrationTableRelation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 555)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lvChildFields)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lvParentFields)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Relations)
        Me.Controls.Add(Me.lvRelations)
        Me.Controls.Add(Me.lvChildTable)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvParentTable)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationTableRelation"
        Me.Text = "Table Relations"
        Me.mnuRelation.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvParentTable As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvChildTable As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvRelations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Relations As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvChildFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lvParentFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents mnuRelation As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
End Class
