<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicRuleConfigForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicRuleConfigForm))
        Me.DuringCyclePanel = New System.Windows.Forms.Panel()
        Me.DuringCycleLabel = New System.Windows.Forms.Label()
        Me.DuringCycleHelpIcon = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PostCycleHelpIcon = New System.Windows.Forms.PictureBox()
        Me.OtherHelpIcon = New System.Windows.Forms.PictureBox()
        Me.PostCycleLabel = New System.Windows.Forms.Label()
        Me.PostCyclePanel = New System.Windows.Forms.Panel()
        Me.OtherLabel = New System.Windows.Forms.Label()
        Me.OtherPanel = New System.Windows.Forms.Panel()
        Me.DuringCycleContainer = New System.Windows.Forms.Panel()
        Me.PostCycleContainer = New System.Windows.Forms.Panel()
        Me.OtherContainer = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.OpenAdvancedRuleFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoGenerateAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoGenerateSpecificToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DuringCycleHelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PostCycleHelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OtherHelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DuringCycleContainer.SuspendLayout()
        Me.PostCycleContainer.SuspendLayout()
        Me.OtherContainer.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DuringCyclePanel
        '
        Me.DuringCyclePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DuringCyclePanel.AutoScroll = True
        Me.DuringCyclePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DuringCyclePanel.Location = New System.Drawing.Point(4, 29)
        Me.DuringCyclePanel.Name = "DuringCyclePanel"
        Me.DuringCyclePanel.Size = New System.Drawing.Size(980, 96)
        Me.DuringCyclePanel.TabIndex = 0
        '
        'DuringCycleLabel
        '
        Me.DuringCycleLabel.AutoSize = True
        Me.DuringCycleLabel.Location = New System.Drawing.Point(10, 13)
        Me.DuringCycleLabel.Name = "DuringCycleLabel"
        Me.DuringCycleLabel.Size = New System.Drawing.Size(154, 13)
        Me.DuringCycleLabel.TabIndex = 1
        Me.DuringCycleLabel.Text = "Rules Triggered During a Cycle"
        '
        'DuringCycleHelpIcon
        '
        Me.DuringCycleHelpIcon.Image = CType(resources.GetObject("DuringCycleHelpIcon.Image"), System.Drawing.Image)
        Me.DuringCycleHelpIcon.Location = New System.Drawing.Point(170, 6)
        Me.DuringCycleHelpIcon.Name = "DuringCycleHelpIcon"
        Me.DuringCycleHelpIcon.Size = New System.Drawing.Size(20, 20)
        Me.DuringCycleHelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DuringCycleHelpIcon.TabIndex = 2
        Me.DuringCycleHelpIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.DuringCycleHelpIcon, "Rules in this category are triggered on current cycle. In other words during a no" & _
                "rmal run of the CyreTor machine.")
        '
        'PostCycleHelpIcon
        '
        Me.PostCycleHelpIcon.Image = CType(resources.GetObject("PostCycleHelpIcon.Image"), System.Drawing.Image)
        Me.PostCycleHelpIcon.Location = New System.Drawing.Point(170, 3)
        Me.PostCycleHelpIcon.Name = "PostCycleHelpIcon"
        Me.PostCycleHelpIcon.Size = New System.Drawing.Size(20, 20)
        Me.PostCycleHelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PostCycleHelpIcon.TabIndex = 5
        Me.PostCycleHelpIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PostCycleHelpIcon, "Rules in this category are triggered after a cycle. In other words on the histori" & _
                "cal data contained on the CyreTor machine.")
        '
        'OtherHelpIcon
        '
        Me.OtherHelpIcon.Image = CType(resources.GetObject("OtherHelpIcon.Image"), System.Drawing.Image)
        Me.OtherHelpIcon.Location = New System.Drawing.Point(171, 4)
        Me.OtherHelpIcon.Name = "OtherHelpIcon"
        Me.OtherHelpIcon.Size = New System.Drawing.Size(20, 20)
        Me.OtherHelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.OtherHelpIcon.TabIndex = 8
        Me.OtherHelpIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.OtherHelpIcon, "Rules in this category do not fit into the two above, they can be a combination o" & _
                "f the two or not related at all.")
        '
        'PostCycleLabel
        '
        Me.PostCycleLabel.AutoSize = True
        Me.PostCycleLabel.Location = New System.Drawing.Point(10, 9)
        Me.PostCycleLabel.Name = "PostCycleLabel"
        Me.PostCycleLabel.Size = New System.Drawing.Size(145, 13)
        Me.PostCycleLabel.TabIndex = 4
        Me.PostCycleLabel.Text = "Rules Triggered After a Cycle"
        '
        'PostCyclePanel
        '
        Me.PostCyclePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PostCyclePanel.AutoScroll = True
        Me.PostCyclePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PostCyclePanel.Location = New System.Drawing.Point(4, 25)
        Me.PostCyclePanel.Name = "PostCyclePanel"
        Me.PostCyclePanel.Size = New System.Drawing.Size(980, 96)
        Me.PostCyclePanel.TabIndex = 3
        '
        'OtherLabel
        '
        Me.OtherLabel.AutoSize = True
        Me.OtherLabel.Location = New System.Drawing.Point(11, 10)
        Me.OtherLabel.Name = "OtherLabel"
        Me.OtherLabel.Size = New System.Drawing.Size(146, 13)
        Me.OtherLabel.TabIndex = 7
        Me.OtherLabel.Text = "Other Rules That Can Trigger"
        '
        'OtherPanel
        '
        Me.OtherPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OtherPanel.AutoScroll = True
        Me.OtherPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.OtherPanel.Location = New System.Drawing.Point(4, 26)
        Me.OtherPanel.Name = "OtherPanel"
        Me.OtherPanel.Size = New System.Drawing.Size(981, 96)
        Me.OtherPanel.TabIndex = 6
        '
        'DuringCycleContainer
        '
        Me.DuringCycleContainer.Controls.Add(Me.DuringCycleHelpIcon)
        Me.DuringCycleContainer.Controls.Add(Me.DuringCyclePanel)
        Me.DuringCycleContainer.Controls.Add(Me.DuringCycleLabel)
        Me.DuringCycleContainer.Location = New System.Drawing.Point(12, 27)
        Me.DuringCycleContainer.Name = "DuringCycleContainer"
        Me.DuringCycleContainer.Size = New System.Drawing.Size(987, 132)
        Me.DuringCycleContainer.TabIndex = 9
        '
        'PostCycleContainer
        '
        Me.PostCycleContainer.Controls.Add(Me.PostCyclePanel)
        Me.PostCycleContainer.Controls.Add(Me.PostCycleLabel)
        Me.PostCycleContainer.Controls.Add(Me.PostCycleHelpIcon)
        Me.PostCycleContainer.Location = New System.Drawing.Point(12, 166)
        Me.PostCycleContainer.Name = "PostCycleContainer"
        Me.PostCycleContainer.Size = New System.Drawing.Size(988, 124)
        Me.PostCycleContainer.TabIndex = 10
        '
        'OtherContainer
        '
        Me.OtherContainer.Controls.Add(Me.OtherHelpIcon)
        Me.OtherContainer.Controls.Add(Me.OtherPanel)
        Me.OtherContainer.Controls.Add(Me.OtherLabel)
        Me.OtherContainer.Location = New System.Drawing.Point(11, 296)
        Me.OtherContainer.Name = "OtherContainer"
        Me.OtherContainer.Size = New System.Drawing.Size(988, 125)
        Me.OtherContainer.TabIndex = 11
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenAdvancedRuleFormToolStripMenuItem, Me.AutoGenerateAllToolStripMenuItem, Me.AutoGenerateSpecificToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1011, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OpenAdvancedRuleFormToolStripMenuItem
        '
        Me.OpenAdvancedRuleFormToolStripMenuItem.Name = "OpenAdvancedRuleFormToolStripMenuItem"
        Me.OpenAdvancedRuleFormToolStripMenuItem.Size = New System.Drawing.Size(161, 20)
        Me.OpenAdvancedRuleFormToolStripMenuItem.Text = "Open Advanced Rule Form"
        '
        'AutoGenerateAllToolStripMenuItem
        '
        Me.AutoGenerateAllToolStripMenuItem.Enabled = False
        Me.AutoGenerateAllToolStripMenuItem.Name = "AutoGenerateAllToolStripMenuItem"
        Me.AutoGenerateAllToolStripMenuItem.Size = New System.Drawing.Size(114, 20)
        Me.AutoGenerateAllToolStripMenuItem.Text = "Auto-Generate All"
        '
        'AutoGenerateSpecificToolStripMenuItem
        '
        Me.AutoGenerateSpecificToolStripMenuItem.Enabled = False
        Me.AutoGenerateSpecificToolStripMenuItem.Name = "AutoGenerateSpecificToolStripMenuItem"
        Me.AutoGenerateSpecificToolStripMenuItem.Size = New System.Drawing.Size(141, 20)
        Me.AutoGenerateSpecificToolStripMenuItem.Text = "Auto-Generate Specific"
        '
        'BasicRuleConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1011, 570)
        Me.Controls.Add(Me.DuringCycleContainer)
        Me.Controls.Add(Me.PostCycleContainer)
        Me.Controls.Add(Me.OtherContainer)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "BasicRuleConfigForm"
        Me.Text = "BasicRuleConfigForm"
        CType(Me.DuringCycleHelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PostCycleHelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OtherHelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DuringCycleContainer.ResumeLayout(False)
        Me.DuringCycleContainer.PerformLayout()
        Me.PostCycleContainer.ResumeLayout(False)
        Me.PostCycleContainer.PerformLayout()
        Me.OtherContainer.ResumeLayout(False)
        Me.OtherContainer.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DuringCyclePanel As System.Windows.Forms.Panel
    Friend WithEvents DuringCycleLabel As System.Windows.Forms.Label
    Friend WithEvents DuringCycleHelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PostCycleHelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PostCycleLabel As System.Windows.Forms.Label
    Friend WithEvents PostCyclePanel As System.Windows.Forms.Panel
    Friend WithEvents OtherHelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents OtherLabel As System.Windows.Forms.Label
    Friend WithEvents OtherPanel As System.Windows.Forms.Panel
    Friend WithEvents DuringCycleContainer As System.Windows.Forms.Panel
    Friend WithEvents PostCycleContainer As System.Windows.Forms.Panel
    Friend WithEvents OtherContainer As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OpenAdvancedRuleFormToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoGenerateAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoGenerateSpecificToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
