<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetIpUtility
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
        Me.SetComputerNameLabel = New System.Windows.Forms.Label()
        Me.CurrentIPLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UpdateIPTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.UpdateSubnetTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentSubnetLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.UpdateGatewayTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentGatewayLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.InterfaceComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Computer Name:"
        '
        'SetComputerNameLabel
        '
        Me.SetComputerNameLabel.AutoSize = True
        Me.SetComputerNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetComputerNameLabel.Location = New System.Drawing.Point(49, 31)
        Me.SetComputerNameLabel.Name = "SetComputerNameLabel"
        Me.SetComputerNameLabel.Size = New System.Drawing.Size(158, 20)
        Me.SetComputerNameLabel.TabIndex = 1
        Me.SetComputerNameLabel.Text = "<Computer Name>"
        '
        'CurrentIPLabel
        '
        Me.CurrentIPLabel.AutoSize = True
        Me.CurrentIPLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentIPLabel.Location = New System.Drawing.Point(49, 142)
        Me.CurrentIPLabel.Name = "CurrentIPLabel"
        Me.CurrentIPLabel.Size = New System.Drawing.Size(111, 20)
        Me.CurrentIPLabel.TabIndex = 3
        Me.CurrentIPLabel.Text = "<Current IP>"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 122)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Current IP:"
        '
        'UpdateIPTextBox
        '
        Me.UpdateIPTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateIPTextBox.Location = New System.Drawing.Point(53, 187)
        Me.UpdateIPTextBox.Name = "UpdateIPTextBox"
        Me.UpdateIPTextBox.Size = New System.Drawing.Size(234, 26)
        Me.UpdateIPTextBox.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 162)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Update IP:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 266)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Update Subnet Mask:"
        '
        'UpdateSubnetTextBox
        '
        Me.UpdateSubnetTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateSubnetTextBox.Location = New System.Drawing.Point(53, 291)
        Me.UpdateSubnetTextBox.Name = "UpdateSubnetTextBox"
        Me.UpdateSubnetTextBox.Size = New System.Drawing.Size(234, 26)
        Me.UpdateSubnetTextBox.TabIndex = 8
        '
        'CurrentSubnetLabel
        '
        Me.CurrentSubnetLabel.AutoSize = True
        Me.CurrentSubnetLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentSubnetLabel.Location = New System.Drawing.Point(49, 246)
        Me.CurrentSubnetLabel.Name = "CurrentSubnetLabel"
        Me.CurrentSubnetLabel.Size = New System.Drawing.Size(111, 20)
        Me.CurrentSubnetLabel.TabIndex = 7
        Me.CurrentSubnetLabel.Text = "<Current IP>"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(13, 226)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(164, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Current Subnet Mask:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(13, 371)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Update Gateway IP:"
        '
        'UpdateGatewayTextBox
        '
        Me.UpdateGatewayTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateGatewayTextBox.Location = New System.Drawing.Point(53, 396)
        Me.UpdateGatewayTextBox.Name = "UpdateGatewayTextBox"
        Me.UpdateGatewayTextBox.Size = New System.Drawing.Size(234, 26)
        Me.UpdateGatewayTextBox.TabIndex = 12
        '
        'CurrentGatewayLabel
        '
        Me.CurrentGatewayLabel.AutoSize = True
        Me.CurrentGatewayLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentGatewayLabel.Location = New System.Drawing.Point(49, 351)
        Me.CurrentGatewayLabel.Name = "CurrentGatewayLabel"
        Me.CurrentGatewayLabel.Size = New System.Drawing.Size(111, 20)
        Me.CurrentGatewayLabel.TabIndex = 11
        Me.CurrentGatewayLabel.Text = "<Current IP>"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(13, 331)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 20)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Current Gateway IP:"
        '
        'ApplyButton
        '
        Me.ApplyButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyButton.Location = New System.Drawing.Point(197, 427)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(89, 32)
        Me.ApplyButton.TabIndex = 14
        Me.ApplyButton.Text = "Apply"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 20)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Interface:"
        '
        'InterfaceComboBox
        '
        Me.InterfaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InterfaceComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InterfaceComboBox.FormattingEnabled = True
        Me.InterfaceComboBox.Location = New System.Drawing.Point(53, 85)
        Me.InterfaceComboBox.Name = "InterfaceComboBox"
        Me.InterfaceComboBox.Size = New System.Drawing.Size(233, 28)
        Me.InterfaceComboBox.TabIndex = 16
        '
        'SetIpUtility
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 463)
        Me.Controls.Add(Me.InterfaceComboBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.UpdateGatewayTextBox)
        Me.Controls.Add(Me.CurrentGatewayLabel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UpdateSubnetTextBox)
        Me.Controls.Add(Me.CurrentSubnetLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.UpdateIPTextBox)
        Me.Controls.Add(Me.CurrentIPLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SetComputerNameLabel)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "SetIpUtility"
        Me.Text = "Ip Address Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SetComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentIPLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UpdateIPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UpdateSubnetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentSubnetLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents UpdateGatewayTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurrentGatewayLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents InterfaceComboBox As System.Windows.Forms.ComboBox

End Class
