<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorButton
    Inherits SeldaVex.ReadDisplayObject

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
        Me.btnDisplayButton = New SeldaVex.NoSelectButton()
        Me.btnDisplayButton.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Me.DisplayPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Controls.Add(Me.btnDisplayButton)
        '
        'btnDisplayButton
        '
        Me.btnDisplayButton.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDisplayButton.BackColor = System.Drawing.Color.PowderBlue
        Me.btnDisplayButton.FlatAppearance.BorderSize = 5
        Me.btnDisplayButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDisplayButton.Location = New System.Drawing.Point(0, 0)
        Me.btnDisplayButton.Name = "btnDisplayButton"
        Me.btnDisplayButton.Size = New System.Drawing.Size(340, 206)
        Me.btnDisplayButton.TabIndex = 0
        Me.btnDisplayButton.TabStop = False
        Me.btnDisplayButton.Text = "<Default Text>"
        Me.btnDisplayButton.UseVisualStyleBackColor = False
        '
        'BeltadorButton
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "BeltadorButton"
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.DisplayPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnDisplayButton As SeldaVex.NoSelectButton
End Class
