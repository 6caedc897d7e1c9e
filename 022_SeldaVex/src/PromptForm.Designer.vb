<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PromptForm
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
        Me.LoginPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New SeldaVex.PromptForm.AliasedLabel()
        Me.UserText = New SeldaVex.PromptForm.AliasedTextBox()
        Me.PasswordText = New SeldaVex.PromptForm.AliasedTextBox()
        Me.Label2 = New SeldaVex.PromptForm.AliasedLabel()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.IconBox = New SeldaVex.PromptForm.AliasedPictureBox()
        Me.TitleLabel = New SeldaVex.PromptForm.AliasedLabel()
        Me.PromptPanel = New System.Windows.Forms.Panel()
        Me.PromptMessage = New SeldaVex.PromptForm.AliasedLabel()
        Me.LoginPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PromptPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LoginPanel
        '
        Me.LoginPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoginPanel.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.LoginPanel.Controls.Add(Me.Label2)
        Me.LoginPanel.Controls.Add(Me.UserText)
        Me.LoginPanel.Controls.Add(Me.Label3)
        Me.LoginPanel.Controls.Add(Me.PasswordText)
        Me.LoginPanel.Location = New System.Drawing.Point(0, 238)
        Me.LoginPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LoginPanel.Name = "LoginPanel"
        Me.LoginPanel.Size = New System.Drawing.Size(999, 282)
        Me.LoginPanel.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(94, 140)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 34)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Password"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label3.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '
        'UserText
        '
        Me.UserText.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UserText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.UserText.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.UserText.Location = New System.Drawing.Point(100, 78)
        Me.UserText.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.UserText.Name = "UserText"
        Me.UserText.Size = New System.Drawing.Size(777, 47)
        Me.UserText.TabIndex = 2
        Me.UserText.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '
        'PasswordText
        '
        Me.PasswordText.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PasswordText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PasswordText.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.PasswordText.Location = New System.Drawing.Point(100, 180)
        Me.PasswordText.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PasswordText.Name = "PasswordText"
        Me.PasswordText.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.PasswordText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.PasswordText.Size = New System.Drawing.Size(777, 47)
        Me.PasswordText.TabIndex = 3
        Me.PasswordText.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(94, 38)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 34)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Username"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label2.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 521)
        Me.ButtonPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(999, 154)
        Me.ButtonPanel.TabIndex = 57
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.TitlePanel.Controls.Add(Me.Panel1)
        Me.TitlePanel.Controls.Add(Me.IconBox)
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(999, 57)
        Me.TitlePanel.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(0, 58)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(996, 184)
        Me.Panel1.TabIndex = 11
        '
        'IconBox
        '
        Me.IconBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.IconBox.Image = My.Resources.Resources.excl
        Me.IconBox.Location = New System.Drawing.Point(4, 5)
        Me.IconBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.IconBox.Name = "IconBox"
        Me.IconBox.Padding = New System.Windows.Forms.Padding(3)
        Me.IconBox.Size = New System.Drawing.Size(45, 45)
        Me.IconBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.IconBox.TabIndex = 5
        Me.IconBox.TabStop = False
        Me.IconBox.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.TitleLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TitleLabel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.SystemColors.ScrollBar
        Me.TitleLabel.Location = New System.Drawing.Point(56, 0)
        Me.TitleLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(944, 57)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = "Prompt"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TitleLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Me.TitleLabel.UseCompatibleTextRendering = True
        '
        'PromptPanel
        '
        Me.PromptPanel.Controls.Add(Me.PromptMessage)
        Me.PromptPanel.Location = New System.Drawing.Point(50, 58)
        Me.PromptPanel.Name = "PromptPanel"
        Me.PromptPanel.Size = New System.Drawing.Size(900, 181)
        Me.PromptPanel.TabIndex = 11
        '
        'PromptMessage
        '
        Me.PromptMessage.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.PromptMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PromptMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PromptMessage.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.PromptMessage.Location = New System.Drawing.Point(0, 0)
        Me.PromptMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PromptMessage.Name = "PromptMessage"
        Me.PromptMessage.Size = New System.Drawing.Size(900, 181)
        Me.PromptMessage.TabIndex = 15
        Me.PromptMessage.Text = "Watchdog failed table system check, would you like to re-run?"
        Me.PromptMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PromptMessage.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Me.PromptMessage.UseCompatibleTextRendering = True
        '
        'PromptForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ClientSize = New System.Drawing.Size(999, 675)
        Me.Controls.Add(Me.PromptPanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.LoginPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "PromptForm"
        Me.Text = "PromptForm"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LoginPanel.ResumeLayout(False)
        Me.LoginPanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PromptPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LoginPanel As Panel
    Friend WithEvents Label3 As AliasedLabel
    Friend WithEvents PasswordText As AliasedTextBox
    Friend WithEvents Label2 As AliasedLabel
    Friend WithEvents UserText As AliasedTextBox
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents TitlePanel As Panel
    Friend IconBox As AliasedPictureBox
    Friend TitleLabel As AliasedLabel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PromptPanel As Panel
    Friend PromptMessage As AliasedLabel
End Class
