<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RequestHostAndPortForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HostTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PortUD = New System.Windows.Forms.NumericUpDown()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        CType(Me.PortUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Beltador Engine Hostname:"
        '
        'HostTB
        '
        Me.HostTB.Location = New System.Drawing.Point(16, 29)
        Me.HostTB.Name = "HostTB"
        Me.HostTB.Size = New System.Drawing.Size(251, 20)
        Me.HostTB.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Beltador Engine Port Number:"
        '
        'PortUD
        '
        Me.PortUD.Location = New System.Drawing.Point(16, 72)
        Me.PortUD.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PortUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PortUD.Name = "PortUD"
        Me.PortUD.Size = New System.Drawing.Size(120, 20)
        Me.PortUD.TabIndex = 3
        Me.PortUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(357, 92)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(276, 92)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'RequestHostAndPortForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(444, 127)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.PortUD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.HostTB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "RequestHostAndPortForm"
        Me.Text = "RequestHostAndPortForm"
        CType(Me.PortUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents HostTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents PortUD As NumericUpDown
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
End Class
