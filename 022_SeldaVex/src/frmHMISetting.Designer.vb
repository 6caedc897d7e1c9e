<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHMISetting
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.GeneralSettings = New System.Windows.Forms.TabPage()
        Me.lvHMISettings = New System.Windows.Forms.ListView()
        Me.colField = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColorSettings = New System.Windows.Forms.TabPage()
        Me.ErrorForegroundEditButton = New System.Windows.Forms.Button()
        Me.ErrorBackgroundEditButton = New System.Windows.Forms.Button()
        Me.DoneForegroundEditButton = New System.Windows.Forms.Button()
        Me.DoneBackgroundEditButton = New System.Windows.Forms.Button()
        Me.ActiveForegroundEditButton = New System.Windows.Forms.Button()
        Me.ActiveBackgroundEditButton = New System.Windows.Forms.Button()
        Me.InactiveForegroundEditButton = New System.Windows.Forms.Button()
        Me.InactiveBackgroundEditButton = New System.Windows.Forms.Button()
        Me.ErrorForegroundLabel = New System.Windows.Forms.Label()
        Me.DoneForegroundLabel = New System.Windows.Forms.Label()
        Me.ActiveForegroundLabel = New System.Windows.Forms.Label()
        Me.InactiveForegroundLabel = New System.Windows.Forms.Label()
        Me.ErrorBackgroundLabel = New System.Windows.Forms.Label()
        Me.DoneBackgroundLabel = New System.Windows.Forms.Label()
        Me.ActiveBackgroundLabel = New System.Windows.Forms.Label()
        Me.InactiveBackgroundLabel = New System.Windows.Forms.Label()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.DoneLabel = New System.Windows.Forms.Label()
        Me.ActiveLabel = New System.Windows.Forms.Label()
        Me.InactiveColorLabel = New System.Windows.Forms.Label()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.GeneralSettings.SuspendLayout()
        Me.ColorSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.GeneralSettings)
        Me.TabControl1.Controls.Add(Me.ColorSettings)
        Me.TabControl1.Location = New System.Drawing.Point(13, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(554, 375)
        Me.TabControl1.TabIndex = 0
        '
        'GeneralSettings
        '
        Me.GeneralSettings.Controls.Add(Me.lvHMISettings)
        Me.GeneralSettings.Location = New System.Drawing.Point(4, 22)
        Me.GeneralSettings.Name = "GeneralSettings"
        Me.GeneralSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralSettings.Size = New System.Drawing.Size(546, 349)
        Me.GeneralSettings.TabIndex = 0
        Me.GeneralSettings.Text = "General"
        Me.GeneralSettings.UseVisualStyleBackColor = True
        '
        'lvHMISettings
        '
        Me.lvHMISettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvHMISettings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colField, Me.colValue})
        Me.lvHMISettings.Location = New System.Drawing.Point(0, 0)
        Me.lvHMISettings.Name = "lvHMISettings"
        Me.lvHMISettings.Size = New System.Drawing.Size(546, 349)
        Me.lvHMISettings.TabIndex = 0
        Me.lvHMISettings.UseCompatibleStateImageBehavior = False
        Me.lvHMISettings.View = System.Windows.Forms.View.Details
        '
        'colField
        '
        Me.colField.Text = "Field"
        Me.colField.Width = 272
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 270
        '
        'ColorSettings
        '
        Me.ColorSettings.Controls.Add(Me.ErrorForegroundEditButton)
        Me.ColorSettings.Controls.Add(Me.ErrorBackgroundEditButton)
        Me.ColorSettings.Controls.Add(Me.DoneForegroundEditButton)
        Me.ColorSettings.Controls.Add(Me.DoneBackgroundEditButton)
        Me.ColorSettings.Controls.Add(Me.ActiveForegroundEditButton)
        Me.ColorSettings.Controls.Add(Me.ActiveBackgroundEditButton)
        Me.ColorSettings.Controls.Add(Me.InactiveForegroundEditButton)
        Me.ColorSettings.Controls.Add(Me.InactiveBackgroundEditButton)
        Me.ColorSettings.Controls.Add(Me.ErrorForegroundLabel)
        Me.ColorSettings.Controls.Add(Me.DoneForegroundLabel)
        Me.ColorSettings.Controls.Add(Me.ActiveForegroundLabel)
        Me.ColorSettings.Controls.Add(Me.InactiveForegroundLabel)
        Me.ColorSettings.Controls.Add(Me.ErrorBackgroundLabel)
        Me.ColorSettings.Controls.Add(Me.DoneBackgroundLabel)
        Me.ColorSettings.Controls.Add(Me.ActiveBackgroundLabel)
        Me.ColorSettings.Controls.Add(Me.InactiveBackgroundLabel)
        Me.ColorSettings.Controls.Add(Me.ErrorLabel)
        Me.ColorSettings.Controls.Add(Me.DoneLabel)
        Me.ColorSettings.Controls.Add(Me.ActiveLabel)
        Me.ColorSettings.Controls.Add(Me.InactiveColorLabel)
        Me.ColorSettings.Location = New System.Drawing.Point(4, 22)
        Me.ColorSettings.Name = "ColorSettings"
        Me.ColorSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.ColorSettings.Size = New System.Drawing.Size(546, 349)
        Me.ColorSettings.TabIndex = 1
        Me.ColorSettings.Text = "Colors"
        Me.ColorSettings.UseVisualStyleBackColor = True
        '
        'ErrorForegroundEditButton
        '
        Me.ErrorForegroundEditButton.Location = New System.Drawing.Point(404, 300)
        Me.ErrorForegroundEditButton.Name = "ErrorForegroundEditButton"
        Me.ErrorForegroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.ErrorForegroundEditButton.TabIndex = 19
        Me.ErrorForegroundEditButton.Text = "Edit"
        Me.ErrorForegroundEditButton.UseVisualStyleBackColor = True
        '
        'ErrorBackgroundEditButton
        '
        Me.ErrorBackgroundEditButton.Location = New System.Drawing.Point(404, 272)
        Me.ErrorBackgroundEditButton.Name = "ErrorBackgroundEditButton"
        Me.ErrorBackgroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.ErrorBackgroundEditButton.TabIndex = 18
        Me.ErrorBackgroundEditButton.Text = "Edit"
        Me.ErrorBackgroundEditButton.UseVisualStyleBackColor = True
        '
        'DoneForegroundEditButton
        '
        Me.DoneForegroundEditButton.Location = New System.Drawing.Point(404, 214)
        Me.DoneForegroundEditButton.Name = "DoneForegroundEditButton"
        Me.DoneForegroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.DoneForegroundEditButton.TabIndex = 17
        Me.DoneForegroundEditButton.Text = "Edit"
        Me.DoneForegroundEditButton.UseVisualStyleBackColor = True
        '
        'DoneBackgroundEditButton
        '
        Me.DoneBackgroundEditButton.Location = New System.Drawing.Point(404, 186)
        Me.DoneBackgroundEditButton.Name = "DoneBackgroundEditButton"
        Me.DoneBackgroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.DoneBackgroundEditButton.TabIndex = 16
        Me.DoneBackgroundEditButton.Text = "Edit"
        Me.DoneBackgroundEditButton.UseVisualStyleBackColor = True
        '
        'ActiveForegroundEditButton
        '
        Me.ActiveForegroundEditButton.Location = New System.Drawing.Point(404, 128)
        Me.ActiveForegroundEditButton.Name = "ActiveForegroundEditButton"
        Me.ActiveForegroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.ActiveForegroundEditButton.TabIndex = 15
        Me.ActiveForegroundEditButton.Text = "Edit"
        Me.ActiveForegroundEditButton.UseVisualStyleBackColor = True
        '
        'ActiveBackgroundEditButton
        '
        Me.ActiveBackgroundEditButton.Location = New System.Drawing.Point(404, 100)
        Me.ActiveBackgroundEditButton.Name = "ActiveBackgroundEditButton"
        Me.ActiveBackgroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.ActiveBackgroundEditButton.TabIndex = 14
        Me.ActiveBackgroundEditButton.Text = "Edit"
        Me.ActiveBackgroundEditButton.UseVisualStyleBackColor = True
        '
        'InactiveForegroundEditButton
        '
        Me.InactiveForegroundEditButton.Location = New System.Drawing.Point(404, 46)
        Me.InactiveForegroundEditButton.Name = "InactiveForegroundEditButton"
        Me.InactiveForegroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.InactiveForegroundEditButton.TabIndex = 13
        Me.InactiveForegroundEditButton.Text = "Edit"
        Me.InactiveForegroundEditButton.UseVisualStyleBackColor = True
        '
        'InactiveBackgroundEditButton
        '
        Me.InactiveBackgroundEditButton.Location = New System.Drawing.Point(404, 18)
        Me.InactiveBackgroundEditButton.Name = "InactiveBackgroundEditButton"
        Me.InactiveBackgroundEditButton.Size = New System.Drawing.Size(75, 28)
        Me.InactiveBackgroundEditButton.TabIndex = 12
        Me.InactiveBackgroundEditButton.Text = "Edit"
        Me.InactiveBackgroundEditButton.UseVisualStyleBackColor = True
        '
        'ErrorForegroundLabel
        '
        Me.ErrorForegroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.ErrorForegroundLabel.Location = New System.Drawing.Point(258, 300)
        Me.ErrorForegroundLabel.Name = "ErrorForegroundLabel"
        Me.ErrorForegroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.ErrorForegroundLabel.TabIndex = 11
        Me.ErrorForegroundLabel.Text = "Foreground"
        Me.ErrorForegroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DoneForegroundLabel
        '
        Me.DoneForegroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.DoneForegroundLabel.Location = New System.Drawing.Point(258, 214)
        Me.DoneForegroundLabel.Name = "DoneForegroundLabel"
        Me.DoneForegroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.DoneForegroundLabel.TabIndex = 10
        Me.DoneForegroundLabel.Text = "Foreground"
        Me.DoneForegroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ActiveForegroundLabel
        '
        Me.ActiveForegroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.ActiveForegroundLabel.Location = New System.Drawing.Point(258, 128)
        Me.ActiveForegroundLabel.Name = "ActiveForegroundLabel"
        Me.ActiveForegroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.ActiveForegroundLabel.TabIndex = 9
        Me.ActiveForegroundLabel.Text = "Foreground"
        Me.ActiveForegroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InactiveForegroundLabel
        '
        Me.InactiveForegroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.InactiveForegroundLabel.Location = New System.Drawing.Point(258, 46)
        Me.InactiveForegroundLabel.Name = "InactiveForegroundLabel"
        Me.InactiveForegroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.InactiveForegroundLabel.TabIndex = 8
        Me.InactiveForegroundLabel.Text = "Foreground"
        Me.InactiveForegroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ErrorBackgroundLabel
        '
        Me.ErrorBackgroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.ErrorBackgroundLabel.Location = New System.Drawing.Point(258, 272)
        Me.ErrorBackgroundLabel.Name = "ErrorBackgroundLabel"
        Me.ErrorBackgroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.ErrorBackgroundLabel.TabIndex = 7
        Me.ErrorBackgroundLabel.Text = "Background"
        Me.ErrorBackgroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DoneBackgroundLabel
        '
        Me.DoneBackgroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.DoneBackgroundLabel.Location = New System.Drawing.Point(258, 186)
        Me.DoneBackgroundLabel.Name = "DoneBackgroundLabel"
        Me.DoneBackgroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.DoneBackgroundLabel.TabIndex = 6
        Me.DoneBackgroundLabel.Text = "Background"
        Me.DoneBackgroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ActiveBackgroundLabel
        '
        Me.ActiveBackgroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!)
        Me.ActiveBackgroundLabel.Location = New System.Drawing.Point(258, 100)
        Me.ActiveBackgroundLabel.Name = "ActiveBackgroundLabel"
        Me.ActiveBackgroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.ActiveBackgroundLabel.TabIndex = 5
        Me.ActiveBackgroundLabel.Text = "Background"
        Me.ActiveBackgroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InactiveBackgroundLabel
        '
        Me.InactiveBackgroundLabel.Font = New System.Drawing.Font("Lucida Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InactiveBackgroundLabel.Location = New System.Drawing.Point(258, 18)
        Me.InactiveBackgroundLabel.Name = "InactiveBackgroundLabel"
        Me.InactiveBackgroundLabel.Size = New System.Drawing.Size(140, 28)
        Me.InactiveBackgroundLabel.TabIndex = 4
        Me.InactiveBackgroundLabel.Text = "Background"
        Me.InactiveBackgroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.Location = New System.Drawing.Point(70, 272)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(182, 56)
        Me.ErrorLabel.TabIndex = 3
        Me.ErrorLabel.Text = "Error"
        Me.ErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DoneLabel
        '
        Me.DoneLabel.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoneLabel.Location = New System.Drawing.Point(70, 186)
        Me.DoneLabel.Name = "DoneLabel"
        Me.DoneLabel.Size = New System.Drawing.Size(182, 56)
        Me.DoneLabel.TabIndex = 2
        Me.DoneLabel.Text = "Done"
        Me.DoneLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ActiveLabel
        '
        Me.ActiveLabel.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActiveLabel.Location = New System.Drawing.Point(70, 100)
        Me.ActiveLabel.Name = "ActiveLabel"
        Me.ActiveLabel.Size = New System.Drawing.Size(182, 56)
        Me.ActiveLabel.TabIndex = 1
        Me.ActiveLabel.Text = "Active"
        Me.ActiveLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InactiveColorLabel
        '
        Me.InactiveColorLabel.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InactiveColorLabel.Location = New System.Drawing.Point(70, 18)
        Me.InactiveColorLabel.Name = "InactiveColorLabel"
        Me.InactiveColorLabel.Size = New System.Drawing.Size(182, 56)
        Me.InactiveColorLabel.TabIndex = 0
        Me.InactiveColorLabel.Text = "Inactive"
        Me.InactiveColorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(492, 394)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(411, 394)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(330, 394)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frmHMISetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(579, 439)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmHMISetting"
        Me.Text = "frmHMISetting"
        Me.TabControl1.ResumeLayout(False)
        Me.GeneralSettings.ResumeLayout(False)
        Me.ColorSettings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GeneralSettings As System.Windows.Forms.TabPage
    Friend WithEvents ColorSettings As System.Windows.Forms.TabPage
    Friend WithEvents ErrorForegroundEditButton As System.Windows.Forms.Button
    Friend WithEvents ErrorBackgroundEditButton As System.Windows.Forms.Button
    Friend WithEvents DoneForegroundEditButton As System.Windows.Forms.Button
    Friend WithEvents DoneBackgroundEditButton As System.Windows.Forms.Button
    Friend WithEvents ActiveForegroundEditButton As System.Windows.Forms.Button
    Friend WithEvents ActiveBackgroundEditButton As System.Windows.Forms.Button
    Friend WithEvents InactiveForegroundEditButton As System.Windows.Forms.Button
    Friend WithEvents InactiveBackgroundEditButton As System.Windows.Forms.Button
    Friend WithEvents ErrorForegroundLabel As System.Windows.Forms.Label
    Friend WithEvents DoneForegroundLabel As System.Windows.Forms.Label
    Friend WithEvents ActiveForegroundLabel As System.Windows.Forms.Label
    Friend WithEvents InactiveForegroundLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorBackgroundLabel As System.Windows.Forms.Label
    Friend WithEvents DoneBackgroundLabel As System.Windows.Forms.Label
    Friend WithEvents ActiveBackgroundLabel As System.Windows.Forms.Label
    Friend WithEvents InactiveBackgroundLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents DoneLabel As System.Windows.Forms.Label
    Friend WithEvents ActiveLabel As System.Windows.Forms.Label
    Friend WithEvents InactiveColorLabel As System.Windows.Forms.Label
    Friend WithEvents lvHMISettings As System.Windows.Forms.ListView
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents colField As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
End Class
