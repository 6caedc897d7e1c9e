<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleRuleMorePanel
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
        Me.LogicCB = New System.Windows.Forms.ComboBox()
        Me.ValueTB = New System.Windows.Forms.TextBox()
        Me.OperatorCB = New System.Windows.Forms.ComboBox()
        Me.EvalTB = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LogicCB
        '
        Me.LogicCB.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogicCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LogicCB.FormattingEnabled = True
        Me.LogicCB.Location = New System.Drawing.Point(69, 3)
        Me.LogicCB.Name = "LogicCB"
        Me.LogicCB.Size = New System.Drawing.Size(696, 21)
        Me.LogicCB.TabIndex = 0
        '
        'ValueTB
        '
        Me.ValueTB.Location = New System.Drawing.Point(4, 31)
        Me.ValueTB.Name = "ValueTB"
        Me.ValueTB.Size = New System.Drawing.Size(387, 20)
        Me.ValueTB.TabIndex = 1
        '
        'OperatorCB
        '
        Me.OperatorCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCB.FormattingEnabled = True
        Me.OperatorCB.Location = New System.Drawing.Point(397, 29)
        Me.OperatorCB.Name = "OperatorCB"
        Me.OperatorCB.Size = New System.Drawing.Size(51, 21)
        Me.OperatorCB.TabIndex = 2
        '
        'EvalTB
        '
        Me.EvalTB.Location = New System.Drawing.Point(454, 30)
        Me.EvalTB.Name = "EvalTB"
        Me.EvalTB.Size = New System.Drawing.Size(393, 20)
        Me.EvalTB.TabIndex = 3
        '
        'SimpleRuleMorePanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.EvalTB)
        Me.Controls.Add(Me.OperatorCB)
        Me.Controls.Add(Me.ValueTB)
        Me.Controls.Add(Me.LogicCB)
        Me.Name = "SimpleRuleMorePanel"
        Me.Size = New System.Drawing.Size(850, 55)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LogicCB As System.Windows.Forms.ComboBox
    Friend WithEvents ValueTB As System.Windows.Forms.TextBox
    Friend WithEvents OperatorCB As System.Windows.Forms.ComboBox
    Friend WithEvents EvalTB As System.Windows.Forms.TextBox

End Class
