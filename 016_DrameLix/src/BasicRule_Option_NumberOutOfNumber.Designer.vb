<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicRule_Option_NumberOutOfNumber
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
        Me.CyclesUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LastCyclesUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.CyclesUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LastCyclesUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CyclesUpDown
        '
        Me.CyclesUpDown.Location = New System.Drawing.Point(5, 22)
        Me.CyclesUpDown.Name = "CyclesUpDown"
        Me.CyclesUpDown.Size = New System.Drawing.Size(40, 20)
        Me.CyclesUpDown.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(51, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Cycles out of the last"
        '
        'LastCyclesUpDown
        '
        Me.LastCyclesUpDown.Location = New System.Drawing.Point(162, 22)
        Me.LastCyclesUpDown.Name = "LastCyclesUpDown"
        Me.LastCyclesUpDown.Size = New System.Drawing.Size(40, 20)
        Me.LastCyclesUpDown.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(208, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Cycles."
        '
        'BasicRule_Option_NumberOutOfNumber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LastCyclesUpDown)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CyclesUpDown)
        Me.MinimumSize = New System.Drawing.Size(250, 64)
        Me.Name = "BasicRule_Option_NumberOutOfNumber"
        Me.Size = New System.Drawing.Size(250, 64)
        CType(Me.CyclesUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LastCyclesUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CyclesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LastCyclesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
