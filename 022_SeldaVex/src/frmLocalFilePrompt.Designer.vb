<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLocalFilePrompt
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
        Me.btnContinueWithoutPush = New System.Windows.Forms.Button()
        Me.btnRevertToDSEFiles = New System.Windows.Forms.Button()
        Me.btnPushCurrentToDSE = New System.Windows.Forms.Button()
        Me.lMessageText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnContinueWithoutPush
        '
        Me.btnContinueWithoutPush.Location = New System.Drawing.Point(26, 97)
        Me.btnContinueWithoutPush.Name = "btnContinueWithoutPush"
        Me.btnContinueWithoutPush.Size = New System.Drawing.Size(110, 44)
        Me.btnContinueWithoutPush.TabIndex = 0
        Me.btnContinueWithoutPush.Text = "Ignore"
        Me.btnContinueWithoutPush.UseVisualStyleBackColor = True
        '
        'btnRevertToDSEFiles
        '
        Me.btnRevertToDSEFiles.Location = New System.Drawing.Point(142, 97)
        Me.btnRevertToDSEFiles.Name = "btnRevertToDSEFiles"
        Me.btnRevertToDSEFiles.Size = New System.Drawing.Size(126, 44)
        Me.btnRevertToDSEFiles.TabIndex = 1
        Me.btnRevertToDSEFiles.Text = "Grab Old"
        Me.btnRevertToDSEFiles.UseVisualStyleBackColor = True
        '
        'btnPushCurrentToDSE
        '
        Me.btnPushCurrentToDSE.Location = New System.Drawing.Point(274, 97)
        Me.btnPushCurrentToDSE.Name = "btnPushCurrentToDSE"
        Me.btnPushCurrentToDSE.Size = New System.Drawing.Size(118, 44)
        Me.btnPushCurrentToDSE.TabIndex = 2
        Me.btnPushCurrentToDSE.Text = "Commit New"
        Me.btnPushCurrentToDSE.UseVisualStyleBackColor = True
        '
        'lMessageText
        '
        Me.lMessageText.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lMessageText.Location = New System.Drawing.Point(12, 9)
        Me.lMessageText.Name = "lMessageText"
        Me.lMessageText.Size = New System.Drawing.Size(400, 85)
        Me.lMessageText.TabIndex = 3
        Me.lMessageText.Text = "<Default Message Text>"
        Me.lMessageText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLocalFilePrompt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(424, 153)
        Me.ControlBox = False
        Me.Controls.Add(Me.lMessageText)
        Me.Controls.Add(Me.btnPushCurrentToDSE)
        Me.Controls.Add(Me.btnRevertToDSEFiles)
        Me.Controls.Add(Me.btnContinueWithoutPush)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmLocalFilePrompt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Update"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnContinueWithoutPush As Button
    Friend WithEvents btnRevertToDSEFiles As Button
    Friend WithEvents btnPushCurrentToDSE As Button
    Friend WithEvents lMessageText As Label
End Class
