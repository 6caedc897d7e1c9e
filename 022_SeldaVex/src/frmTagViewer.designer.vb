<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTagViewer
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
        Me.lvTagList = New System.Windows.Forms.ListView()
        Me.colTagGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colAlias = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.WriteTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddToMonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFromMonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FilterBox = New System.Windows.Forms.TextBox()
        Me.ResultsLabel = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvTagList
        '
        Me.lvTagList.AllowDrop = True
        Me.lvTagList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagGroup, Me.colTag, Me.colValue, Me.colAlias})
        Me.lvTagList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvTagList.FullRowSelect = True
        Me.lvTagList.GridLines = True
        Me.lvTagList.HideSelection = False
        Me.lvTagList.Location = New System.Drawing.Point(0, 0)
        Me.lvTagList.MultiSelect = False
        Me.lvTagList.Name = "lvTagList"
        Me.lvTagList.Size = New System.Drawing.Size(742, 499)
        Me.lvTagList.TabIndex = 8
        Me.lvTagList.UseCompatibleStateImageBehavior = False
        Me.lvTagList.View = System.Windows.Forms.View.Details
        '
        'colTagGroup
        '
        Me.colTagGroup.Text = "TagGroup"
        Me.colTagGroup.Width = 128
        '
        'colTag
        '
        Me.colTag.Text = "Tag"
        Me.colTag.Width = 168
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 147
        '
        'colAlias
        '
        Me.colAlias.Text = "Alias"
        Me.colAlias.Width = 167
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyTagToolStripMenuItem, Me.ToolStripSeparator1, Me.WriteTagToolStripMenuItem, Me.ToolStripSeparator2, Me.AddToMonitorToolStripMenuItem, Me.RemoveFromMonitorToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(195, 104)
        '
        'CopyTagToolStripMenuItem
        '
        Me.CopyTagToolStripMenuItem.Name = "CopyTagToolStripMenuItem"
        Me.CopyTagToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.CopyTagToolStripMenuItem.Text = "Copy Tag"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(191, 6)
        '
        'WriteTagToolStripMenuItem
        '
        Me.WriteTagToolStripMenuItem.Name = "WriteTagToolStripMenuItem"
        Me.WriteTagToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.WriteTagToolStripMenuItem.Text = "Write Tag"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(191, 6)
        '
        'AddToMonitorToolStripMenuItem
        '
        Me.AddToMonitorToolStripMenuItem.Name = "AddToMonitorToolStripMenuItem"
        Me.AddToMonitorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddToMonitorToolStripMenuItem.Text = "Add to Monitor"
        '
        'RemoveFromMonitorToolStripMenuItem
        '
        Me.RemoveFromMonitorToolStripMenuItem.Name = "RemoveFromMonitorToolStripMenuItem"
        Me.RemoveFromMonitorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.RemoveFromMonitorToolStripMenuItem.Text = "Remove From Monitor"
        Me.RemoveFromMonitorToolStripMenuItem.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(185, 500)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 24)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "Filter"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FilterBox
        '
        Me.FilterBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterBox.Location = New System.Drawing.Point(0, 501)
        Me.FilterBox.Name = "FilterBox"
        Me.FilterBox.Size = New System.Drawing.Size(165, 22)
        Me.FilterBox.TabIndex = 12
        '
        'ResultsLabel
        '
        Me.ResultsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResultsLabel.AutoSize = True
        Me.ResultsLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultsLabel.Location = New System.Drawing.Point(266, 501)
        Me.ResultsLabel.Name = "ResultsLabel"
        Me.ResultsLabel.Size = New System.Drawing.Size(0, 16)
        Me.ResultsLabel.TabIndex = 13
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.ForeColor = System.Drawing.Color.Red
        Me.Button2.Location = New System.Drawing.Point(167, 502)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(17, 20)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "X"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = True
        '
        'frmTagViewer
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(744, 528)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ResultsLabel)
        Me.Controls.Add(Me.FilterBox)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lvTagList)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximumSize = New System.Drawing.Size(768, 2160)
        Me.MinimumSize = New System.Drawing.Size(631, 307)
        Me.Name = "frmTagViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmTagViewer"
        Me.TopMost = True
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents lvTagList As System.Windows.Forms.ListView
    Friend WithEvents colTagGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents WriteTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents AddToMonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFromMonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colAlias As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FilterBox As System.Windows.Forms.TextBox
    Friend WithEvents ResultsLabel As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
