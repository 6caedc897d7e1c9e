<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorStepPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BeltadorStepPanel))
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Size = New System.Drawing.Size(346, 212)
        '
        'pSelectionFrame
        '
        Me.pSelectionFrame.BackgroundImage = CType(resources.GetObject("pSelectionFrame.BackgroundImage"), System.Drawing.Image)
        Me.pSelectionFrame.Size = New System.Drawing.Size(346, 212)
        '
        'BeltadorStepPanel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "BeltadorStepPanel"
        Me.Size = New System.Drawing.Size(346, 212)
        Me.Controls.SetChildIndex(Me.pSelectionFrame, 0)
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
