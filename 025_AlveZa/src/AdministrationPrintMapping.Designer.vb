<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationPrintMapping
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
        Me.lvPrintMappings = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddVar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditVar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenExpressionDesignerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteVar = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.AddFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 13)
        Me.Label7.TabIndex = 85
        Me.Label7.Text = "Print Mappings"
        '
        'lvPrintMappings
        '
        Me.lvPrintMappings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvPrintMappings.ContextMenuStrip = Me.mnuFields
        Me.lvPrintMappings.FullRowSelect = True
        Me.lvPrintMappings.HideSelection = False
        Me.lvPrintMappings.LabelEdit = True
        Me.lvPrintMappings.Location = New System.Drawing.Point(14, 25)
        Me.lvPrintMappings.Name = "lvPrintMappings"
        Me.lvPrintMappings.Size = New System.Drawing.Size(361, 465)
        Me.lvPrintMappings.TabIndex = 84
        Me.lvPrintMappings.UseCompatibleStateImageBehavior = False
        Me.lvPrintMappings.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 336
        '
        'mnuFields
        '
        Me.mnuFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddVar, Me.mnuEditVar, Me.AddFormatToolStripMenuItem, Me.mnuImport, Me.OpenExpressionDesignerToolStripMenuItem, Me.XxxToolStripMenuItem, Me.mnuDeleteVar})
        Me.mnuFields.Name = "mnuFields"
        Me.mnuFields.Size = New System.Drawing.Size(212, 164)
        '
        'mnuAddVar
        '
        Me.mnuAddVar.Name = "mnuAddVar"
        Me.mnuAddVar.Size = New System.Drawing.Size(211, 22)
        Me.mnuAddVar.Text = "Add"
        '
        'mnuEditVar
        '
        Me.mnuEditVar.Name = "mnuEditVar"
        Me.mnuEditVar.Size = New System.Drawing.Size(211, 22)
        Me.mnuEditVar.Text = "Edit"
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(211, 22)
        Me.mnuImport.Text = "Import from Layout"
        '
        'OpenExpressionDesignerToolStripMenuItem
        '
        Me.OpenExpressionDesignerToolStripMenuItem.Name = "OpenExpressionDesignerToolStripMenuItem"
        Me.OpenExpressionDesignerToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.OpenExpressionDesignerToolStripMenuItem.Text = "Open Expression Designer"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(208, 6)
        '
        'mnuDeleteVar
        '
        Me.mnuDeleteVar.Name = "mnuDeleteVar"
        Me.mnuDeleteVar.Size = New System.Drawing.Size(211, 22)
        Me.mnuDeleteVar.Text = "Delete"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(381, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "Fields"
        '
        'lvFields
        '
        Me.lvFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvFields.ContextMenuStrip = Me.mnuFields
        Me.lvFields.Enabled = False
        Me.lvFields.FullRowSelect = True
        Me.lvFields.HideSelection = False
        Me.lvFields.LabelEdit = True
        Me.lvFields.Location = New System.Drawing.Point(383, 25)
        Me.lvFields.Name = "lvFields"
        Me.lvFields.Size = New System.Drawing.Size(730, 465)
        Me.lvFields.TabIndex = 86
        Me.lvFields.UseCompatibleStateImageBehavior = False
        Me.lvFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Variable/Field Name"
        Me.ColumnHeader1.Width = 171
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Source"
        Me.ColumnHeader2.Width = 515
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(1038, 497)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 89
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'AddFormatToolStripMenuItem
        '
        Me.AddFormatToolStripMenuItem.Name = "AddFormatToolStripMenuItem"
        Me.AddFormatToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.AddFormatToolStripMenuItem.Text = "Add Formatting"
        '
        'AdministrationPrintMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1125, 535)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvFields)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvPrintMappings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationPrintMapping"
        Me.Text = "Print Mappings"
        Me.mnuFields.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvPrintMappings As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuFields As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenExpressionDesignerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
