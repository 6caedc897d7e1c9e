<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicRuleConfigPanel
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
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.EnableRuleCheckBox = New System.Windows.Forms.CheckBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.OptionPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(4, 4)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(76, 13)
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = "<Name Label>"
        '
        'EnableRuleCheckBox
        '
        Me.EnableRuleCheckBox.AutoSize = True
        Me.EnableRuleCheckBox.Location = New System.Drawing.Point(3, 24)
        Me.EnableRuleCheckBox.Name = "EnableRuleCheckBox"
        Me.EnableRuleCheckBox.Size = New System.Drawing.Size(59, 17)
        Me.EnableRuleCheckBox.TabIndex = 1
        Me.EnableRuleCheckBox.Text = "Enable"
        Me.EnableRuleCheckBox.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.Location = New System.Drawing.Point(87, 24)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(390, 43)
        Me.DescriptionLabel.TabIndex = 2
        Me.DescriptionLabel.Text = "<Description Lable>"
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OptionPanel
        '
        Me.OptionPanel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OptionPanel.Location = New System.Drawing.Point(483, 3)
        Me.OptionPanel.Name = "OptionPanel"
        Me.OptionPanel.Size = New System.Drawing.Size(250, 64)
        Me.OptionPanel.TabIndex = 3
        '
        'BasicRuleConfigPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.OptionPanel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.EnableRuleCheckBox)
        Me.Controls.Add(Me.NameLabel)
        Me.Name = "BasicRuleConfigPanel"
        Me.Size = New System.Drawing.Size(736, 68)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents EnableRuleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents OptionPanel As System.Windows.Forms.Panel

End Class
