<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReprints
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReprints))
        Me.lvOutputTables = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvRecords = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LayoutStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UpdateLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pbPrint = New System.Windows.Forms.PictureBox()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.txtSerial = New System.Windows.Forms.TextBox()
        Me.cmdKeyboard = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.mnuImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyToClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDashboardPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenInWindows = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.pbLayoutNameLabel = New System.Windows.Forms.Label()
        Me.LayoutStrip.SuspendLayout()
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvOutputTables
        '
        Me.lvOutputTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvOutputTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvOutputTables.FullRowSelect = True
        Me.lvOutputTables.HideSelection = False
        Me.lvOutputTables.Location = New System.Drawing.Point(12, 25)
        Me.lvOutputTables.MultiSelect = False
        Me.lvOutputTables.Name = "lvOutputTables"
        Me.lvOutputTables.Size = New System.Drawing.Size(513, 158)
        Me.lvOutputTables.TabIndex = 0
        Me.lvOutputTables.UseCompatibleStateImageBehavior = False
        Me.lvOutputTables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Output Tables"
        Me.ColumnHeader1.Width = 470
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Available Output Tables"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 186)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Records"
        '
        'lvRecords
        '
        Me.lvRecords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvRecords.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvRecords.ContextMenuStrip = Me.LayoutStrip
        Me.lvRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvRecords.FullRowSelect = True
        Me.lvRecords.HideSelection = False
        Me.lvRecords.Location = New System.Drawing.Point(12, 202)
        Me.lvRecords.MultiSelect = False
        Me.lvRecords.Name = "lvRecords"
        Me.lvRecords.Size = New System.Drawing.Size(513, 325)
        Me.lvRecords.TabIndex = 2
        Me.lvRecords.UseCompatibleStateImageBehavior = False
        Me.lvRecords.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Serial Number"
        Me.ColumnHeader2.Width = 267
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Run Date"
        Me.ColumnHeader3.Width = 232
        '
        'LayoutStrip
        '
        Me.LayoutStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateLayoutToolStripMenuItem})
        Me.LayoutStrip.Name = "LayoutStrip"
        Me.LayoutStrip.Size = New System.Drawing.Size(152, 26)
        '
        'UpdateLayoutToolStripMenuItem
        '
        Me.UpdateLayoutToolStripMenuItem.Name = "UpdateLayoutToolStripMenuItem"
        Me.UpdateLayoutToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.UpdateLayoutToolStripMenuItem.Text = "Update Layout"
        '
        'pbPrint
        '
        Me.pbPrint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPrint.Location = New System.Drawing.Point(531, 41)
        Me.pbPrint.Name = "pbPrint"
        Me.pbPrint.Size = New System.Drawing.Size(505, 485)
        Me.pbPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPrint.TabIndex = 4
        Me.pbPrint.TabStop = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.Location = New System.Drawing.Point(531, 545)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(249, 69)
        Me.cmdPrint.TabIndex = 5
        Me.cmdPrint.Text = "PRINT"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.Location = New System.Drawing.Point(405, 545)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(120, 28)
        Me.cmdSearch.TabIndex = 6
        Me.cmdSearch.Text = "SEARCH"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'txtSerial
        '
        Me.txtSerial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial.Location = New System.Drawing.Point(12, 546)
        Me.txtSerial.Name = "txtSerial"
        Me.txtSerial.Size = New System.Drawing.Size(387, 26)
        Me.txtSerial.TabIndex = 7
        '
        'cmdKeyboard
        '
        Me.cmdKeyboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdKeyboard.Image = CType(resources.GetObject("cmdKeyboard.Image"), System.Drawing.Image)
        Me.cmdKeyboard.Location = New System.Drawing.Point(12, 578)
        Me.cmdKeyboard.Name = "cmdKeyboard"
        Me.cmdKeyboard.Size = New System.Drawing.Size(57, 36)
        Me.cmdKeyboard.TabIndex = 8
        Me.cmdKeyboard.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 530)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(320, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Search for Serial Number - (Will accept full serial or just the ending)"
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.Location = New System.Drawing.Point(787, 545)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(249, 69)
        Me.cmdEdit.TabIndex = 10
        Me.cmdEdit.Text = "EDIT"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'mnuImage
        '
        Me.mnuImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyToClipboard, Me.mnuDashboardPrint, Me.mnuOpenInWindows, Me.mnuSaveAs})
        Me.mnuImage.Name = "mnuImage"
        Me.mnuImage.Size = New System.Drawing.Size(241, 92)
        '
        'mnuCopyToClipboard
        '
        Me.mnuCopyToClipboard.Name = "mnuCopyToClipboard"
        Me.mnuCopyToClipboard.Size = New System.Drawing.Size(240, 22)
        Me.mnuCopyToClipboard.Text = "Copy to Clipboard"
        '
        'mnuDashboardPrint
        '
        Me.mnuDashboardPrint.Name = "mnuDashboardPrint"
        Me.mnuDashboardPrint.Size = New System.Drawing.Size(240, 22)
        Me.mnuDashboardPrint.Text = "Print From Dashboard"
        '
        'mnuOpenInWindows
        '
        Me.mnuOpenInWindows.Name = "mnuOpenInWindows"
        Me.mnuOpenInWindows.Size = New System.Drawing.Size(240, 22)
        Me.mnuOpenInWindows.Text = "Open in Associated Application"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(240, 22)
        Me.mnuSaveAs.Text = "Save As..."
        '
        'pbLayoutNameLabel
        '
        Me.pbLayoutNameLabel.AutoSize = True
        Me.pbLayoutNameLabel.Location = New System.Drawing.Point(532, 25)
        Me.pbLayoutNameLabel.Name = "pbLayoutNameLabel"
        Me.pbLayoutNameLabel.Size = New System.Drawing.Size(45, 13)
        Me.pbLayoutNameLabel.TabIndex = 11
        Me.pbLayoutNameLabel.Text = "Layout: "
        '
        'frmReprints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1048, 620)
        Me.Controls.Add(Me.pbLayoutNameLabel)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdKeyboard)
        Me.Controls.Add(Me.txtSerial)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.pbPrint)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvRecords)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvOutputTables)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1064, 658)
        Me.Name = "frmReprints"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Reprint Items"
        Me.LayoutStrip.ResumeLayout(False)
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuImage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvOutputTables As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvRecords As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pbPrint As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents cmdKeyboard As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents mnuImage As ContextMenuStrip
    Friend WithEvents mnuCopyToClipboard As ToolStripMenuItem
    Friend WithEvents mnuDashboardPrint As ToolStripMenuItem
    Friend WithEvents mnuOpenInWindows As ToolStripMenuItem
    Friend WithEvents mnuSaveAs As ToolStripMenuItem
    Friend WithEvents LayoutStrip As ContextMenuStrip
    Friend WithEvents UpdateLayoutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents pbLayoutNameLabel As Label
End Class
