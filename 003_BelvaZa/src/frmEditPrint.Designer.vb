<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPrint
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
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.pbPrint = New System.Windows.Forms.PictureBox()
        Me.mnuImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyToClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintFromDashboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenInWindows = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLayouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvVariables = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdCopy = New System.Windows.Forms.Button()
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdPrint
        '
        Me.cmdPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.Location = New System.Drawing.Point(618, 531)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(250, 69)
        Me.cmdPrint.TabIndex = 7
        Me.cmdPrint.Text = "PRINT"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'pbPrint
        '
        Me.pbPrint.ContextMenuStrip = Me.mnuImage
        Me.pbPrint.Location = New System.Drawing.Point(618, 12)
        Me.pbPrint.Name = "pbPrint"
        Me.pbPrint.Size = New System.Drawing.Size(505, 513)
        Me.pbPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPrint.TabIndex = 6
        Me.pbPrint.TabStop = False
        '
        'mnuImage
        '
        Me.mnuImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyToClipboard, Me.mnuPrintFromDashboard, Me.mnuOpenInWindows, Me.mnuLayouts, Me.SaveAsToolStripMenuItem})
        Me.mnuImage.Name = "mnuImage"
        Me.mnuImage.Size = New System.Drawing.Size(241, 136)
        '
        'mnuCopyToClipboard
        '
        Me.mnuCopyToClipboard.Name = "mnuCopyToClipboard"
        Me.mnuCopyToClipboard.Size = New System.Drawing.Size(240, 22)
        Me.mnuCopyToClipboard.Text = "Copy to Clipboard"
        '
        'mnuPrintFromDashboard
        '
        Me.mnuPrintFromDashboard.Name = "mnuPrintFromDashboard"
        Me.mnuPrintFromDashboard.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintFromDashboard.Text = "Print From Dashboard"
        '
        'mnuOpenInWindows
        '
        Me.mnuOpenInWindows.Name = "mnuOpenInWindows"
        Me.mnuOpenInWindows.Size = New System.Drawing.Size(240, 22)
        Me.mnuOpenInWindows.Text = "Open in Associated Application"
        '
        'mnuLayouts
        '
        Me.mnuLayouts.Name = "mnuLayouts"
        Me.mnuLayouts.Size = New System.Drawing.Size(240, 22)
        Me.mnuLayouts.Text = "Change Layout"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Value Mappings"
        '
        'lvVariables
        '
        Me.lvVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvVariables.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvVariables.FullRowSelect = True
        Me.lvVariables.HideSelection = False
        Me.lvVariables.Location = New System.Drawing.Point(12, 28)
        Me.lvVariables.MultiSelect = False
        Me.lvVariables.Name = "lvVariables"
        Me.lvVariables.Size = New System.Drawing.Size(600, 572)
        Me.lvVariables.TabIndex = 8
        Me.lvVariables.UseCompatibleStateImageBehavior = False
        Me.lvVariables.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Label Text"
        Me.ColumnHeader1.Width = 247
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Barcode Text"
        Me.ColumnHeader2.Width = 343
        '
        'cmdCopy
        '
        Me.cmdCopy.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.Location = New System.Drawing.Point(873, 531)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(250, 69)
        Me.cmdCopy.TabIndex = 10
        Me.cmdCopy.Text = "COPY"
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'frmEditPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1135, 612)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvVariables)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.pbPrint)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmEditPrint"
        Me.Text = "Edit Print Window"
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuImage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents pbPrint As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvVariables As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents mnuImage As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyToClipboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintFromDashboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenInWindows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayouts As System.Windows.Forms.ToolStripMenuItem
End Class
