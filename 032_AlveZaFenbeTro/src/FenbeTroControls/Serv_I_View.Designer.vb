Namespace FenbeTroControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Serv_I_View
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
        Me.pnlMe = New System.Windows.Forms.Panel()
        Me.vScroll = New System.Windows.Forms.VScrollBar()
        Me.pnlMe.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMe
        '
        Me.pnlMe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlMe.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMe.Controls.Add(Me.vScroll)
        Me.pnlMe.Location = New System.Drawing.Point(0, 0)
        Me.pnlMe.Name = "pnlMe"
        Me.pnlMe.Size = New System.Drawing.Size(300, 300)
        Me.pnlMe.TabIndex = 0
        '
        'vScroll
        '
        Me.vScroll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.vScroll.Location = New System.Drawing.Point(279, -2)
        Me.vScroll.Name = "vScroll"
        Me.vScroll.Size = New System.Drawing.Size(17, 298)
        Me.vScroll.TabIndex = 1
        Me.vScroll.Visible = False
        '
        'Serv_I_View
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMe)
        Me.Name = "Serv_I_View"
        Me.Size = New System.Drawing.Size(300, 300)
        Me.pnlMe.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlMe As System.Windows.Forms.Panel
    Friend WithEvents vScroll As System.Windows.Forms.VScrollBar

End Class
End Namespace
