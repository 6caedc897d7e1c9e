<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintImage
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
        Me.pbPrint = New System.Windows.Forms.PictureBox
        Me.cboColor = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.udAbsoluteYPos = New System.Windows.Forms.NumericUpDown
        Me.Label16 = New System.Windows.Forms.Label
        Me.udAbsoluteXPos = New System.Windows.Forms.NumericUpDown
        Me.cboLandscape = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cboMargins = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cboResolution = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cboAlignment = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cboPaper = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboOrientation = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboPrinter = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.udCopies = New System.Windows.Forms.NumericUpDown
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkScaleToFit = New System.Windows.Forms.CheckBox
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udAbsoluteYPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udAbsoluteXPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbPrint
        '
        Me.pbPrint.Location = New System.Drawing.Point(495, 12)
        Me.pbPrint.Name = "pbPrint"
        Me.pbPrint.Size = New System.Drawing.Size(288, 160)
        Me.pbPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPrint.TabIndex = 7
        Me.pbPrint.TabStop = False
        '
        'cboColor
        '
        Me.cboColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColor.FormattingEnabled = True
        Me.cboColor.Items.AddRange(New Object() {"Color", "Black & White"})
        Me.cboColor.Location = New System.Drawing.Point(11, 150)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.Size = New System.Drawing.Size(104, 21)
        Me.cboColor.TabIndex = 117
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 135)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 116
        Me.Label17.Text = "Color Setting"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(365, 52)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 115
        Me.Label15.Text = "Vertical Position"
        '
        'udAbsoluteYPos
        '
        Me.udAbsoluteYPos.DecimalPlaces = 3
        Me.udAbsoluteYPos.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udAbsoluteYPos.Location = New System.Drawing.Point(368, 68)
        Me.udAbsoluteYPos.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.udAbsoluteYPos.Name = "udAbsoluteYPos"
        Me.udAbsoluteYPos.Size = New System.Drawing.Size(121, 20)
        Me.udAbsoluteYPos.TabIndex = 114
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(233, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(94, 13)
        Me.Label16.TabIndex = 113
        Me.Label16.Text = "Horizontal Position"
        '
        'udAbsoluteXPos
        '
        Me.udAbsoluteXPos.DecimalPlaces = 3
        Me.udAbsoluteXPos.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udAbsoluteXPos.Location = New System.Drawing.Point(236, 68)
        Me.udAbsoluteXPos.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.udAbsoluteXPos.Name = "udAbsoluteXPos"
        Me.udAbsoluteXPos.Size = New System.Drawing.Size(124, 20)
        Me.udAbsoluteXPos.TabIndex = 112
        '
        'cboLandscape
        '
        Me.cboLandscape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLandscape.FormattingEnabled = True
        Me.cboLandscape.Items.AddRange(New Object() {"True", "False"})
        Me.cboLandscape.Location = New System.Drawing.Point(11, 109)
        Me.cboLandscape.Name = "cboLandscape"
        Me.cboLandscape.Size = New System.Drawing.Size(116, 21)
        Me.cboLandscape.TabIndex = 111
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 94)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 110
        Me.Label14.Text = "Landscape"
        '
        'cboMargins
        '
        Me.cboMargins.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMargins.FormattingEnabled = True
        Me.cboMargins.Items.AddRange(New Object() {"Hardware", "Software"})
        Me.cboMargins.Location = New System.Drawing.Point(373, 109)
        Me.cboMargins.Name = "cboMargins"
        Me.cboMargins.Size = New System.Drawing.Size(116, 21)
        Me.cboMargins.TabIndex = 109
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(369, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 13)
        Me.Label13.TabIndex = 108
        Me.Label13.Text = "Margins"
        '
        'cboResolution
        '
        Me.cboResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResolution.FormattingEnabled = True
        Me.cboResolution.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboResolution.Location = New System.Drawing.Point(236, 25)
        Me.cboResolution.Name = "cboResolution"
        Me.cboResolution.Size = New System.Drawing.Size(156, 21)
        Me.cboResolution.TabIndex = 107
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(236, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.TabIndex = 106
        Me.Label12.Text = "Print Quality"
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(333, 148)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(75, 23)
        Me.cmdPreview.TabIndex = 105
        Me.cmdPreview.Text = "Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(414, 148)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(75, 23)
        Me.cmdPrint.TabIndex = 104
        Me.cmdPrint.Text = "Print"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cboAlignment
        '
        Me.cboAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAlignment.FormattingEnabled = True
        Me.cboAlignment.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboAlignment.Location = New System.Drawing.Point(253, 109)
        Me.cboAlignment.Name = "cboAlignment"
        Me.cboAlignment.Size = New System.Drawing.Size(114, 21)
        Me.cboAlignment.TabIndex = 103
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(250, 94)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 102
        Me.Label10.Text = "Image Alignment"
        '
        'cboPaper
        '
        Me.cboPaper.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaper.FormattingEnabled = True
        Me.cboPaper.Location = New System.Drawing.Point(11, 68)
        Me.cboPaper.Name = "cboPaper"
        Me.cboPaper.Size = New System.Drawing.Size(215, 21)
        Me.cboPaper.TabIndex = 99
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 51)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 98
        Me.Label8.Text = "Paper"
        '
        'cboOrientation
        '
        Me.cboOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrientation.FormattingEnabled = True
        Me.cboOrientation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboOrientation.Location = New System.Drawing.Point(132, 109)
        Me.cboOrientation.Name = "cboOrientation"
        Me.cboOrientation.Size = New System.Drawing.Size(116, 21)
        Me.cboOrientation.TabIndex = 97
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(129, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Image Rotation"
        '
        'cboPrinter
        '
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.FormattingEnabled = True
        Me.cboPrinter.Location = New System.Drawing.Point(11, 25)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Size = New System.Drawing.Size(215, 21)
        Me.cboPrinter.TabIndex = 91
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = "Printer"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(395, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 89
        Me.Label3.Text = "Copies"
        '
        'udCopies
        '
        Me.udCopies.Location = New System.Drawing.Point(398, 25)
        Me.udCopies.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.udCopies.Name = "udCopies"
        Me.udCopies.Size = New System.Drawing.Size(91, 20)
        Me.udCopies.TabIndex = 84
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(414, 149)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 82
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkScaleToFit
        '
        Me.chkScaleToFit.AutoSize = True
        Me.chkScaleToFit.Location = New System.Drawing.Point(132, 150)
        Me.chkScaleToFit.Name = "chkScaleToFit"
        Me.chkScaleToFit.Size = New System.Drawing.Size(79, 17)
        Me.chkScaleToFit.TabIndex = 118
        Me.chkScaleToFit.Text = "Scale to Fit"
        Me.chkScaleToFit.UseVisualStyleBackColor = True
        '
        'PrintImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(795, 184)
        Me.Controls.Add(Me.chkScaleToFit)
        Me.Controls.Add(Me.cboColor)
        Me.Controls.Add(Me.udAbsoluteYPos)
        Me.Controls.Add(Me.udAbsoluteXPos)
        Me.Controls.Add(Me.cboLandscape)
        Me.Controls.Add(Me.cboMargins)
        Me.Controls.Add(Me.cboResolution)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cboAlignment)
        Me.Controls.Add(Me.cboPaper)
        Me.Controls.Add(Me.cboOrientation)
        Me.Controls.Add(Me.cboPrinter)
        Me.Controls.Add(Me.udCopies)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.pbPrint)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PrintImage"
        Me.Text = "Print Image"
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udAbsoluteYPos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udAbsoluteXPos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbPrint As System.Windows.Forms.PictureBox
    Friend WithEvents cboColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents udAbsoluteYPos As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents udAbsoluteXPos As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboLandscape As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cboMargins As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cboAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboPaper As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents udCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkScaleToFit As System.Windows.Forms.CheckBox
End Class
