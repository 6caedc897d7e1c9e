<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailAnalogCalibrationRoutine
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
        Me.InputMaxTagPicker = New System.Windows.Forms.Button()
        Me.InputMaxTagTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.InputMinTagPicker = New System.Windows.Forms.Button()
        Me.InputMinTagTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ScaledMaxTagPicker = New System.Windows.Forms.Button()
        Me.ScaledMaxTagTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ScaledMinTagPicker = New System.Windows.Forms.Button()
        Me.ScaledMinTagTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NameTB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ExecuteTagPicker = New System.Windows.Forms.Button()
        Me.ExecuteTagTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DeviceNumberTagPicker = New System.Windows.Forms.Button()
        Me.DeviceNumberTagTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.PasswordCB = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'InputMaxTagPicker
        '
        Me.InputMaxTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputMaxTagPicker.Location = New System.Drawing.Point(540, 84)
        Me.InputMaxTagPicker.Name = "InputMaxTagPicker"
        Me.InputMaxTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.InputMaxTagPicker.TabIndex = 15
        Me.InputMaxTagPicker.Text = "..."
        Me.InputMaxTagPicker.UseVisualStyleBackColor = True
        '
        'InputMaxTagTB
        '
        Me.InputMaxTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputMaxTagTB.Location = New System.Drawing.Point(131, 86)
        Me.InputMaxTagTB.Name = "InputMaxTagTB"
        Me.InputMaxTagTB.Size = New System.Drawing.Size(403, 20)
        Me.InputMaxTagTB.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Input Max Tag:"
        '
        'InputMinTagPicker
        '
        Me.InputMinTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputMinTagPicker.Location = New System.Drawing.Point(540, 58)
        Me.InputMinTagPicker.Name = "InputMinTagPicker"
        Me.InputMinTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.InputMinTagPicker.TabIndex = 13
        Me.InputMinTagPicker.Text = "..."
        Me.InputMinTagPicker.UseVisualStyleBackColor = True
        '
        'InputMinTagTB
        '
        Me.InputMinTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputMinTagTB.Location = New System.Drawing.Point(131, 60)
        Me.InputMinTagTB.Name = "InputMinTagTB"
        Me.InputMinTagTB.Size = New System.Drawing.Size(403, 20)
        Me.InputMinTagTB.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Input Min Tag:"
        '
        'ScaledMaxTagPicker
        '
        Me.ScaledMaxTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMaxTagPicker.Location = New System.Drawing.Point(540, 138)
        Me.ScaledMaxTagPicker.Name = "ScaledMaxTagPicker"
        Me.ScaledMaxTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.ScaledMaxTagPicker.TabIndex = 19
        Me.ScaledMaxTagPicker.Text = "..."
        Me.ScaledMaxTagPicker.UseVisualStyleBackColor = True
        '
        'ScaledMaxTagTB
        '
        Me.ScaledMaxTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMaxTagTB.Location = New System.Drawing.Point(131, 140)
        Me.ScaledMaxTagTB.Name = "ScaledMaxTagTB"
        Me.ScaledMaxTagTB.Size = New System.Drawing.Size(403, 20)
        Me.ScaledMaxTagTB.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 143)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Scaled Max Tag:"
        '
        'ScaledMinTagPicker
        '
        Me.ScaledMinTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMinTagPicker.Location = New System.Drawing.Point(540, 112)
        Me.ScaledMinTagPicker.Name = "ScaledMinTagPicker"
        Me.ScaledMinTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.ScaledMinTagPicker.TabIndex = 17
        Me.ScaledMinTagPicker.Text = "..."
        Me.ScaledMinTagPicker.UseVisualStyleBackColor = True
        '
        'ScaledMinTagTB
        '
        Me.ScaledMinTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaledMinTagTB.Location = New System.Drawing.Point(131, 114)
        Me.ScaledMinTagTB.Name = "ScaledMinTagTB"
        Me.ScaledMinTagTB.Size = New System.Drawing.Size(403, 20)
        Me.ScaledMinTagTB.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Scaled Min Tag:"
        '
        'DescTB
        '
        Me.DescTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescTB.Location = New System.Drawing.Point(82, 32)
        Me.DescTB.Name = "DescTB"
        Me.DescTB.Size = New System.Drawing.Size(500, 20)
        Me.DescTB.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Description:"
        '
        'NameTB
        '
        Me.NameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameTB.Location = New System.Drawing.Point(82, 6)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(500, 20)
        Me.NameTB.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Name:"
        '
        'ExecuteTagPicker
        '
        Me.ExecuteTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExecuteTagPicker.Location = New System.Drawing.Point(540, 197)
        Me.ExecuteTagPicker.Name = "ExecuteTagPicker"
        Me.ExecuteTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.ExecuteTagPicker.TabIndex = 23
        Me.ExecuteTagPicker.Text = "..."
        Me.ExecuteTagPicker.UseVisualStyleBackColor = True
        '
        'ExecuteTagTB
        '
        Me.ExecuteTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExecuteTagTB.Location = New System.Drawing.Point(131, 199)
        Me.ExecuteTagTB.Name = "ExecuteTagTB"
        Me.ExecuteTagTB.Size = New System.Drawing.Size(403, 20)
        Me.ExecuteTagTB.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 191)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 28)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Execute Tag (Optional): "
        '
        'DeviceNumberTagPicker
        '
        Me.DeviceNumberTagPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceNumberTagPicker.Location = New System.Drawing.Point(540, 169)
        Me.DeviceNumberTagPicker.Name = "DeviceNumberTagPicker"
        Me.DeviceNumberTagPicker.Size = New System.Drawing.Size(42, 23)
        Me.DeviceNumberTagPicker.TabIndex = 21
        Me.DeviceNumberTagPicker.Text = "..."
        Me.DeviceNumberTagPicker.UseVisualStyleBackColor = True
        '
        'DeviceNumberTagTB
        '
        Me.DeviceNumberTagTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeviceNumberTagTB.Location = New System.Drawing.Point(131, 171)
        Me.DeviceNumberTagTB.Name = "DeviceNumberTagTB"
        Me.DeviceNumberTagTB.Size = New System.Drawing.Size(403, 20)
        Me.DeviceNumberTagTB.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 165)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 26)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Calibration Device Number Tag:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(426, 235)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdSave.Location = New System.Drawing.Point(507, 235)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Accept"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'PasswordCB
        '
        Me.PasswordCB.AutoSize = True
        Me.PasswordCB.Location = New System.Drawing.Point(15, 240)
        Me.PasswordCB.Name = "PasswordCB"
        Me.PasswordCB.Size = New System.Drawing.Size(121, 17)
        Me.PasswordCB.TabIndex = 24
        Me.PasswordCB.Text = "Password Protected"
        Me.PasswordCB.UseVisualStyleBackColor = True
        '
        'DetailAnalogCalibrationRoutine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 281)
        Me.Controls.Add(Me.PasswordCB)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.ExecuteTagPicker)
        Me.Controls.Add(Me.ExecuteTagTB)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DeviceNumberTagPicker)
        Me.Controls.Add(Me.DeviceNumberTagTB)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DescTB)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NameTB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ScaledMaxTagPicker)
        Me.Controls.Add(Me.ScaledMaxTagTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ScaledMinTagPicker)
        Me.Controls.Add(Me.ScaledMinTagTB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.InputMaxTagPicker)
        Me.Controls.Add(Me.InputMaxTagTB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.InputMinTagPicker)
        Me.Controls.Add(Me.InputMinTagTB)
        Me.Controls.Add(Me.Label5)
        Me.Name = "DetailAnalogCalibrationRoutine"
        Me.Text = "DetailAnalogCalibrationRoutine"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InputMaxTagPicker As System.Windows.Forms.Button
    Friend WithEvents InputMaxTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents InputMinTagPicker As System.Windows.Forms.Button
    Friend WithEvents InputMinTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ScaledMaxTagPicker As System.Windows.Forms.Button
    Friend WithEvents ScaledMaxTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ScaledMinTagPicker As System.Windows.Forms.Button
    Friend WithEvents ScaledMinTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescTB As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ExecuteTagPicker As System.Windows.Forms.Button
    Friend WithEvents ExecuteTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DeviceNumberTagPicker As System.Windows.Forms.Button
    Friend WithEvents DeviceNumberTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents PasswordCB As System.Windows.Forms.CheckBox
End Class
