<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRunThisModelNative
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
        Me.ModelPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ScanningPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RecipeDisplayPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.StartCycleButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.QuickAccessEditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CycleTypeLabel = New System.Windows.Forms.Label()
        Me.CycleTypeCB = New System.Windows.Forms.ComboBox()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ModelPanel
        '
        Me.ModelPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ModelPanel.AutoScroll = True
        Me.ModelPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ModelPanel.Location = New System.Drawing.Point(15, 223)
        Me.ModelPanel.Name = "ModelPanel"
        Me.ModelPanel.Size = New System.Drawing.Size(481, 190)
        Me.ModelPanel.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 206)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Model To Run:"
        '
        'ScanningPanel
        '
        Me.ScanningPanel.AutoScroll = True
        Me.ScanningPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ScanningPanel.Location = New System.Drawing.Point(15, 41)
        Me.ScanningPanel.Name = "ScanningPanel"
        Me.ScanningPanel.Size = New System.Drawing.Size(481, 162)
        Me.ScanningPanel.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Scan Fields:"
        '
        'RecipeDisplayPanel
        '
        Me.RecipeDisplayPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RecipeDisplayPanel.AutoScroll = True
        Me.RecipeDisplayPanel.AutoScrollMinSize = New System.Drawing.Size(1, 1)
        Me.RecipeDisplayPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RecipeDisplayPanel.Location = New System.Drawing.Point(503, 41)
        Me.RecipeDisplayPanel.Name = "RecipeDisplayPanel"
        Me.RecipeDisplayPanel.Size = New System.Drawing.Size(791, 412)
        Me.RecipeDisplayPanel.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(499, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Recipe Fields:"
        '
        'StartCycleButton
        '
        Me.StartCycleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StartCycleButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartCycleButton.Location = New System.Drawing.Point(378, 419)
        Me.StartCycleButton.Name = "StartCycleButton"
        Me.StartCycleButton.Size = New System.Drawing.Size(118, 34)
        Me.StartCycleButton.TabIndex = 10
        Me.StartCycleButton.Text = "Start Cycle"
        Me.StartCycleButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(15, 419)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(118, 34)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickAccessEditToolStripMenuItem, Me.NewToolStripMenuItem, Me.LoadToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1299, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'QuickAccessEditToolStripMenuItem
        '
        Me.QuickAccessEditToolStripMenuItem.Name = "QuickAccessEditToolStripMenuItem"
        Me.QuickAccessEditToolStripMenuItem.Size = New System.Drawing.Size(112, 20)
        Me.QuickAccessEditToolStripMenuItem.Text = "Quick Access Edit"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.LoadToolStripMenuItem.Text = "Load"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'CycleTypeLabel
        '
        Me.CycleTypeLabel.AutoSize = True
        Me.CycleTypeLabel.Location = New System.Drawing.Point(183, 419)
        Me.CycleTypeLabel.Name = "CycleTypeLabel"
        Me.CycleTypeLabel.Size = New System.Drawing.Size(63, 13)
        Me.CycleTypeLabel.TabIndex = 13
        Me.CycleTypeLabel.Text = "Cycle Type:"
        Me.CycleTypeLabel.Visible = False
        '
        'CycleTypeCB
        '
        Me.CycleTypeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CycleTypeCB.FormattingEnabled = True
        Me.CycleTypeCB.Location = New System.Drawing.Point(252, 419)
        Me.CycleTypeCB.Name = "CycleTypeCB"
        Me.CycleTypeCB.Size = New System.Drawing.Size(121, 21)
        Me.CycleTypeCB.TabIndex = 14
        Me.CycleTypeCB.Visible = False
        '
        'frmRunThisModelNative
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1299, 464)
        Me.Controls.Add(Me.CycleTypeCB)
        Me.Controls.Add(Me.CycleTypeLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.StartCycleButton)
        Me.Controls.Add(Me.RecipeDisplayPanel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ModelPanel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ScanningPanel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(723, 336)
        Me.Name = "frmRunThisModelNative"
        Me.Text = "Run This Model"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ModelPanel As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents ScanningPanel As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents RecipeDisplayPanel As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents StartCycleButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents QuickAccessEditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CycleTypeLabel As Label
    Friend WithEvents CycleTypeCB As ComboBox
End Class
