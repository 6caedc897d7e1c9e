<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionCodeDesignerForm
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
        Me.OptionCodeModelLabel = New System.Windows.Forms.Label()
        Me.OptionCodesListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.NewOptionCodeTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddCodeButton = New System.Windows.Forms.Button()
        Me.RemoveCodeButton = New System.Windows.Forms.Button()
        Me.EffectDisplayPanel = New System.Windows.Forms.Panel()
        Me.OptionCodeEffectLabel = New System.Windows.Forms.Label()
        Me.AddEffectButton = New System.Windows.Forms.Button()
        Me.EffectSaveButton = New System.Windows.Forms.Button()
        Me.OptionCodeContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RenameOptionCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionCodeContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionCodeModelLabel
        '
        Me.OptionCodeModelLabel.AutoSize = True
        Me.OptionCodeModelLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCodeModelLabel.Location = New System.Drawing.Point(13, 13)
        Me.OptionCodeModelLabel.Name = "OptionCodeModelLabel"
        Me.OptionCodeModelLabel.Size = New System.Drawing.Size(244, 24)
        Me.OptionCodeModelLabel.TabIndex = 0
        Me.OptionCodeModelLabel.Text = "Option Codes for Model: "
        '
        'OptionCodesListView
        '
        Me.OptionCodesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.OptionCodesListView.FullRowSelect = True
        Me.OptionCodesListView.HideSelection = False
        Me.OptionCodesListView.Location = New System.Drawing.Point(13, 41)
        Me.OptionCodesListView.MultiSelect = False
        Me.OptionCodesListView.Name = "OptionCodesListView"
        Me.OptionCodesListView.Size = New System.Drawing.Size(231, 389)
        Me.OptionCodesListView.TabIndex = 1
        Me.OptionCodesListView.UseCompatibleStateImageBehavior = False
        Me.OptionCodesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Option Code"
        Me.ColumnHeader1.Width = 227
        '
        'NewOptionCodeTB
        '
        Me.NewOptionCodeTB.Location = New System.Drawing.Point(13, 484)
        Me.NewOptionCodeTB.Name = "NewOptionCodeTB"
        Me.NewOptionCodeTB.Size = New System.Drawing.Size(231, 20)
        Me.NewOptionCodeTB.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 468)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "New Code:"
        '
        'AddCodeButton
        '
        Me.AddCodeButton.Location = New System.Drawing.Point(13, 511)
        Me.AddCodeButton.Name = "AddCodeButton"
        Me.AddCodeButton.Size = New System.Drawing.Size(75, 23)
        Me.AddCodeButton.TabIndex = 4
        Me.AddCodeButton.Text = "Add Code"
        Me.AddCodeButton.UseVisualStyleBackColor = True
        '
        'RemoveCodeButton
        '
        Me.RemoveCodeButton.Location = New System.Drawing.Point(152, 436)
        Me.RemoveCodeButton.Name = "RemoveCodeButton"
        Me.RemoveCodeButton.Size = New System.Drawing.Size(92, 23)
        Me.RemoveCodeButton.TabIndex = 5
        Me.RemoveCodeButton.Text = "Remove Code"
        Me.RemoveCodeButton.UseVisualStyleBackColor = True
        '
        'EffectDisplayPanel
        '
        Me.EffectDisplayPanel.AutoScroll = True
        Me.EffectDisplayPanel.Location = New System.Drawing.Point(250, 63)
        Me.EffectDisplayPanel.Name = "EffectDisplayPanel"
        Me.EffectDisplayPanel.Size = New System.Drawing.Size(700, 367)
        Me.EffectDisplayPanel.TabIndex = 6
        '
        'OptionCodeEffectLabel
        '
        Me.OptionCodeEffectLabel.AutoSize = True
        Me.OptionCodeEffectLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCodeEffectLabel.Location = New System.Drawing.Point(250, 40)
        Me.OptionCodeEffectLabel.Name = "OptionCodeEffectLabel"
        Me.OptionCodeEffectLabel.Size = New System.Drawing.Size(204, 20)
        Me.OptionCodeEffectLabel.TabIndex = 7
        Me.OptionCodeEffectLabel.Text = "Effects for Option Code:"
        '
        'AddEffectButton
        '
        Me.AddEffectButton.Location = New System.Drawing.Point(861, 436)
        Me.AddEffectButton.Name = "AddEffectButton"
        Me.AddEffectButton.Size = New System.Drawing.Size(89, 23)
        Me.AddEffectButton.TabIndex = 8
        Me.AddEffectButton.Text = "Add Effect"
        Me.AddEffectButton.UseVisualStyleBackColor = True
        '
        'EffectSaveButton
        '
        Me.EffectSaveButton.Location = New System.Drawing.Point(546, 436)
        Me.EffectSaveButton.Name = "EffectSaveButton"
        Me.EffectSaveButton.Size = New System.Drawing.Size(89, 23)
        Me.EffectSaveButton.TabIndex = 9
        Me.EffectSaveButton.Text = "Save Effects"
        Me.EffectSaveButton.UseVisualStyleBackColor = True
        '
        'OptionCodeContextMenu
        '
        Me.OptionCodeContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenameOptionCodeToolStripMenuItem})
        Me.OptionCodeContextMenu.Name = "OptionCodeContextMenu"
        Me.OptionCodeContextMenu.Size = New System.Drawing.Size(189, 26)
        '
        'RenameOptionCodeToolStripMenuItem
        '
        Me.RenameOptionCodeToolStripMenuItem.Name = "RenameOptionCodeToolStripMenuItem"
        Me.RenameOptionCodeToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.RenameOptionCodeToolStripMenuItem.Text = "Rename Option Code"
        '
        'OptionCodeDesignerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 569)
        Me.Controls.Add(Me.EffectSaveButton)
        Me.Controls.Add(Me.AddEffectButton)
        Me.Controls.Add(Me.OptionCodeEffectLabel)
        Me.Controls.Add(Me.EffectDisplayPanel)
        Me.Controls.Add(Me.RemoveCodeButton)
        Me.Controls.Add(Me.AddCodeButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NewOptionCodeTB)
        Me.Controls.Add(Me.OptionCodesListView)
        Me.Controls.Add(Me.OptionCodeModelLabel)
        Me.Name = "OptionCodeDesignerForm"
        Me.Text = "OptionCodeDesignerForm"
        Me.OptionCodeContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OptionCodeModelLabel As Label
    Friend WithEvents OptionCodesListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents NewOptionCodeTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents AddCodeButton As Button
    Friend WithEvents RemoveCodeButton As Button
    Friend WithEvents OptionCodeEffectLabel As Label
    Friend WithEvents AddEffectButton As Button
    Friend WithEvents EffectDisplayPanel As Panel
    Friend WithEvents EffectSaveButton As Button
    Friend WithEvents OptionCodeContextMenu As ContextMenuStrip
    Friend WithEvents RenameOptionCodeToolStripMenuItem As ToolStripMenuItem
End Class
