<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TernaryExpressionPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.pnlElement1 = New System.Windows.Forms.Panel
        Me.mnuElement1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSet1 = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlElement3 = New System.Windows.Forms.Panel
        Me.mnuElement3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu3Expression = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetElement3 = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlElement2 = New System.Windows.Forms.Panel
        Me.mnuElement2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu2Expression = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetElement2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteTree = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuElement1.SuspendLayout()
        Me.mnuElement3.SuspendLayout()
        Me.mnuElement2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlElement1
        '
        Me.pnlElement1.BackColor = System.Drawing.Color.Gray
        Me.pnlElement1.ContextMenuStrip = Me.mnuElement1
        Me.pnlElement1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlElement1.Location = New System.Drawing.Point(130, 3)
        Me.pnlElement1.Name = "pnlElement1"
        Me.pnlElement1.Size = New System.Drawing.Size(100, 70)
        Me.pnlElement1.TabIndex = 0
        '
        'mnuElement1
        '
        Me.mnuElement1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSet1, Me.mnuDeleteTree})
        Me.mnuElement1.Name = "mnuExpression1"
        Me.mnuElement1.Size = New System.Drawing.Size(153, 70)
        '
        'mnuSet1
        '
        Me.mnuSet1.Name = "mnuSet1"
        Me.mnuSet1.Size = New System.Drawing.Size(152, 22)
        Me.mnuSet1.Text = "Set..."
        '
        'pnlElement3
        '
        Me.pnlElement3.BackColor = System.Drawing.Color.Gray
        Me.pnlElement3.ContextMenuStrip = Me.mnuElement3
        Me.pnlElement3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlElement3.Location = New System.Drawing.Point(257, 91)
        Me.pnlElement3.Name = "pnlElement3"
        Me.pnlElement3.Size = New System.Drawing.Size(100, 70)
        Me.pnlElement3.TabIndex = 1
        '
        'mnuElement3
        '
        Me.mnuElement3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu3Expression, Me.mnuSetElement3})
        Me.mnuElement3.Name = "mnuExpression1"
        Me.mnuElement3.Size = New System.Drawing.Size(141, 48)
        '
        'mnu3Expression
        '
        Me.mnu3Expression.Name = "mnu3Expression"
        Me.mnu3Expression.Size = New System.Drawing.Size(140, 22)
        Me.mnu3Expression.Text = "Is Expression"
        '
        'mnuSetElement3
        '
        Me.mnuSetElement3.Name = "mnuSetElement3"
        Me.mnuSetElement3.Size = New System.Drawing.Size(140, 22)
        Me.mnuSetElement3.Text = "Set..."
        '
        'pnlElement2
        '
        Me.pnlElement2.BackColor = System.Drawing.Color.Gray
        Me.pnlElement2.ContextMenuStrip = Me.mnuElement2
        Me.pnlElement2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlElement2.Location = New System.Drawing.Point(3, 91)
        Me.pnlElement2.Name = "pnlElement2"
        Me.pnlElement2.Size = New System.Drawing.Size(100, 70)
        Me.pnlElement2.TabIndex = 2
        '
        'mnuElement2
        '
        Me.mnuElement2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu2Expression, Me.mnuSetElement2})
        Me.mnuElement2.Name = "mnuExpression1"
        Me.mnuElement2.Size = New System.Drawing.Size(141, 48)
        '
        'mnu2Expression
        '
        Me.mnu2Expression.Name = "mnu2Expression"
        Me.mnu2Expression.Size = New System.Drawing.Size(140, 22)
        Me.mnu2Expression.Text = "Is Expression"
        '
        'mnuSetElement2
        '
        Me.mnuSetElement2.Name = "mnuSetElement2"
        Me.mnuSetElement2.Size = New System.Drawing.Size(140, 22)
        Me.mnuSetElement2.Text = "Set..."
        '
        'mnuDeleteTree
        '
        Me.mnuDeleteTree.Name = "mnuDeleteTree"
        Me.mnuDeleteTree.Size = New System.Drawing.Size(152, 22)
        Me.mnuDeleteTree.Text = "Delete Tree"
        '
        'TernaryExpressionPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlElement2)
        Me.Controls.Add(Me.pnlElement3)
        Me.Controls.Add(Me.pnlElement1)
        Me.Name = "TernaryExpressionPanel"
        Me.Size = New System.Drawing.Size(360, 164)
        Me.mnuElement1.ResumeLayout(False)
        Me.mnuElement3.ResumeLayout(False)
        Me.mnuElement2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlElement1 As System.Windows.Forms.Panel
    Friend WithEvents pnlElement3 As System.Windows.Forms.Panel
    Friend WithEvents pnlElement2 As System.Windows.Forms.Panel
    Friend WithEvents mnuElement2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu2Expression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuElement3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu3Expression As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuElement1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSet1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetElement2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetElement3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteTree As System.Windows.Forms.ToolStripMenuItem

End Class
