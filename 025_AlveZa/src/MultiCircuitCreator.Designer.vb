<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiCircuitCreator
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
        Me.AmountBox = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OutChx = New System.Windows.Forms.CheckBox()
        Me.SpawnChx = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.RecChx = New System.Windows.Forms.CheckBox()
        CType(Me.AmountBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AmountBox
        '
        Me.AmountBox.Location = New System.Drawing.Point(15, 25)
        Me.AmountBox.Name = "AmountBox"
        Me.AmountBox.Size = New System.Drawing.Size(87, 20)
        Me.AmountBox.TabIndex = 0
        Me.AmountBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Amount"
        '
        'OutChx
        '
        Me.OutChx.AutoSize = True
        Me.OutChx.Checked = True
        Me.OutChx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OutChx.Location = New System.Drawing.Point(15, 56)
        Me.OutChx.Name = "OutChx"
        Me.OutChx.Size = New System.Drawing.Size(146, 17)
        Me.OutChx.TabIndex = 2
        Me.OutChx.Text = "Generate OutputMapping"
        Me.OutChx.UseVisualStyleBackColor = True
        '
        'SpawnChx
        '
        Me.SpawnChx.AutoSize = True
        Me.SpawnChx.Checked = True
        Me.SpawnChx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SpawnChx.Location = New System.Drawing.Point(15, 102)
        Me.SpawnChx.Name = "SpawnChx"
        Me.SpawnChx.Size = New System.Drawing.Size(116, 17)
        Me.SpawnChx.TabIndex = 3
        Me.SpawnChx.Text = "Spawn Next Citcuit"
        Me.SpawnChx.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(27, 125)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(95, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Create"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RecChx
        '
        Me.RecChx.AutoSize = True
        Me.RecChx.Checked = True
        Me.RecChx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RecChx.Location = New System.Drawing.Point(15, 79)
        Me.RecChx.Name = "RecChx"
        Me.RecChx.Size = New System.Drawing.Size(107, 17)
        Me.RecChx.TabIndex = 5
        Me.RecChx.Text = "Generate Recipe"
        Me.RecChx.UseVisualStyleBackColor = True
        '
        'MultiCircuitCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(161, 155)
        Me.Controls.Add(Me.RecChx)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.SpawnChx)
        Me.Controls.Add(Me.OutChx)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AmountBox)
        Me.Name = "MultiCircuitCreator"
        Me.Text = "Mult"
        CType(Me.AmountBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AmountBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OutChx As System.Windows.Forms.CheckBox
    Friend WithEvents SpawnChx As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RecChx As System.Windows.Forms.CheckBox
End Class
