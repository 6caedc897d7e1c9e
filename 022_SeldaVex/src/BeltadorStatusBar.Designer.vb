<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BeltadorStatusBar
    Inherits ReadDisplayObject

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BeltadorStatusBar))
        Me.ConnectionStatusPanel = New System.Windows.Forms.Panel()
        Me.SystemStatusLabel = New SeldaVex.AntiAliasedLabel(Me.components)
        Me.EditModeLabel = New SeldaVex.AntiAliasedLabel(Me.components)
        Me.SafteyModeLabel = New SeldaVex.AntiAliasedLabel(Me.components)
        Me.DisplayPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Controls.Add(Me.SafteyModeLabel)
        Me.DisplayPanel.Controls.Add(Me.EditModeLabel)
        Me.DisplayPanel.Controls.Add(Me.SystemStatusLabel)
        Me.DisplayPanel.Controls.Add(Me.ConnectionStatusPanel)
        Me.DisplayPanel.Size = New System.Drawing.Size(801, 31)
        '
        'pSelectionFrame
        '
        Me.pSelectionFrame.BackgroundImage = CType(resources.GetObject("pSelectionFrame.BackgroundImage"), System.Drawing.Image)
        Me.pSelectionFrame.Size = New System.Drawing.Size(801, 31)
        '
        'ConnectionStatusPanel
        '
        Me.ConnectionStatusPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ConnectionStatusPanel.BackColor = System.Drawing.Color.Red
        Me.ConnectionStatusPanel.Location = New System.Drawing.Point(0, 0)
        Me.ConnectionStatusPanel.Name = "ConnectionStatusPanel"
        Me.ConnectionStatusPanel.Size = New System.Drawing.Size(22, 31)
        Me.ConnectionStatusPanel.TabIndex = 0
        '
        'SystemStatusLabel
        '
        Me.SystemStatusLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SystemStatusLabel.BackColor = System.Drawing.Color.CadetBlue
        Me.SystemStatusLabel.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SystemStatusLabel.Location = New System.Drawing.Point(22, 0)
        Me.SystemStatusLabel.Name = "SystemStatusLabel"
        Me.SystemStatusLabel.Size = New System.Drawing.Size(779, 31)
        Me.SystemStatusLabel.TabIndex = 1
        Me.SystemStatusLabel.Text = "<Default Text>"
        Me.SystemStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SystemStatusLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        '
        'EditModeLabel
        '
        Me.EditModeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.EditModeLabel.BackColor = System.Drawing.Color.Orange
        Me.EditModeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditModeLabel.Location = New System.Drawing.Point(675, 0)
        Me.EditModeLabel.Name = "EditModeLabel"
        Me.EditModeLabel.Size = New System.Drawing.Size(126, 31)
        Me.EditModeLabel.TabIndex = 2
        Me.EditModeLabel.Text = "EDIT MODE"
        Me.EditModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.EditModeLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Me.EditModeLabel.Visible = False
        '
        'SafteyModeLabel
        '
        Me.SafteyModeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.SafteyModeLabel.BackColor = System.Drawing.Color.Cyan
        Me.SafteyModeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SafteyModeLabel.Location = New System.Drawing.Point(549, 0)
        Me.SafteyModeLabel.Name = "SafteyModeLabel"
        Me.SafteyModeLabel.Size = New System.Drawing.Size(126, 31)
        Me.SafteyModeLabel.TabIndex = 3
        Me.SafteyModeLabel.Text = "SAFETY"
        Me.SafteyModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SafteyModeLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Me.SafteyModeLabel.Visible = False
        '
        'BeltadorStatusBar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "BeltadorStatusBar"
        Me.Size = New System.Drawing.Size(801, 31)
        Me.Controls.SetChildIndex(Me.pSelectionFrame, 0)
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.DisplayPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SystemStatusLabel As AntiAliasedLabel
    Friend WithEvents ConnectionStatusPanel As Panel
    Friend WithEvents EditModeLabel As AntiAliasedLabel
    Friend WithEvents SafteyModeLabel As AntiAliasedLabel
End Class
