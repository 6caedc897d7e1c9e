<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationKeyComponent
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
        Me.lvComponents = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuComponent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvParts = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuPart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddPartNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XxxToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeletePartNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdAddPartNumber = New System.Windows.Forms.Button()
        Me.cmdDeletePartNumber = New System.Windows.Forms.Button()
        Me.cmdAddComponent = New System.Windows.Forms.Button()
        Me.cmdDeleteComponent = New System.Windows.Forms.Button()
        Me.cmdEditComponent = New System.Windows.Forms.Button()
        Me.mnuComponent.SuspendLayout()
        Me.mnuPart.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvComponents
        '
        Me.lvComponents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvComponents.ContextMenuStrip = Me.mnuComponent
        Me.lvComponents.FullRowSelect = True
        Me.lvComponents.HideSelection = False
        Me.lvComponents.Location = New System.Drawing.Point(12, 25)
        Me.lvComponents.Name = "lvComponents"
        Me.lvComponents.Size = New System.Drawing.Size(340, 260)
        Me.lvComponents.TabIndex = 4
        Me.lvComponents.UseCompatibleStateImageBehavior = False
        Me.lvComponents.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 114
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Display"
        Me.ColumnHeader3.Width = 214
        '
        'mnuComponent
        '
        Me.mnuComponent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.EditToolStripMenuItem, Me.XxxToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.mnuComponent.Name = "mnuComponent"
        Me.mnuComponent.Size = New System.Drawing.Size(108, 76)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'XxxToolStripMenuItem
        '
        Me.XxxToolStripMenuItem.Name = "XxxToolStripMenuItem"
        Me.XxxToolStripMenuItem.Size = New System.Drawing.Size(104, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Parts / Components"
        '
        'lvParts
        '
        Me.lvParts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvParts.ContextMenuStrip = Me.mnuPart
        Me.lvParts.Enabled = False
        Me.lvParts.HideSelection = False
        Me.lvParts.LabelEdit = True
        Me.lvParts.Location = New System.Drawing.Point(358, 25)
        Me.lvParts.Name = "lvParts"
        Me.lvParts.Size = New System.Drawing.Size(200, 260)
        Me.lvParts.TabIndex = 6
        Me.lvParts.UseCompatibleStateImageBehavior = False
        Me.lvParts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Part Number"
        Me.ColumnHeader1.Width = 187
        '
        'mnuPart
        '
        Me.mnuPart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddPartNumberToolStripMenuItem, Me.XxxToolStripMenuItem1, Me.DeletePartNumberToolStripMenuItem})
        Me.mnuPart.Name = "ContextMenuStrip1"
        Me.mnuPart.Size = New System.Drawing.Size(108, 54)
        '
        'AddPartNumberToolStripMenuItem
        '
        Me.AddPartNumberToolStripMenuItem.Name = "AddPartNumberToolStripMenuItem"
        Me.AddPartNumberToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AddPartNumberToolStripMenuItem.Text = "Add"
        '
        'XxxToolStripMenuItem1
        '
        Me.XxxToolStripMenuItem1.Name = "XxxToolStripMenuItem1"
        Me.XxxToolStripMenuItem1.Size = New System.Drawing.Size(104, 6)
        '
        'DeletePartNumberToolStripMenuItem
        '
        Me.DeletePartNumberToolStripMenuItem.Name = "DeletePartNumberToolStripMenuItem"
        Me.DeletePartNumberToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeletePartNumberToolStripMenuItem.Text = "Delete"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(358, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Part Numbers"
        '
        'cmdAddPartNumber
        '
        Me.cmdAddPartNumber.Location = New System.Drawing.Point(402, 291)
        Me.cmdAddPartNumber.Name = "cmdAddPartNumber"
        Me.cmdAddPartNumber.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddPartNumber.TabIndex = 23
        Me.cmdAddPartNumber.Text = "Add"
        Me.cmdAddPartNumber.UseVisualStyleBackColor = True
        '
        'cmdDeletePartNumber
        '
        Me.cmdDeletePartNumber.Location = New System.Drawing.Point(483, 291)
        Me.cmdDeletePartNumber.Name = "cmdDeletePartNumber"
        Me.cmdDeletePartNumber.Size = New System.Drawing.Size(75, 22)
        Me.cmdDeletePartNumber.TabIndex = 22
        Me.cmdDeletePartNumber.Text = "Delete"
        Me.cmdDeletePartNumber.UseVisualStyleBackColor = True
        '
        'cmdAddComponent
        '
        Me.cmdAddComponent.Location = New System.Drawing.Point(115, 291)
        Me.cmdAddComponent.Name = "cmdAddComponent"
        Me.cmdAddComponent.Size = New System.Drawing.Size(75, 22)
        Me.cmdAddComponent.TabIndex = 25
        Me.cmdAddComponent.Text = "Add"
        Me.cmdAddComponent.UseVisualStyleBackColor = True
        '
        'cmdDeleteComponent
        '
        Me.cmdDeleteComponent.Location = New System.Drawing.Point(277, 291)
        Me.cmdDeleteComponent.Name = "cmdDeleteComponent"
        Me.cmdDeleteComponent.Size = New System.Drawing.Size(75, 22)
        Me.cmdDeleteComponent.TabIndex = 24
        Me.cmdDeleteComponent.Text = "Delete"
        Me.cmdDeleteComponent.UseVisualStyleBackColor = True
        '
        'cmdEditComponent
        '
        Me.cmdEditComponent.Location = New System.Drawing.Point(196, 291)
        Me.cmdEditComponent.Name = "cmdEditComponent"
        Me.cmdEditComponent.Size = New System.Drawing.Size(75, 22)
        Me.cmdEditComponent.TabIndex = 26
        Me.cmdEditComponent.Text = "Edit"
        Me.cmdEditComponent.UseVisualStyleBackColor = True
        '
        'AdministrationKeyComponent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 325)
        Me.Controls.Add(Me.cmdEditComponent)
        Me.Controls.Add(Me.cmdAddComponent)
        Me.Controls.Add(Me.cmdDeleteComponent)
        Me.Controls.Add(Me.cmdAddPartNumber)
        Me.Controls.Add(Me.cmdDeletePartNumber)
        Me.Controls.Add(Me.lvParts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvComponents)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationKeyComponent"
        Me.Text = "Key Components"
        Me.mnuComponent.ResumeLayout(False)
        Me.mnuPart.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvComponents As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvParts As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuComponent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddPartNumberToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletePartNumberToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdAddPartNumber As System.Windows.Forms.Button
    Friend WithEvents cmdDeletePartNumber As System.Windows.Forms.Button
    Friend WithEvents cmdAddComponent As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteComponent As System.Windows.Forms.Button
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XxxToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XxxToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdEditComponent As System.Windows.Forms.Button
End Class
