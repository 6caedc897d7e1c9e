<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpressionBuilder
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
        Me.tvExpression = New System.Windows.Forms.TreeView()
        Me.mnuElement = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConvertToExpressionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuElement.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvExpression
        '
        Me.tvExpression.Location = New System.Drawing.Point(13, 13)
        Me.tvExpression.Name = "tvExpression"
        Me.tvExpression.Size = New System.Drawing.Size(357, 398)
        Me.tvExpression.TabIndex = 0
        '
        'mnuElement
        '
        Me.mnuElement.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.ConvertToExpressionToolStripMenuItem})
        Me.mnuElement.Name = "mnuElement"
        Me.mnuElement.Size = New System.Drawing.Size(189, 48)
        '
        'ConvertToExpressionToolStripMenuItem
        '
        Me.ConvertToExpressionToolStripMenuItem.Name = "ConvertToExpressionToolStripMenuItem"
        Me.ConvertToExpressionToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ConvertToExpressionToolStripMenuItem.Text = "Convert to Expression"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'ExpressionBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 596)
        Me.Controls.Add(Me.tvExpression)
        Me.Name = "ExpressionBuilder"
        Me.Text = "ExpressionBuilder"
        Me.mnuElement.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvExpression As TreeView
    Friend WithEvents mnuElement As ContextMenuStrip
    Friend WithEvents ConvertToExpressionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
End Class
