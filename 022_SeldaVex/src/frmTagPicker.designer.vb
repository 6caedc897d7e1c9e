<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTagPicker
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
        Me.pGeneralTagPick = New System.Windows.Forms.Panel()
        Me.lbSelectedTags = New System.Windows.Forms.ListBox()
        Me.btnAddTag = New System.Windows.Forms.Button()
        Me.tbAddTag = New System.Windows.Forms.TextBox()
        Me.pSpecificTagPick = New System.Windows.Forms.Panel()
        Me.lvSpecificTags = New System.Windows.Forms.ListView()
        Me.Field = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TagValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFromTaglist = New System.Windows.Forms.Button()
        Me.btnRemoveTag = New System.Windows.Forms.Button()
        Me.lvTagList = New System.Windows.Forms.ListView()
        Me.colTagGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.WriteTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterCancelButton = New System.Windows.Forms.Button()
        Me.FilterBox = New System.Windows.Forms.TextBox()
        Me.FilterButton = New System.Windows.Forms.Button()
        Me.ResultsLabel = New System.Windows.Forms.Label()
        Me.pGeneralTagPick.SuspendLayout()
        Me.pSpecificTagPick.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pGeneralTagPick
        '
        Me.pGeneralTagPick.Controls.Add(Me.lbSelectedTags)
        Me.pGeneralTagPick.Controls.Add(Me.btnAddTag)
        Me.pGeneralTagPick.Controls.Add(Me.tbAddTag)
        Me.pGeneralTagPick.Location = New System.Drawing.Point(652, 12)
        Me.pGeneralTagPick.Name = "pGeneralTagPick"
        Me.pGeneralTagPick.Size = New System.Drawing.Size(363, 430)
        Me.pGeneralTagPick.TabIndex = 1
        '
        'lbSelectedTags
        '
        Me.lbSelectedTags.FormattingEnabled = True
        Me.lbSelectedTags.HorizontalScrollbar = True
        Me.lbSelectedTags.Location = New System.Drawing.Point(4, 3)
        Me.lbSelectedTags.Name = "lbSelectedTags"
        Me.lbSelectedTags.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbSelectedTags.Size = New System.Drawing.Size(356, 381)
        Me.lbSelectedTags.TabIndex = 2
        '
        'btnAddTag
        '
        Me.btnAddTag.Location = New System.Drawing.Point(288, 388)
        Me.btnAddTag.Name = "btnAddTag"
        Me.btnAddTag.Size = New System.Drawing.Size(72, 23)
        Me.btnAddTag.TabIndex = 1
        Me.btnAddTag.Text = "Add"
        Me.btnAddTag.UseVisualStyleBackColor = True
        '
        'tbAddTag
        '
        Me.tbAddTag.Location = New System.Drawing.Point(3, 390)
        Me.tbAddTag.Name = "tbAddTag"
        Me.tbAddTag.Size = New System.Drawing.Size(276, 20)
        Me.tbAddTag.TabIndex = 0
        '
        'pSpecificTagPick
        '
        Me.pSpecificTagPick.Controls.Add(Me.lvSpecificTags)
        Me.pSpecificTagPick.Location = New System.Drawing.Point(651, 13)
        Me.pSpecificTagPick.Name = "pSpecificTagPick"
        Me.pSpecificTagPick.Size = New System.Drawing.Size(365, 426)
        Me.pSpecificTagPick.TabIndex = 6
        '
        'lvSpecificTags
        '
        Me.lvSpecificTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Field, Me.TagValue})
        Me.lvSpecificTags.FullRowSelect = True
        Me.lvSpecificTags.GridLines = True
        Me.lvSpecificTags.HideSelection = False
        Me.lvSpecificTags.Location = New System.Drawing.Point(4, 2)
        Me.lvSpecificTags.MultiSelect = False
        Me.lvSpecificTags.Name = "lvSpecificTags"
        Me.lvSpecificTags.Size = New System.Drawing.Size(358, 406)
        Me.lvSpecificTags.TabIndex = 0
        Me.lvSpecificTags.UseCompatibleStateImageBehavior = False
        Me.lvSpecificTags.View = System.Windows.Forms.View.Details
        '
        'Field
        '
        Me.Field.Text = "Field"
        Me.Field.Width = 166
        '
        'TagValue
        '
        Me.TagValue.Text = "Tag or Value"
        Me.TagValue.Width = 187
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(941, 452)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 2
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(860, 452)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFromTaglist
        '
        Me.btnFromTaglist.Location = New System.Drawing.Point(563, 183)
        Me.btnFromTaglist.Name = "btnFromTaglist"
        Me.btnFromTaglist.Size = New System.Drawing.Size(70, 23)
        Me.btnFromTaglist.TabIndex = 4
        Me.btnFromTaglist.Text = "Add →"
        Me.btnFromTaglist.UseVisualStyleBackColor = True
        '
        'btnRemoveTag
        '
        Me.btnRemoveTag.Location = New System.Drawing.Point(651, 452)
        Me.btnRemoveTag.Name = "btnRemoveTag"
        Me.btnRemoveTag.Size = New System.Drawing.Size(84, 23)
        Me.btnRemoveTag.TabIndex = 5
        Me.btnRemoveTag.Text = "Delete"
        Me.btnRemoveTag.UseVisualStyleBackColor = True
        '
        'lvTagList
        '
        Me.lvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagGroup, Me.colTag, Me.ColumnHeader1})
        Me.lvTagList.GridLines = True
        Me.lvTagList.Location = New System.Drawing.Point(12, 14)
        Me.lvTagList.Name = "lvTagList"
        Me.lvTagList.Size = New System.Drawing.Size(529, 407)
        Me.lvTagList.TabIndex = 7
        Me.lvTagList.UseCompatibleStateImageBehavior = False
        Me.lvTagList.View = System.Windows.Forms.View.Details
        '
        'colTagGroup
        '
        Me.colTagGroup.Text = "TAGGROUP"
        Me.colTagGroup.Width = 156
        '
        'colTag
        '
        Me.colTag.Text = "TAG"
        Me.colTag.Width = 188
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Alias"
        Me.ColumnHeader1.Width = 178
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WriteTagToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(126, 26)
        '
        'WriteTagToolStripMenuItem
        '
        Me.WriteTagToolStripMenuItem.Name = "WriteTagToolStripMenuItem"
        Me.WriteTagToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.WriteTagToolStripMenuItem.Text = "Write Tag"
        '
        'FilterCancelButton
        '
        Me.FilterCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterCancelButton.FlatAppearance.BorderSize = 0
        Me.FilterCancelButton.ForeColor = System.Drawing.Color.Red
        Me.FilterCancelButton.Location = New System.Drawing.Point(179, 428)
        Me.FilterCancelButton.Name = "FilterCancelButton"
        Me.FilterCancelButton.Size = New System.Drawing.Size(17, 20)
        Me.FilterCancelButton.TabIndex = 17
        Me.FilterCancelButton.Text = "X"
        Me.FilterCancelButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.FilterCancelButton.UseVisualStyleBackColor = True
        '
        'FilterBox
        '
        Me.FilterBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterBox.Location = New System.Drawing.Point(12, 427)
        Me.FilterBox.Name = "FilterBox"
        Me.FilterBox.Size = New System.Drawing.Size(165, 22)
        Me.FilterBox.TabIndex = 16
        '
        'FilterButton
        '
        Me.FilterButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterButton.Location = New System.Drawing.Point(197, 426)
        Me.FilterButton.Name = "FilterButton"
        Me.FilterButton.Size = New System.Drawing.Size(75, 24)
        Me.FilterButton.TabIndex = 15
        Me.FilterButton.Text = "Filter"
        Me.FilterButton.UseVisualStyleBackColor = True
        '
        'ResultsLabel
        '
        Me.ResultsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResultsLabel.AutoSize = True
        Me.ResultsLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultsLabel.Location = New System.Drawing.Point(278, 426)
        Me.ResultsLabel.Name = "ResultsLabel"
        Me.ResultsLabel.Size = New System.Drawing.Size(0, 16)
        Me.ResultsLabel.TabIndex = 18
        '
        'frmTagPicker
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1020, 483)
        Me.ControlBox = False
        Me.Controls.Add(Me.ResultsLabel)
        Me.Controls.Add(Me.FilterCancelButton)
        Me.Controls.Add(Me.FilterBox)
        Me.Controls.Add(Me.FilterButton)
        Me.Controls.Add(Me.lvTagList)
        Me.Controls.Add(Me.btnRemoveTag)
        Me.Controls.Add(Me.btnFromTaglist)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.pSpecificTagPick)
        Me.Controls.Add(Me.pGeneralTagPick)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmTagPicker"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Pick Tags"
        Me.pGeneralTagPick.ResumeLayout(False)
        Me.pGeneralTagPick.PerformLayout()
        Me.pSpecificTagPick.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pGeneralTagPick As System.Windows.Forms.Panel
    Friend WithEvents lbSelectedTags As System.Windows.Forms.ListBox
    Friend WithEvents btnAddTag As System.Windows.Forms.Button
    Friend WithEvents tbAddTag As System.Windows.Forms.TextBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFromTaglist As System.Windows.Forms.Button
    Friend WithEvents btnRemoveTag As System.Windows.Forms.Button
    Friend WithEvents pSpecificTagPick As System.Windows.Forms.Panel
    Friend WithEvents lvSpecificTags As System.Windows.Forms.ListView
    Friend WithEvents Field As System.Windows.Forms.ColumnHeader
    Friend WithEvents TagValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvTagList As System.Windows.Forms.ListView
    Friend WithEvents colTagGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents WriteTagToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents FilterCancelButton As Button
    Friend WithEvents FilterBox As TextBox
    Friend WithEvents FilterButton As Button
    Friend WithEvents ResultsLabel As Label
End Class
