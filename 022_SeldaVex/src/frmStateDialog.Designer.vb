<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStateDialog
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
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PropogateWriteTagButton = New System.Windows.Forms.Button()
        Me.PropogateDisplayTextButton = New System.Windows.Forms.Button()
        Me.DisplayTextTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.StateWriteValueTextBox = New System.Windows.Forms.TextBox()
        Me.StateWriteValueLabel = New System.Windows.Forms.Label()
        Me.StateWriteTagTextBox = New System.Windows.Forms.TextBox()
        Me.StateWriteTagLabel = New System.Windows.Forms.Label()
        Me.StateTriggerValueTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StateNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BackgroundColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForegroundColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatePanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HideElementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.GroupBox2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.SaveButton.Location = New System.Drawing.Point(404, 389)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(71, 23)
        Me.SaveButton.TabIndex = 10
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'DoneButton
        '
        Me.DoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoneButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.DoneButton.Location = New System.Drawing.Point(494, 389)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(71, 23)
        Me.DoneButton.TabIndex = 3
        Me.DoneButton.Text = "Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.PropogateWriteTagButton)
        Me.GroupBox2.Controls.Add(Me.PropogateDisplayTextButton)
        Me.GroupBox2.Controls.Add(Me.DisplayTextTextBox)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.StateWriteValueTextBox)
        Me.GroupBox2.Controls.Add(Me.StateWriteValueLabel)
        Me.GroupBox2.Controls.Add(Me.StateWriteTagTextBox)
        Me.GroupBox2.Controls.Add(Me.StateWriteTagLabel)
        Me.GroupBox2.Controls.Add(Me.StateTriggerValueTextBox)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.StateNameTextBox)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(23, 154)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(542, 234)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Values"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(406, 148)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(24, 21)
        Me.Button5.TabIndex = 45
        Me.Button5.Text = "..."
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(406, 109)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(24, 21)
        Me.Button4.TabIndex = 44
        Me.Button4.Text = "..."
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(406, 188)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 21)
        Me.Button3.TabIndex = 43
        Me.Button3.Text = "..."
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(406, 70)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(24, 21)
        Me.Button2.TabIndex = 42
        Me.Button2.Text = "..."
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(406, 30)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 21)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "..."
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PropogateWriteTagButton
        '
        Me.PropogateWriteTagButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropogateWriteTagButton.Location = New System.Drawing.Point(438, 149)
        Me.PropogateWriteTagButton.Name = "PropogateWriteTagButton"
        Me.PropogateWriteTagButton.Size = New System.Drawing.Size(75, 21)
        Me.PropogateWriteTagButton.TabIndex = 40
        Me.PropogateWriteTagButton.Text = "Propogate"
        Me.PropogateWriteTagButton.UseVisualStyleBackColor = True
        '
        'PropogateDisplayTextButton
        '
        Me.PropogateDisplayTextButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropogateDisplayTextButton.Location = New System.Drawing.Point(438, 109)
        Me.PropogateDisplayTextButton.Name = "PropogateDisplayTextButton"
        Me.PropogateDisplayTextButton.Size = New System.Drawing.Size(75, 21)
        Me.PropogateDisplayTextButton.TabIndex = 39
        Me.PropogateDisplayTextButton.Text = "Propogate"
        Me.PropogateDisplayTextButton.UseVisualStyleBackColor = True
        '
        'DisplayTextTextBox
        '
        Me.DisplayTextTextBox.Location = New System.Drawing.Point(140, 110)
        Me.DisplayTextTextBox.Name = "DisplayTextTextBox"
        Me.DisplayTextTextBox.Size = New System.Drawing.Size(265, 26)
        Me.DisplayTextTextBox.TabIndex = 33
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(71, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 20)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Display Text"
        '
        'StateWriteValueTextBox
        '
        Me.StateWriteValueTextBox.Location = New System.Drawing.Point(140, 188)
        Me.StateWriteValueTextBox.Name = "StateWriteValueTextBox"
        Me.StateWriteValueTextBox.Size = New System.Drawing.Size(265, 26)
        Me.StateWriteValueTextBox.TabIndex = 35
        '
        'StateWriteValueLabel
        '
        Me.StateWriteValueLabel.AutoSize = True
        Me.StateWriteValueLabel.Location = New System.Drawing.Point(46, 191)
        Me.StateWriteValueLabel.Name = "StateWriteValueLabel"
        Me.StateWriteValueLabel.Size = New System.Drawing.Size(134, 20)
        Me.StateWriteValueLabel.TabIndex = 37
        Me.StateWriteValueLabel.Text = "State Write Value"
        '
        'StateWriteTagTextBox
        '
        Me.StateWriteTagTextBox.Location = New System.Drawing.Point(140, 149)
        Me.StateWriteTagTextBox.Name = "StateWriteTagTextBox"
        Me.StateWriteTagTextBox.Size = New System.Drawing.Size(265, 26)
        Me.StateWriteTagTextBox.TabIndex = 34
        '
        'StateWriteTagLabel
        '
        Me.StateWriteTagLabel.AutoSize = True
        Me.StateWriteTagLabel.Location = New System.Drawing.Point(54, 152)
        Me.StateWriteTagLabel.Name = "StateWriteTagLabel"
        Me.StateWriteTagLabel.Size = New System.Drawing.Size(120, 20)
        Me.StateWriteTagLabel.TabIndex = 36
        Me.StateWriteTagLabel.Text = "State Write Tag"
        '
        'StateTriggerValueTextBox
        '
        Me.StateTriggerValueTextBox.Location = New System.Drawing.Point(140, 70)
        Me.StateTriggerValueTextBox.Name = "StateTriggerValueTextBox"
        Me.StateTriggerValueTextBox.Size = New System.Drawing.Size(265, 26)
        Me.StateTriggerValueTextBox.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(71, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 20)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Trigger Value"
        '
        'StateNameTextBox
        '
        Me.StateNameTextBox.Location = New System.Drawing.Point(140, 31)
        Me.StateNameTextBox.Name = "StateNameTextBox"
        Me.StateNameTextBox.Size = New System.Drawing.Size(265, 26)
        Me.StateNameTextBox.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 20)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "State Name"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackgroundColorToolStripMenuItem, Me.ForegroundColorToolStripMenuItem, Me.ToolStripSeparator4, Me.AddToolStripMenuItem, Me.RemoveToolStripMenuItem, Me.ToolStripSeparator1, Me.HideElementToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 148)
        '
        'BackgroundColorToolStripMenuItem
        '
        Me.BackgroundColorToolStripMenuItem.Name = "BackgroundColorToolStripMenuItem"
        Me.BackgroundColorToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.BackgroundColorToolStripMenuItem.Text = "Background Color"
        '
        'ForegroundColorToolStripMenuItem
        '
        Me.ForegroundColorToolStripMenuItem.Name = "ForegroundColorToolStripMenuItem"
        Me.ForegroundColorToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ForegroundColorToolStripMenuItem.Text = "Foreground Color"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'StatePanel
        '
        Me.StatePanel.AutoScroll = True
        Me.StatePanel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.StatePanel.ContextMenuStrip = Me.ContextMenuStrip1
        Me.StatePanel.Location = New System.Drawing.Point(23, 17)
        Me.StatePanel.Name = "StatePanel"
        Me.StatePanel.Size = New System.Drawing.Size(542, 134)
        Me.StatePanel.TabIndex = 34
        Me.StatePanel.WrapContents = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 20)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "States"
        '
        'HideElementToolStripMenuItem
        '
        Me.HideElementToolStripMenuItem.CheckOnClick = True
        Me.HideElementToolStripMenuItem.Name = "HideElementToolStripMenuItem"
        Me.HideElementToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.HideElementToolStripMenuItem.Text = "Hide Element"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'frmStateDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(591, 414)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StatePanel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.DoneButton)
        Me.Controls.Add(Me.SaveButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmStateDialog"
        Me.Text = "frmStateDialog"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dlgColor As MeldeNor.HMI.ColorSelector
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents DoneButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PropogateWriteTagButton As System.Windows.Forms.Button
    Friend WithEvents PropogateDisplayTextButton As System.Windows.Forms.Button
    Friend WithEvents DisplayTextTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents StateWriteValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StateWriteValueLabel As System.Windows.Forms.Label
    Friend WithEvents StateWriteTagTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StateWriteTagLabel As System.Windows.Forms.Label
    Friend WithEvents StateTriggerValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StateNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BackgroundColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForegroundColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatePanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents ToolStripSeparator4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents AddToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents HideElementToolStripMenuItem As Windows.Forms.ToolStripMenuItem
End Class
