<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationAutoStart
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
        Me.NameView = New System.Windows.Forms.ListView()
        Me.NameViewContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ETag = New System.Windows.Forms.TextBox()
        Me.EVal = New System.Windows.Forms.TextBox()
        Me.TTag = New System.Windows.Forms.TextBox()
        Me.TVal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WriteBack = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WriteBackContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddWriteBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveWriteBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScanItem = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ScanItemContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddScanItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveScanItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TxtEdit = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ScanItemAssignmentCB = New System.Windows.Forms.ComboBox()
        Me.NameViewContextMenu.SuspendLayout()
        Me.WriteBackContextMenu.SuspendLayout()
        Me.ScanItemContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'NameView
        '
        Me.NameView.ContextMenuStrip = Me.NameViewContextMenu
        Me.NameView.HideSelection = False
        Me.NameView.Location = New System.Drawing.Point(13, 13)
        Me.NameView.Name = "NameView"
        Me.NameView.Size = New System.Drawing.Size(160, 201)
        Me.NameView.TabIndex = 0
        Me.NameView.UseCompatibleStateImageBehavior = False
        Me.NameView.View = System.Windows.Forms.View.List
        '
        'NameViewContextMenu
        '
        Me.NameViewContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddSourceToolStripMenuItem, Me.RemoveSourceToolStripMenuItem})
        Me.NameViewContextMenu.Name = "NameViewContextMenu"
        Me.NameViewContextMenu.Size = New System.Drawing.Size(118, 48)
        '
        'AddSourceToolStripMenuItem
        '
        Me.AddSourceToolStripMenuItem.Name = "AddSourceToolStripMenuItem"
        Me.AddSourceToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.AddSourceToolStripMenuItem.Text = "Add"
        '
        'RemoveSourceToolStripMenuItem
        '
        Me.RemoveSourceToolStripMenuItem.Name = "RemoveSourceToolStripMenuItem"
        Me.RemoveSourceToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.RemoveSourceToolStripMenuItem.Text = "Remove"
        '
        'ETag
        '
        Me.ETag.Location = New System.Drawing.Point(266, 31)
        Me.ETag.Name = "ETag"
        Me.ETag.Size = New System.Drawing.Size(266, 20)
        Me.ETag.TabIndex = 1
        '
        'EVal
        '
        Me.EVal.Location = New System.Drawing.Point(179, 73)
        Me.EVal.Name = "EVal"
        Me.EVal.Size = New System.Drawing.Size(353, 20)
        Me.EVal.TabIndex = 2
        '
        'TTag
        '
        Me.TTag.Location = New System.Drawing.Point(266, 113)
        Me.TTag.Name = "TTag"
        Me.TTag.Size = New System.Drawing.Size(266, 20)
        Me.TTag.TabIndex = 3
        '
        'TVal
        '
        Me.TVal.Location = New System.Drawing.Point(179, 153)
        Me.TVal.Name = "TVal"
        Me.TVal.Size = New System.Drawing.Size(353, 20)
        Me.TVal.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(179, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Evaluation Tag"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(179, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Evaluation Value"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(179, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Trigger Tag"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(179, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Trigger Value"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(179, 178)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Scan Item Assignment"
        '
        'WriteBack
        '
        Me.WriteBack.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.WriteBack.ContextMenuStrip = Me.WriteBackContextMenu
        Me.WriteBack.FullRowSelect = True
        Me.WriteBack.LabelEdit = True
        Me.WriteBack.Location = New System.Drawing.Point(13, 220)
        Me.WriteBack.Name = "WriteBack"
        Me.WriteBack.Size = New System.Drawing.Size(519, 150)
        Me.WriteBack.TabIndex = 11
        Me.WriteBack.UseCompatibleStateImageBehavior = False
        Me.WriteBack.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Write Back Tag"
        Me.ColumnHeader1.Width = 173
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Write Back Value"
        Me.ColumnHeader2.Width = 336
        '
        'WriteBackContextMenu
        '
        Me.WriteBackContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddWriteBackToolStripMenuItem, Me.RemoveWriteBackToolStripMenuItem})
        Me.WriteBackContextMenu.Name = "WriteBackContextMenu"
        Me.WriteBackContextMenu.Size = New System.Drawing.Size(124, 48)
        '
        'AddWriteBackToolStripMenuItem
        '
        Me.AddWriteBackToolStripMenuItem.Name = "AddWriteBackToolStripMenuItem"
        Me.AddWriteBackToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.AddWriteBackToolStripMenuItem.Text = "Add Item"
        '
        'RemoveWriteBackToolStripMenuItem
        '
        Me.RemoveWriteBackToolStripMenuItem.Name = "RemoveWriteBackToolStripMenuItem"
        Me.RemoveWriteBackToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.RemoveWriteBackToolStripMenuItem.Text = "Remove "
        '
        'ScanItem
        '
        Me.ScanItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ScanItem.ContextMenuStrip = Me.ScanItemContextMenu
        Me.ScanItem.FullRowSelect = True
        Me.ScanItem.LabelEdit = True
        Me.ScanItem.Location = New System.Drawing.Point(538, 13)
        Me.ScanItem.Name = "ScanItem"
        Me.ScanItem.Size = New System.Drawing.Size(382, 357)
        Me.ScanItem.TabIndex = 12
        Me.ScanItem.UseCompatibleStateImageBehavior = False
        Me.ScanItem.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Scan Item"
        Me.ColumnHeader3.Width = 98
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Source Tag"
        Me.ColumnHeader4.Width = 280
        '
        'ScanItemContextMenu
        '
        Me.ScanItemContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddScanItemToolStripMenuItem, Me.RemoveScanItemToolStripMenuItem})
        Me.ScanItemContextMenu.Name = "ContextMenuStrip2"
        Me.ScanItemContextMenu.Size = New System.Drawing.Size(124, 48)
        '
        'AddScanItemToolStripMenuItem
        '
        Me.AddScanItemToolStripMenuItem.Name = "AddScanItemToolStripMenuItem"
        Me.AddScanItemToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.AddScanItemToolStripMenuItem.Text = "Add Item"
        '
        'RemoveScanItemToolStripMenuItem
        '
        Me.RemoveScanItemToolStripMenuItem.Name = "RemoveScanItemToolStripMenuItem"
        Me.RemoveScanItemToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.RemoveScanItemToolStripMenuItem.Text = "Remove"
        '
        'TxtEdit
        '
        Me.TxtEdit.Location = New System.Drawing.Point(959, 349)
        Me.TxtEdit.Name = "TxtEdit"
        Me.TxtEdit.Size = New System.Drawing.Size(100, 20)
        Me.TxtEdit.TabIndex = 13
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(179, 30)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 21)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Tag"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(179, 112)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 22)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Tag"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ScanItemAssignmentCB
        '
        Me.ScanItemAssignmentCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScanItemAssignmentCB.FormattingEnabled = True
        Me.ScanItemAssignmentCB.Location = New System.Drawing.Point(179, 194)
        Me.ScanItemAssignmentCB.Name = "ScanItemAssignmentCB"
        Me.ScanItemAssignmentCB.Size = New System.Drawing.Size(350, 21)
        Me.ScanItemAssignmentCB.TabIndex = 16
        '
        'AdministrationAutoStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(930, 377)
        Me.Controls.Add(Me.ScanItemAssignmentCB)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TxtEdit)
        Me.Controls.Add(Me.ScanItem)
        Me.Controls.Add(Me.WriteBack)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TVal)
        Me.Controls.Add(Me.TTag)
        Me.Controls.Add(Me.EVal)
        Me.Controls.Add(Me.ETag)
        Me.Controls.Add(Me.NameView)
        Me.Name = "AdministrationAutoStart"
        Me.Text = "AdministrationAutoStart"
        Me.NameViewContextMenu.ResumeLayout(False)
        Me.WriteBackContextMenu.ResumeLayout(False)
        Me.ScanItemContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NameView As System.Windows.Forms.ListView
    Friend WithEvents ETag As System.Windows.Forms.TextBox
    Friend WithEvents EVal As System.Windows.Forms.TextBox
    Friend WithEvents TTag As System.Windows.Forms.TextBox
    Friend WithEvents TVal As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WriteBack As System.Windows.Forms.ListView
    Friend WithEvents ScanItem As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TxtEdit As System.Windows.Forms.TextBox
    Friend WithEvents WriteBackContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddWriteBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveWriteBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanItemContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddScanItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveScanItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NameViewContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ScanItemAssignmentCB As System.Windows.Forms.ComboBox
End Class
