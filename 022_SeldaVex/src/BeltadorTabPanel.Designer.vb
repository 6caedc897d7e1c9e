<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BeltadorTabPanel
    Inherits ReadDisplayObject

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            Try
                updateTimer.Stop()
                updateTimer.Dispose()
                updateTimer = Nothing
            Catch ex As Exception

            End Try
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BeltadorTabPanel))
        Me.DisplayTabControl = New OverrideTabControl()
        Me.DisplayPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Controls.Add(Me.DisplayTabControl)
        Me.DisplayPanel.Size = New System.Drawing.Size(406, 220)
        '
        'pSelectionFrame
        '
        Me.pSelectionFrame.BackgroundImage = CType(resources.GetObject("pSelectionFrame.BackgroundImage"), System.Drawing.Image)
        Me.pSelectionFrame.Size = New System.Drawing.Size(406, 220)
        '
        'DisplayTabControl
        '
        Me.DisplayTabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.DisplayTabControl.Location = New System.Drawing.Point(0, 0)
        Me.DisplayTabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.DisplayTabControl.Name = "DisplayTabControl"
        Me.DisplayTabControl.Padding = New System.Drawing.Point(0, 0)
        Me.DisplayTabControl.SelectedIndex = 0
        Me.DisplayTabControl.Size = New System.Drawing.Size(406, 220)
        Me.DisplayTabControl.TabIndex = 0
        '
        'BeltadorTabPanel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "BeltadorTabPanel"
        Me.Size = New System.Drawing.Size(406, 220)
        Me.Controls.SetChildIndex(Me.pSelectionFrame, 0)
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.DisplayPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DisplayTabControl As System.Windows.Forms.TabControl

End Class
