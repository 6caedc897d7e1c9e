Namespace Controls.Capture
Partial Class CaptureReplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ReplayProgress = New System.Windows.Forms.ProgressBar()
        Me.PausePlayButton = New FontAwesome.Sharp.IconButton()
        Me.ReverseButton = New FontAwesome.Sharp.IconButton()
        Me.ForwardButton = New FontAwesome.Sharp.IconButton()
        Me.CurrentTimeLabel = New System.Windows.Forms.Label()
        Me.MaxTimeLabel = New System.Windows.Forms.Label()
        Me.FrameLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New FontAwesome.Sharp.IconButton()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Segoe UI", 16.0!)
        Me.TitleLabel.Location = New System.Drawing.Point(156, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(396, 37)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Capture Title"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ReplayProgress
        '
        Me.ReplayProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ReplayProgress.Location = New System.Drawing.Point(39, 62)
        Me.ReplayProgress.Name = "ReplayProgress"
        Me.ReplayProgress.Size = New System.Drawing.Size(642, 10)
        Me.ReplayProgress.TabIndex = 4
        Me.ReplayProgress.Value = 10
        '
        'PausePlayButton
        '
        Me.PausePlayButton.FlatAppearance.BorderSize = 0
        Me.PausePlayButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PausePlayButton.IconChar = FontAwesome.Sharp.IconChar.Play
        Me.PausePlayButton.IconColor = System.Drawing.Color.Black
        Me.PausePlayButton.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.PausePlayButton.IconSize = 40
        Me.PausePlayButton.Location = New System.Drawing.Point(330, 84)
        Me.PausePlayButton.Name = "PausePlayButton"
        Me.PausePlayButton.Size = New System.Drawing.Size(75, 50)
        Me.PausePlayButton.TabIndex = 6
        Me.PausePlayButton.UseVisualStyleBackColor = True
        '
        'ReverseButton
        '
        Me.ReverseButton.FlatAppearance.BorderSize = 0
        Me.ReverseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ReverseButton.IconChar = FontAwesome.Sharp.IconChar.Backward
        Me.ReverseButton.IconColor = System.Drawing.Color.Black
        Me.ReverseButton.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.ReverseButton.IconSize = 40
        Me.ReverseButton.Location = New System.Drawing.Point(230, 84)
        Me.ReverseButton.Name = "ReverseButton"
        Me.ReverseButton.Size = New System.Drawing.Size(75, 50)
        Me.ReverseButton.TabIndex = 7
        Me.ReverseButton.UseVisualStyleBackColor = True
        '
        'ForwardButton
        '
        Me.ForwardButton.FlatAppearance.BorderSize = 0
        Me.ForwardButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ForwardButton.IconChar = FontAwesome.Sharp.IconChar.Forward
        Me.ForwardButton.IconColor = System.Drawing.Color.Black
        Me.ForwardButton.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.ForwardButton.IconSize = 40
        Me.ForwardButton.Location = New System.Drawing.Point(430, 84)
        Me.ForwardButton.Name = "ForwardButton"
        Me.ForwardButton.Size = New System.Drawing.Size(75, 50)
        Me.ForwardButton.TabIndex = 8
        Me.ForwardButton.UseVisualStyleBackColor = True
        '
        'CurrentTimeLabel
        '
        Me.CurrentTimeLabel.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.CurrentTimeLabel.Location = New System.Drawing.Point(42, 26)
        Me.CurrentTimeLabel.Name = "CurrentTimeLabel"
        Me.CurrentTimeLabel.Size = New System.Drawing.Size(93, 32)
        Me.CurrentTimeLabel.TabIndex = 9
        Me.CurrentTimeLabel.Text = "0:34"
        '
        'MaxTimeLabel
        '
        Me.MaxTimeLabel.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.MaxTimeLabel.Location = New System.Drawing.Point(584, 26)
        Me.MaxTimeLabel.Name = "MaxTimeLabel"
        Me.MaxTimeLabel.Size = New System.Drawing.Size(94, 32)
        Me.MaxTimeLabel.TabIndex = 10
        Me.MaxTimeLabel.Text = "3:55"
        Me.MaxTimeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FrameLabel
        '
        Me.FrameLabel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.FrameLabel.Location = New System.Drawing.Point(566, 109)
        Me.FrameLabel.Name = "FrameLabel"
        Me.FrameLabel.Size = New System.Drawing.Size(170, 28)
        Me.FrameLabel.TabIndex = 11
        Me.FrameLabel.Text = "Frame 34/560"
        Me.FrameLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CloseButton
        '
        Me.CloseButton.FlatAppearance.BorderSize = 0
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CloseButton.IconChar = FontAwesome.Sharp.IconChar.X
        Me.CloseButton.IconColor = System.Drawing.Color.Black
        Me.CloseButton.IconFont = FontAwesome.Sharp.IconFont.Solid
        Me.CloseButton.IconSize = 22
        Me.CloseButton.Location = New System.Drawing.Point(709, 3)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(24, 23)
        Me.CloseButton.TabIndex = 12
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'CaptureReplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.FrameLabel)
        Me.Controls.Add(Me.MaxTimeLabel)
        Me.Controls.Add(Me.CurrentTimeLabel)
        Me.Controls.Add(Me.ForwardButton)
        Me.Controls.Add(Me.ReverseButton)
        Me.Controls.Add(Me.PausePlayButton)
        Me.Controls.Add(Me.ReplayProgress)
        Me.Controls.Add(Me.TitleLabel)
        Me.Name = "CaptureReplay"
        Me.Size = New System.Drawing.Size(736, 137)
        Me.ResumeLayout(False)

    End Sub
    Private TitleLabel As System.Windows.Forms.Label
    Private ReplayProgress As System.Windows.Forms.ProgressBar
    Private WithEvents PausePlayButton As FontAwesome.Sharp.IconButton
    Private WithEvents ReverseButton As FontAwesome.Sharp.IconButton
    Private WithEvents ForwardButton As FontAwesome.Sharp.IconButton
    Private CurrentTimeLabel As System.Windows.Forms.Label
    Private MaxTimeLabel As System.Windows.Forms.Label
    Private FrameLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As FontAwesome.Sharp.IconButton
End Class
End Namespace
