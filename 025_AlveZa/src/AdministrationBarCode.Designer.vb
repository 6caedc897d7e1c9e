<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationBarCode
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
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SymBox = New System.Windows.Forms.ComboBox()
        Me.ChDrawLabel = New System.Windows.Forms.CheckBox()
        Me.BtnFont = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Checksum = New System.Windows.Forms.CheckBox()
        Me.HeightBox = New System.Windows.Forms.NumericUpDown()
        Me.UnitSize = New System.Windows.Forms.NumericUpDown()
        Me.ISO5434 = New System.Windows.Forms.Button()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.HeightBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnitSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox1.Location = New System.Drawing.Point(12, 144)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(632, 349)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.CopyToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(104, 70)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'Data
        '
        Me.Data.Location = New System.Drawing.Point(115, 14)
        Me.Data.Name = "Data"
        Me.Data.Size = New System.Drawing.Size(485, 20)
        Me.Data.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(499, 100)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(101, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Generate"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Symbology"
        '
        'SymBox
        '
        Me.SymBox.FormattingEnabled = True
        Me.SymBox.Items.AddRange(New Object() {"DmtxSchemeAscii ", "DmtxSchemeC40 ", "DmtxSchemeText ", "DmtxSchemeX12 ", "DmtxSchemeEdifact ", "DmtxSchemeBase256 ", "Code11", "Code25", "Code39", "Code93 ", "Code128", "CodeEAN13", "CodeEAN8", "CodeQR ", "UPC"})
        Me.SymBox.Location = New System.Drawing.Point(115, 42)
        Me.SymBox.Name = "SymBox"
        Me.SymBox.Size = New System.Drawing.Size(177, 21)
        Me.SymBox.TabIndex = 4
        '
        'ChDrawLabel
        '
        Me.ChDrawLabel.AutoSize = True
        Me.ChDrawLabel.Checked = True
        Me.ChDrawLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChDrawLabel.Location = New System.Drawing.Point(408, 73)
        Me.ChDrawLabel.Name = "ChDrawLabel"
        Me.ChDrawLabel.Size = New System.Drawing.Size(80, 17)
        Me.ChDrawLabel.TabIndex = 5
        Me.ChDrawLabel.Text = "Draw Label"
        Me.ChDrawLabel.UseVisualStyleBackColor = True
        '
        'BtnFont
        '
        Me.BtnFont.Location = New System.Drawing.Point(499, 70)
        Me.BtnFont.Name = "BtnFont"
        Me.BtnFont.Size = New System.Drawing.Size(101, 23)
        Me.BtnFont.TabIndex = 6
        Me.BtnFont.Text = "Font"
        Me.BtnFont.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Bar Height"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(56, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Unit Size"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(51, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Base Text"
        '
        'Checksum
        '
        Me.Checksum.AutoSize = True
        Me.Checksum.Location = New System.Drawing.Point(409, 102)
        Me.Checksum.Name = "Checksum"
        Me.Checksum.Size = New System.Drawing.Size(76, 17)
        Me.Checksum.TabIndex = 12
        Me.Checksum.Text = "Checksum"
        Me.Checksum.UseVisualStyleBackColor = True
        '
        'HeightBox
        '
        Me.HeightBox.Location = New System.Drawing.Point(115, 69)
        Me.HeightBox.Name = "HeightBox"
        Me.HeightBox.Size = New System.Drawing.Size(177, 20)
        Me.HeightBox.TabIndex = 13
        Me.HeightBox.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'UnitSize
        '
        Me.UnitSize.Location = New System.Drawing.Point(115, 97)
        Me.UnitSize.Name = "UnitSize"
        Me.UnitSize.Size = New System.Drawing.Size(177, 20)
        Me.UnitSize.TabIndex = 14
        Me.UnitSize.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'ISO5434
        '
        Me.ISO5434.Location = New System.Drawing.Point(499, 41)
        Me.ISO5434.Name = "ISO5434"
        Me.ISO5434.Size = New System.Drawing.Size(101, 23)
        Me.ISO5434.TabIndex = 15
        Me.ISO5434.Text = "ISO 15434"
        Me.ISO5434.UseVisualStyleBackColor = True
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'AdministrationBarCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(658, 504)
        Me.Controls.Add(Me.ISO5434)
        Me.Controls.Add(Me.UnitSize)
        Me.Controls.Add(Me.HeightBox)
        Me.Controls.Add(Me.Checksum)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnFont)
        Me.Controls.Add(Me.ChDrawLabel)
        Me.Controls.Add(Me.SymBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Data)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "AdministrationBarCode"
        Me.Text = "AdministrationBarCode"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.HeightBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnitSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Data As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents SymBox As ComboBox
    Friend WithEvents ChDrawLabel As CheckBox
    Friend WithEvents BtnFont As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Checksum As CheckBox
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HeightBox As NumericUpDown
    Friend WithEvents UnitSize As NumericUpDown
    Friend WithEvents ISO5434 As Button
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
End Class
