<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionCodeEffectPanel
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FieldComboBox = New System.Windows.Forms.ComboBox()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AdjustmentOptionComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SecondaryOptionCodeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RemoveEffectButton = New System.Windows.Forms.Button()
        Me.AdjustmentTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Field:"
        '
        'FieldComboBox
        '
        Me.FieldComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldComboBox.FormattingEnabled = True
        Me.FieldComboBox.IntegralHeight = False
        Me.FieldComboBox.ItemHeight = 20
        Me.FieldComboBox.Location = New System.Drawing.Point(8, 28)
        Me.FieldComboBox.Name = "FieldComboBox"
        Me.FieldComboBox.Size = New System.Drawing.Size(286, 28)
        Me.FieldComboBox.TabIndex = 1
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(335, 28)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(247, 28)
        Me.TypeComboBox.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(331, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Type:"
        '
        'AdjustmentOptionComboBox
        '
        Me.AdjustmentOptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AdjustmentOptionComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdjustmentOptionComboBox.FormattingEnabled = True
        Me.AdjustmentOptionComboBox.Location = New System.Drawing.Point(8, 83)
        Me.AdjustmentOptionComboBox.Name = "AdjustmentOptionComboBox"
        Me.AdjustmentOptionComboBox.Size = New System.Drawing.Size(286, 28)
        Me.AdjustmentOptionComboBox.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Adjustment:"
        '
        'SecondaryOptionCodeComboBox
        '
        Me.SecondaryOptionCodeComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondaryOptionCodeComboBox.FormattingEnabled = True
        Me.SecondaryOptionCodeComboBox.Location = New System.Drawing.Point(335, 83)
        Me.SecondaryOptionCodeComboBox.Name = "SecondaryOptionCodeComboBox"
        Me.SecondaryOptionCodeComboBox.Size = New System.Drawing.Size(247, 28)
        Me.SecondaryOptionCodeComboBox.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(331, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(251, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Secondary Required Option Code:"
        '
        'RemoveEffectButton
        '
        Me.RemoveEffectButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveEffectButton.Location = New System.Drawing.Point(455, 118)
        Me.RemoveEffectButton.Name = "RemoveEffectButton"
        Me.RemoveEffectButton.Size = New System.Drawing.Size(126, 31)
        Me.RemoveEffectButton.TabIndex = 8
        Me.RemoveEffectButton.Text = "Remove Effect"
        Me.RemoveEffectButton.UseVisualStyleBackColor = True
        '
        'AdjustmentTextBox
        '
        Me.AdjustmentTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdjustmentTextBox.Location = New System.Drawing.Point(8, 83)
        Me.AdjustmentTextBox.Name = "AdjustmentTextBox"
        Me.AdjustmentTextBox.Size = New System.Drawing.Size(286, 26)
        Me.AdjustmentTextBox.TabIndex = 9
        '
        'OptionCodeEffectPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AdjustmentTextBox)
        Me.Controls.Add(Me.RemoveEffectButton)
        Me.Controls.Add(Me.SecondaryOptionCodeComboBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.AdjustmentOptionComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TypeComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FieldComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Name = "OptionCodeEffectPanel"
        Me.Size = New System.Drawing.Size(585, 157)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents FieldComboBox As ComboBox
    Friend WithEvents TypeComboBox As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents AdjustmentOptionComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents SecondaryOptionCodeComboBox As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents RemoveEffectButton As Button
    Friend WithEvents AdjustmentTextBox As TextBox
End Class
