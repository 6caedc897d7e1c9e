<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationPeriodicBackups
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DailyToKeepUD = New System.Windows.Forms.NumericUpDown()
        Me.DailyBackupEnabledCB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DailyBackupPathBrowseButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DailyBackupPathTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.WeeklyToKeepUD = New System.Windows.Forms.NumericUpDown()
        Me.WeeklyBackupEnabledCB = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WeeklyBackupPathBrowseButton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.WeeklyBackupPathTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.MonthlyToKeepUD = New System.Windows.Forms.NumericUpDown()
        Me.MonthlyBackupEnabledCB = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.MonthlyBackupPathBrowseButton = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MonthlyBackupPathTB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.DailyToKeepUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.WeeklyToKeepUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.MonthlyToKeepUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(214, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Periodic Backups"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.DailyToKeepUD)
        Me.Panel1.Controls.Add(Me.DailyBackupEnabledCB)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.DailyBackupPathBrowseButton)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.DailyBackupPathTB)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(12, 45)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(613, 125)
        Me.Panel1.TabIndex = 1
        '
        'DailyToKeepUD
        '
        Me.DailyToKeepUD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DailyToKeepUD.Location = New System.Drawing.Point(169, 89)
        Me.DailyToKeepUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DailyToKeepUD.Name = "DailyToKeepUD"
        Me.DailyToKeepUD.Size = New System.Drawing.Size(120, 26)
        Me.DailyToKeepUD.TabIndex = 8
        Me.DailyToKeepUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DailyToKeepUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DailyBackupEnabledCB
        '
        Me.DailyBackupEnabledCB.AutoSize = True
        Me.DailyBackupEnabledCB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DailyBackupEnabledCB.Location = New System.Drawing.Point(41, 35)
        Me.DailyBackupEnabledCB.Name = "DailyBackupEnabledCB"
        Me.DailyBackupEnabledCB.Size = New System.Drawing.Size(85, 22)
        Me.DailyBackupEnabledCB.TabIndex = 7
        Me.DailyBackupEnabledCB.Text = "Enabled"
        Me.DailyBackupEnabledCB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(37, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 18)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Number To Keep"
        '
        'DailyBackupPathBrowseButton
        '
        Me.DailyBackupPathBrowseButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DailyBackupPathBrowseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DailyBackupPathBrowseButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DailyBackupPathBrowseButton.Location = New System.Drawing.Point(543, 57)
        Me.DailyBackupPathBrowseButton.Name = "DailyBackupPathBrowseButton"
        Me.DailyBackupPathBrowseButton.Size = New System.Drawing.Size(57, 26)
        Me.DailyBackupPathBrowseButton.TabIndex = 4
        Me.DailyBackupPathBrowseButton.Text = "..."
        Me.DailyBackupPathBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.DailyBackupPathBrowseButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(38, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Backup Path"
        '
        'DailyBackupPathTB
        '
        Me.DailyBackupPathTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DailyBackupPathTB.Location = New System.Drawing.Point(141, 57)
        Me.DailyBackupPathTB.Name = "DailyBackupPathTB"
        Me.DailyBackupPathTB.Size = New System.Drawing.Size(395, 26)
        Me.DailyBackupPathTB.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(132, 22)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Daily Backup"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.WeeklyToKeepUD)
        Me.Panel2.Controls.Add(Me.WeeklyBackupEnabledCB)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.WeeklyBackupPathBrowseButton)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.WeeklyBackupPathTB)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Location = New System.Drawing.Point(12, 176)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(613, 125)
        Me.Panel2.TabIndex = 9
        '
        'WeeklyToKeepUD
        '
        Me.WeeklyToKeepUD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeeklyToKeepUD.Location = New System.Drawing.Point(169, 89)
        Me.WeeklyToKeepUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WeeklyToKeepUD.Name = "WeeklyToKeepUD"
        Me.WeeklyToKeepUD.Size = New System.Drawing.Size(120, 26)
        Me.WeeklyToKeepUD.TabIndex = 8
        Me.WeeklyToKeepUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.WeeklyToKeepUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'WeeklyBackupEnabledCB
        '
        Me.WeeklyBackupEnabledCB.AutoSize = True
        Me.WeeklyBackupEnabledCB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeeklyBackupEnabledCB.Location = New System.Drawing.Point(41, 35)
        Me.WeeklyBackupEnabledCB.Name = "WeeklyBackupEnabledCB"
        Me.WeeklyBackupEnabledCB.Size = New System.Drawing.Size(85, 22)
        Me.WeeklyBackupEnabledCB.TabIndex = 7
        Me.WeeklyBackupEnabledCB.Text = "Enabled"
        Me.WeeklyBackupEnabledCB.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(37, 91)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(125, 18)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Number To Keep"
        '
        'WeeklyBackupPathBrowseButton
        '
        Me.WeeklyBackupPathBrowseButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WeeklyBackupPathBrowseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WeeklyBackupPathBrowseButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeeklyBackupPathBrowseButton.Location = New System.Drawing.Point(543, 57)
        Me.WeeklyBackupPathBrowseButton.Name = "WeeklyBackupPathBrowseButton"
        Me.WeeklyBackupPathBrowseButton.Size = New System.Drawing.Size(57, 26)
        Me.WeeklyBackupPathBrowseButton.TabIndex = 4
        Me.WeeklyBackupPathBrowseButton.Text = "..."
        Me.WeeklyBackupPathBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.WeeklyBackupPathBrowseButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(38, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 18)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Backup Path"
        '
        'WeeklyBackupPathTB
        '
        Me.WeeklyBackupPathTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeeklyBackupPathTB.Location = New System.Drawing.Point(141, 57)
        Me.WeeklyBackupPathTB.Name = "WeeklyBackupPathTB"
        Me.WeeklyBackupPathTB.Size = New System.Drawing.Size(395, 26)
        Me.WeeklyBackupPathTB.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(3, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 22)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Weekly Backup"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.MonthlyToKeepUD)
        Me.Panel3.Controls.Add(Me.MonthlyBackupEnabledCB)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.MonthlyBackupPathBrowseButton)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.MonthlyBackupPathTB)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Location = New System.Drawing.Point(12, 307)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(613, 125)
        Me.Panel3.TabIndex = 10
        '
        'MonthlyToKeepUD
        '
        Me.MonthlyToKeepUD.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthlyToKeepUD.Location = New System.Drawing.Point(169, 89)
        Me.MonthlyToKeepUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MonthlyToKeepUD.Name = "MonthlyToKeepUD"
        Me.MonthlyToKeepUD.Size = New System.Drawing.Size(120, 26)
        Me.MonthlyToKeepUD.TabIndex = 8
        Me.MonthlyToKeepUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MonthlyToKeepUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MonthlyBackupEnabledCB
        '
        Me.MonthlyBackupEnabledCB.AutoSize = True
        Me.MonthlyBackupEnabledCB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthlyBackupEnabledCB.Location = New System.Drawing.Point(41, 35)
        Me.MonthlyBackupEnabledCB.Name = "MonthlyBackupEnabledCB"
        Me.MonthlyBackupEnabledCB.Size = New System.Drawing.Size(85, 22)
        Me.MonthlyBackupEnabledCB.TabIndex = 7
        Me.MonthlyBackupEnabledCB.Text = "Enabled"
        Me.MonthlyBackupEnabledCB.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(37, 91)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(125, 18)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Number To Keep"
        '
        'MonthlyBackupPathBrowseButton
        '
        Me.MonthlyBackupPathBrowseButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MonthlyBackupPathBrowseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MonthlyBackupPathBrowseButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthlyBackupPathBrowseButton.Location = New System.Drawing.Point(543, 57)
        Me.MonthlyBackupPathBrowseButton.Name = "MonthlyBackupPathBrowseButton"
        Me.MonthlyBackupPathBrowseButton.Size = New System.Drawing.Size(57, 26)
        Me.MonthlyBackupPathBrowseButton.TabIndex = 4
        Me.MonthlyBackupPathBrowseButton.Text = "..."
        Me.MonthlyBackupPathBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MonthlyBackupPathBrowseButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(38, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(97, 18)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Backup Path"
        '
        'MonthlyBackupPathTB
        '
        Me.MonthlyBackupPathTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MonthlyBackupPathTB.Location = New System.Drawing.Point(141, 57)
        Me.MonthlyBackupPathTB.Name = "MonthlyBackupPathTB"
        Me.MonthlyBackupPathTB.Size = New System.Drawing.Size(395, 26)
        Me.MonthlyBackupPathTB.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(161, 22)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Monthly Backup"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CancelButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(551, 438)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(74, 26)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OkButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(471, 438)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(74, 26)
        Me.OkButton.TabIndex = 12
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'AdministrationPeriodicBackups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 473)
        Me.ControlBox = False
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "AdministrationPeriodicBackups"
        Me.Text = "AdministrationPeriodicBackups"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DailyToKeepUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.WeeklyToKeepUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.MonthlyToKeepUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DailyBackupEnabledCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DailyBackupPathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DailyBackupPathTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DailyToKeepUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents WeeklyToKeepUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents WeeklyBackupEnabledCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WeeklyBackupPathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents WeeklyBackupPathTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents MonthlyToKeepUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents MonthlyBackupEnabledCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MonthlyBackupPathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MonthlyBackupPathTB As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
End Class
