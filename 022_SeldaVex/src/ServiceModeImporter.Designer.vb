<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServiceModeImporter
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LocalOutBox = New System.Windows.Forms.ComboBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ItemCount = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WidthBox = New System.Windows.Forms.TextBox()
        Me.HeightBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LocalBox = New System.Windows.Forms.ComboBox()
        Me.ForceBox = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabBox = New System.Windows.Forms.CheckBox()
        Me.PasteBox = New System.Windows.Forms.RichTextBox()
        Me.Panel1.SuspendLayout()
        CType(Me.ItemCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.LocalOutBox)
        Me.Panel1.Controls.Add(Me.LinkLabel1)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.ItemCount)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.WidthBox)
        Me.Panel1.Controls.Add(Me.HeightBox)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.LocalBox)
        Me.Panel1.Controls.Add(Me.ForceBox)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.TabBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 580)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1063, 64)
        Me.Panel1.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(214, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Local Output Group:"
        '
        'LocalOutBox
        '
        Me.LocalOutBox.Location = New System.Drawing.Point(319, 37)
        Me.LocalOutBox.Name = "LocalOutBox"
        Me.LocalOutBox.Size = New System.Drawing.Size(233, 21)
        Me.LocalOutBox.TabIndex = 21
        Me.LocalOutBox.Tag = ""
        Me.LocalOutBox.Text = "LocalIO"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(18, 3)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(73, 13)
        Me.LinkLabel1.TabIndex = 20
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Use Template"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Items Per Row:"
        '
        'ItemCount
        '
        Me.ItemCount.Location = New System.Drawing.Point(21, 40)
        Me.ItemCount.Name = "ItemCount"
        Me.ItemCount.Size = New System.Drawing.Size(75, 20)
        Me.ItemCount.TabIndex = 17
        Me.ItemCount.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(111, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Height:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(111, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Width:"
        '
        'WidthBox
        '
        Me.WidthBox.Location = New System.Drawing.Point(155, 8)
        Me.WidthBox.Name = "WidthBox"
        Me.WidthBox.Size = New System.Drawing.Size(51, 20)
        Me.WidthBox.TabIndex = 14
        Me.WidthBox.Tag = ""
        Me.WidthBox.Text = "400"
        '
        'HeightBox
        '
        Me.HeightBox.Location = New System.Drawing.Point(155, 37)
        Me.HeightBox.Name = "HeightBox"
        Me.HeightBox.Size = New System.Drawing.Size(52, 20)
        Me.HeightBox.TabIndex = 13
        Me.HeightBox.Text = "600"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(556, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Force Group:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(214, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Local Input Group:"
        '
        'LocalBox
        '
        Me.LocalBox.Location = New System.Drawing.Point(319, 7)
        Me.LocalBox.Name = "LocalBox"
        Me.LocalBox.Size = New System.Drawing.Size(233, 21)
        Me.LocalBox.TabIndex = 10
        Me.LocalBox.Tag = ""
        Me.LocalBox.Text = "LocalIO"
        '
        'ForceBox
        '
        Me.ForceBox.Location = New System.Drawing.Point(625, 7)
        Me.ForceBox.Name = "ForceBox"
        Me.ForceBox.Size = New System.Drawing.Size(233, 21)
        Me.ForceBox.TabIndex = 9
        Me.ForceBox.Text = "BeltadorForce"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(905, 32)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(155, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Generate"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabBox
        '
        Me.TabBox.AutoSize = True
        Me.TabBox.Checked = True
        Me.TabBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TabBox.Location = New System.Drawing.Point(927, 9)
        Me.TabBox.Name = "TabBox"
        Me.TabBox.Size = New System.Drawing.Size(94, 17)
        Me.TabBox.TabIndex = 6
        Me.TabBox.Text = "Use TabPanel"
        Me.TabBox.UseVisualStyleBackColor = True
        '
        'PasteBox
        '
        Me.PasteBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PasteBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PasteBox.DetectUrls = False
        Me.PasteBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PasteBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasteBox.ForeColor = System.Drawing.Color.MidnightBlue
        Me.PasteBox.Location = New System.Drawing.Point(0, 0)
        Me.PasteBox.Name = "PasteBox"
        Me.PasteBox.Size = New System.Drawing.Size(1063, 644)
        Me.PasteBox.TabIndex = 0
        Me.PasteBox.Text = ""
        Me.PasteBox.WordWrap = False
        '
        'ServiceModeImporter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1063, 644)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PasteBox)
        Me.Name = "ServiceModeImporter"
        Me.Text = "ServiceModeImporter"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ItemCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Button1 As Button
    Friend WithEvents TabBox As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LocalBox As ComboBox
    Friend WithEvents ForceBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents WidthBox As TextBox
    Friend WithEvents HeightBox As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents ItemCount As NumericUpDown
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label5 As Label
    Friend WithEvents LocalOutBox As ComboBox
    Friend WithEvents PasteBox As RichTextBox
End Class
