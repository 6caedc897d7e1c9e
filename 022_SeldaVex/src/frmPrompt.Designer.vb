<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrompt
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
        Me.PromptPanel = New System.Windows.Forms.Panel()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.YesNoPanel = New System.Windows.Forms.Panel()
        Me.NoButton = New System.Windows.Forms.Button()
        Me.YesButton = New System.Windows.Forms.Button()
        Me.OkCancelPanel = New System.Windows.Forms.Panel()
        Me.CanelButton = New System.Windows.Forms.Button()
        Me.OkButton1 = New System.Windows.Forms.Button()
        Me.OkPanel = New System.Windows.Forms.Panel()
        Me.OkButton2 = New System.Windows.Forms.Button()
        Me.LoginPanel = New System.Windows.Forms.Panel()
        Me.LoginBtnPanel = New System.Windows.Forms.Panel()
        Me.LoginNoBtn = New System.Windows.Forms.Button()
        Me.LoginYesBtn = New System.Windows.Forms.Button()
        Me.LoginPasswordTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LoginUsernameTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LoginErrorLabel = New System.Windows.Forms.Label()
        Me.PromptPanel.SuspendLayout()
        Me.YesNoPanel.SuspendLayout()
        Me.OkCancelPanel.SuspendLayout()
        Me.OkPanel.SuspendLayout()
        Me.LoginPanel.SuspendLayout()
        Me.LoginBtnPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PromptPanel
        '
        Me.PromptPanel.Controls.Add(Me.PromptLabel)
        Me.PromptPanel.Location = New System.Drawing.Point(0, 0)
        Me.PromptPanel.Name = "PromptPanel"
        Me.PromptPanel.Size = New System.Drawing.Size(545, 152)
        Me.PromptPanel.TabIndex = 0
        '
        'PromptLabel
        '
        Me.PromptLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromptLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptLabel.Location = New System.Drawing.Point(16, 17)
        Me.PromptLabel.Name = "PromptLabel"
        Me.PromptLabel.Size = New System.Drawing.Size(538, 138)
        Me.PromptLabel.TabIndex = 0
        Me.PromptLabel.Text = "Label1"
        Me.PromptLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YesNoPanel
        '
        Me.YesNoPanel.Controls.Add(Me.NoButton)
        Me.YesNoPanel.Controls.Add(Me.YesButton)
        Me.YesNoPanel.Location = New System.Drawing.Point(13, 172)
        Me.YesNoPanel.Name = "YesNoPanel"
        Me.YesNoPanel.Size = New System.Drawing.Size(545, 46)
        Me.YesNoPanel.TabIndex = 1
        '
        'NoButton
        '
        Me.NoButton.Location = New System.Drawing.Point(272, 3)
        Me.NoButton.Name = "NoButton"
        Me.NoButton.Size = New System.Drawing.Size(126, 40)
        Me.NoButton.TabIndex = 1
        Me.NoButton.Text = "No"
        Me.NoButton.UseVisualStyleBackColor = True
        '
        'YesButton
        '
        Me.YesButton.Location = New System.Drawing.Point(140, 3)
        Me.YesButton.Name = "YesButton"
        Me.YesButton.Size = New System.Drawing.Size(126, 40)
        Me.YesButton.TabIndex = 0
        Me.YesButton.Text = "Yes"
        Me.YesButton.UseVisualStyleBackColor = True
        '
        'OkCancelPanel
        '
        Me.OkCancelPanel.Controls.Add(Me.CanelButton)
        Me.OkCancelPanel.Controls.Add(Me.OkButton1)
        Me.OkCancelPanel.Location = New System.Drawing.Point(0, 0)
        Me.OkCancelPanel.Name = "OkCancelPanel"
        Me.OkCancelPanel.Size = New System.Drawing.Size(545, 46)
        Me.OkCancelPanel.TabIndex = 2
        '
        'CanelButton
        '
        Me.CanelButton.Location = New System.Drawing.Point(272, 3)
        Me.CanelButton.Name = "CanelButton"
        Me.CanelButton.Size = New System.Drawing.Size(126, 40)
        Me.CanelButton.TabIndex = 1
        Me.CanelButton.Text = "Cancel"
        Me.CanelButton.UseVisualStyleBackColor = True
        '
        'OkButton1
        '
        Me.OkButton1.Location = New System.Drawing.Point(140, 3)
        Me.OkButton1.Name = "OkButton1"
        Me.OkButton1.Size = New System.Drawing.Size(126, 40)
        Me.OkButton1.TabIndex = 0
        Me.OkButton1.Text = "Ok"
        Me.OkButton1.UseVisualStyleBackColor = True
        '
        'OkPanel
        '
        Me.OkPanel.Controls.Add(Me.OkButton2)
        Me.OkPanel.Location = New System.Drawing.Point(0, 0)
        Me.OkPanel.Name = "OkPanel"
        Me.OkPanel.Size = New System.Drawing.Size(545, 46)
        Me.OkPanel.TabIndex = 3
        '
        'OkButton2
        '
        Me.OkButton2.Location = New System.Drawing.Point(208, 3)
        Me.OkButton2.Name = "OkButton2"
        Me.OkButton2.Size = New System.Drawing.Size(126, 40)
        Me.OkButton2.TabIndex = 0
        Me.OkButton2.Text = "Ok"
        Me.OkButton2.UseVisualStyleBackColor = True
        '
        'LoginPanel
        '
        Me.LoginPanel.Controls.Add(Me.LoginErrorLabel)
        Me.LoginPanel.Controls.Add(Me.LoginBtnPanel)
        Me.LoginPanel.Controls.Add(Me.LoginPasswordTB)
        Me.LoginPanel.Controls.Add(Me.Label2)
        Me.LoginPanel.Controls.Add(Me.LoginUsernameTB)
        Me.LoginPanel.Controls.Add(Me.Label1)
        Me.LoginPanel.Location = New System.Drawing.Point(13, 0)
        Me.LoginPanel.Name = "LoginPanel"
        Me.LoginPanel.Size = New System.Drawing.Size(545, 152)
        Me.LoginPanel.TabIndex = 4
        '
        'LoginBtnPanel
        '
        Me.LoginBtnPanel.Controls.Add(Me.LoginNoBtn)
        Me.LoginBtnPanel.Controls.Add(Me.LoginYesBtn)
        Me.LoginBtnPanel.Location = New System.Drawing.Point(137, 97)
        Me.LoginBtnPanel.Name = "LoginBtnPanel"
        Me.LoginBtnPanel.Size = New System.Drawing.Size(265, 46)
        Me.LoginBtnPanel.TabIndex = 4
        '
        'LoginNoBtn
        '
        Me.LoginNoBtn.Location = New System.Drawing.Point(135, 3)
        Me.LoginNoBtn.Name = "LoginNoBtn"
        Me.LoginNoBtn.Size = New System.Drawing.Size(126, 40)
        Me.LoginNoBtn.TabIndex = 1
        Me.LoginNoBtn.Text = "No"
        Me.LoginNoBtn.UseVisualStyleBackColor = True
        '
        'LoginYesBtn
        '
        Me.LoginYesBtn.Location = New System.Drawing.Point(3, 3)
        Me.LoginYesBtn.Name = "LoginYesBtn"
        Me.LoginYesBtn.Size = New System.Drawing.Size(126, 40)
        Me.LoginYesBtn.TabIndex = 0
        Me.LoginYesBtn.Text = "Yes"
        Me.LoginYesBtn.UseVisualStyleBackColor = True
        '
        'LoginPasswordTB
        '
        Me.LoginPasswordTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoginPasswordTB.Location = New System.Drawing.Point(5, 67)
        Me.LoginPasswordTB.Name = "LoginPasswordTB"
        Me.LoginPasswordTB.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.LoginPasswordTB.Size = New System.Drawing.Size(317, 26)
        Me.LoginPasswordTB.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Password:"
        '
        'LoginUsernameTB
        '
        Me.LoginUsernameTB.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoginUsernameTB.Location = New System.Drawing.Point(5, 21)
        Me.LoginUsernameTB.Name = "LoginUsernameTB"
        Me.LoginUsernameTB.Size = New System.Drawing.Size(317, 26)
        Me.LoginUsernameTB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Username:"
        '
        'LoginErrorLabel
        '
        Me.LoginErrorLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoginErrorLabel.BackColor = System.Drawing.Color.Firebrick
        Me.LoginErrorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoginErrorLabel.ForeColor = System.Drawing.Color.Yellow
        Me.LoginErrorLabel.Location = New System.Drawing.Point(335, 21)
        Me.LoginErrorLabel.Name = "LoginErrorLabel"
        Me.LoginErrorLabel.Size = New System.Drawing.Size(194, 72)
        Me.LoginErrorLabel.TabIndex = 5
        Me.LoginErrorLabel.Text = "Label1"
        Me.LoginErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LoginErrorLabel.Visible = False
        '
        'frmPrompt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(570, 230)
        Me.ControlBox = False
        Me.Controls.Add(Me.LoginPanel)
        Me.Controls.Add(Me.PromptPanel)
        Me.Controls.Add(Me.OkCancelPanel)
        Me.Controls.Add(Me.OkPanel)
        Me.Controls.Add(Me.YesNoPanel)
        Me.Name = "FormPrompt"
        Me.Text = "Beltador Prompt"
        Me.PromptPanel.ResumeLayout(False)
        Me.YesNoPanel.ResumeLayout(False)
        Me.OkCancelPanel.ResumeLayout(False)
        Me.OkPanel.ResumeLayout(False)
        Me.LoginPanel.ResumeLayout(False)
        Me.LoginPanel.PerformLayout()
        Me.LoginBtnPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PromptPanel As System.Windows.Forms.Panel
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents YesNoPanel As System.Windows.Forms.Panel
    Friend WithEvents NoButton As System.Windows.Forms.Button
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents OkCancelPanel As System.Windows.Forms.Panel
    Friend WithEvents OkPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton2 As System.Windows.Forms.Button
    Friend WithEvents CanelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton1 As System.Windows.Forms.Button
    Friend WithEvents LoginPanel As System.Windows.Forms.Panel
    Friend WithEvents LoginPasswordTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LoginUsernameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LoginBtnPanel As System.Windows.Forms.Panel
    Friend WithEvents LoginNoBtn As System.Windows.Forms.Button
    Friend WithEvents LoginYesBtn As System.Windows.Forms.Button
    Friend WithEvents LoginErrorLabel As System.Windows.Forms.Label
End Class
