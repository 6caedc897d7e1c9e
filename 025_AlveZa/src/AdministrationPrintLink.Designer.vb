<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationPrintLink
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
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.udCopies = New System.Windows.Forms.NumericUpDown()
        Me.cboLayout = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboMapping = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboPrinter = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.udPaperHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.udPaperWidth = New System.Windows.Forms.NumericUpDown()
        Me.cboOrientation = New System.Windows.Forms.ComboBox()
        Me.cboPaper = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cboAlignment = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lvPrintLink = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuPrint = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ASDDFToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.cboResolution = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboMargins = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboLandscape = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.udAbsoluteYPos = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.udAbsoluteXPos = New System.Windows.Forms.NumericUpDown()
        Me.cboColor = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkScaleHorizontal = New System.Windows.Forms.CheckBox()
        Me.chkScaleVertical = New System.Windows.Forms.CheckBox()
        CType(Me.udCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udPaperHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udPaperWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPrint.SuspendLayout()
        CType(Me.udAbsoluteYPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udAbsoluteXPos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(634, 223)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(715, 224)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'udCopies
        '
        Me.udCopies.Enabled = False
        Me.udCopies.Location = New System.Drawing.Point(676, 26)
        Me.udCopies.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.udCopies.Name = "udCopies"
        Me.udCopies.Size = New System.Drawing.Size(117, 20)
        Me.udCopies.TabIndex = 17
        '
        'cboLayout
        '
        Me.cboLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayout.Enabled = False
        Me.cboLayout.FormattingEnabled = True
        Me.cboLayout.Location = New System.Drawing.Point(352, 66)
        Me.cboLayout.Name = "cboLayout"
        Me.cboLayout.Size = New System.Drawing.Size(215, 21)
        Me.cboLayout.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(352, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Layout"
        '
        'cboMapping
        '
        Me.cboMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMapping.Enabled = False
        Me.cboMapping.FormattingEnabled = True
        Me.cboMapping.Location = New System.Drawing.Point(575, 66)
        Me.cboMapping.Name = "cboMapping"
        Me.cboMapping.Size = New System.Drawing.Size(215, 21)
        Me.cboMapping.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(572, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Mapping"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(673, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Copies"
        '
        'cboPrinter
        '
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.Enabled = False
        Me.cboPrinter.FormattingEnabled = True
        Me.cboPrinter.Location = New System.Drawing.Point(352, 107)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Size = New System.Drawing.Size(215, 21)
        Me.cboPrinter.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(349, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Printer"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(352, 171)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Image Rotation"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(572, 131)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Paper Height"
        '
        'udPaperHeight
        '
        Me.udPaperHeight.DecimalPlaces = 3
        Me.udPaperHeight.Enabled = False
        Me.udPaperHeight.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udPaperHeight.Location = New System.Drawing.Point(575, 147)
        Me.udPaperHeight.Name = "udPaperHeight"
        Me.udPaperHeight.Size = New System.Drawing.Size(105, 20)
        Me.udPaperHeight.TabIndex = 26
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(685, 131)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Paper Width"
        '
        'udPaperWidth
        '
        Me.udPaperWidth.DecimalPlaces = 3
        Me.udPaperWidth.Enabled = False
        Me.udPaperWidth.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udPaperWidth.Location = New System.Drawing.Point(688, 147)
        Me.udPaperWidth.Name = "udPaperWidth"
        Me.udPaperWidth.Size = New System.Drawing.Size(102, 20)
        Me.udPaperWidth.TabIndex = 28
        '
        'cboOrientation
        '
        Me.cboOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrientation.Enabled = False
        Me.cboOrientation.FormattingEnabled = True
        Me.cboOrientation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboOrientation.Location = New System.Drawing.Point(352, 186)
        Me.cboOrientation.Name = "cboOrientation"
        Me.cboOrientation.Size = New System.Drawing.Size(104, 21)
        Me.cboOrientation.TabIndex = 30
        '
        'cboPaper
        '
        Me.cboPaper.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaper.Enabled = False
        Me.cboPaper.FormattingEnabled = True
        Me.cboPaper.Location = New System.Drawing.Point(575, 107)
        Me.cboPaper.Name = "cboPaper"
        Me.cboPaper.Size = New System.Drawing.Size(215, 21)
        Me.cboPaper.TabIndex = 32
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(572, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Paper"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(351, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(82, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Print Link Name"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(352, 26)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(156, 20)
        Me.txtName.TabIndex = 34
        '
        'cboAlignment
        '
        Me.cboAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAlignment.Enabled = False
        Me.cboAlignment.FormattingEnabled = True
        Me.cboAlignment.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboAlignment.Location = New System.Drawing.Point(463, 186)
        Me.cboAlignment.Name = "cboAlignment"
        Me.cboAlignment.Size = New System.Drawing.Size(102, 21)
        Me.cboAlignment.TabIndex = 36
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(462, 171)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Image Alignment"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 67
        Me.Label11.Text = "Print Links"
        '
        'lvPrintLink
        '
        Me.lvPrintLink.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvPrintLink.ContextMenuStrip = Me.mnuPrint
        Me.lvPrintLink.FullRowSelect = True
        Me.lvPrintLink.HideSelection = False
        Me.lvPrintLink.Location = New System.Drawing.Point(12, 25)
        Me.lvPrintLink.Name = "lvPrintLink"
        Me.lvPrintLink.Size = New System.Drawing.Size(330, 192)
        Me.lvPrintLink.TabIndex = 66
        Me.lvPrintLink.UseCompatibleStateImageBehavior = False
        Me.lvPrintLink.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 314
        '
        'mnuPrint
        '
        Me.mnuPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.ASDDFToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(108, 54)
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'ASDDFToolStripMenuItem
        '
        Me.ASDDFToolStripMenuItem.Name = "ASDDFToolStripMenuItem"
        Me.ASDDFToolStripMenuItem.Size = New System.Drawing.Size(104, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(715, 223)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 68
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(12, 223)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(75, 23)
        Me.cmdPreview.TabIndex = 69
        Me.cmdPreview.Text = "Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cboResolution
        '
        Me.cboResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResolution.Enabled = False
        Me.cboResolution.FormattingEnabled = True
        Me.cboResolution.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboResolution.Location = New System.Drawing.Point(514, 25)
        Me.cboResolution.Name = "cboResolution"
        Me.cboResolution.Size = New System.Drawing.Size(156, 21)
        Me.cboResolution.TabIndex = 71
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(514, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.TabIndex = 70
        Me.Label12.Text = "Print Quality"
        '
        'cboMargins
        '
        Me.cboMargins.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMargins.Enabled = False
        Me.cboMargins.FormattingEnabled = True
        Me.cboMargins.Items.AddRange(New Object() {"Hardware", "Software"})
        Me.cboMargins.Location = New System.Drawing.Point(352, 147)
        Me.cboMargins.Name = "cboMargins"
        Me.cboMargins.Size = New System.Drawing.Size(104, 21)
        Me.cboMargins.TabIndex = 73
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(352, 131)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 13)
        Me.Label13.TabIndex = 72
        Me.Label13.Text = "Margins"
        '
        'cboLandscape
        '
        Me.cboLandscape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLandscape.Enabled = False
        Me.cboLandscape.FormattingEnabled = True
        Me.cboLandscape.Items.AddRange(New Object() {"True", "False"})
        Me.cboLandscape.Location = New System.Drawing.Point(463, 147)
        Me.cboLandscape.Name = "cboLandscape"
        Me.cboLandscape.Size = New System.Drawing.Size(104, 21)
        Me.cboLandscape.TabIndex = 75
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(462, 131)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 74
        Me.Label14.Text = "Landscape"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(685, 171)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 79
        Me.Label15.Text = "Vertical Position"
        '
        'udAbsoluteYPos
        '
        Me.udAbsoluteYPos.DecimalPlaces = 3
        Me.udAbsoluteYPos.Enabled = False
        Me.udAbsoluteYPos.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udAbsoluteYPos.Location = New System.Drawing.Point(688, 187)
        Me.udAbsoluteYPos.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.udAbsoluteYPos.Minimum = New Decimal(New Integer() {300, 0, 0, -2147483648})
        Me.udAbsoluteYPos.Name = "udAbsoluteYPos"
        Me.udAbsoluteYPos.Size = New System.Drawing.Size(102, 20)
        Me.udAbsoluteYPos.TabIndex = 78
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(572, 171)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(94, 13)
        Me.Label16.TabIndex = 77
        Me.Label16.Text = "Horizontal Position"
        '
        'udAbsoluteXPos
        '
        Me.udAbsoluteXPos.DecimalPlaces = 3
        Me.udAbsoluteXPos.Enabled = False
        Me.udAbsoluteXPos.Increment = New Decimal(New Integer() {125, 0, 0, 196608})
        Me.udAbsoluteXPos.Location = New System.Drawing.Point(575, 187)
        Me.udAbsoluteXPos.Maximum = New Decimal(New Integer() {36, 0, 0, 0})
        Me.udAbsoluteXPos.Minimum = New Decimal(New Integer() {300, 0, 0, -2147483648})
        Me.udAbsoluteXPos.Name = "udAbsoluteXPos"
        Me.udAbsoluteXPos.Size = New System.Drawing.Size(105, 20)
        Me.udAbsoluteXPos.TabIndex = 76
        '
        'cboColor
        '
        Me.cboColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColor.Enabled = False
        Me.cboColor.FormattingEnabled = True
        Me.cboColor.Items.AddRange(New Object() {"Color", "Black & White"})
        Me.cboColor.Location = New System.Drawing.Point(352, 225)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.Size = New System.Drawing.Size(104, 21)
        Me.cboColor.TabIndex = 81
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(352, 210)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 80
        Me.Label17.Text = "Color Setting"
        '
        'chkScaleHorizontal
        '
        Me.chkScaleHorizontal.AutoSize = True
        Me.chkScaleHorizontal.Location = New System.Drawing.Point(465, 213)
        Me.chkScaleHorizontal.Name = "chkScaleHorizontal"
        Me.chkScaleHorizontal.Size = New System.Drawing.Size(103, 17)
        Me.chkScaleHorizontal.TabIndex = 82
        Me.chkScaleHorizontal.Text = "Scale Horizontal"
        Me.chkScaleHorizontal.UseVisualStyleBackColor = True
        '
        'chkScaleVertical
        '
        Me.chkScaleVertical.AutoSize = True
        Me.chkScaleVertical.Location = New System.Drawing.Point(465, 230)
        Me.chkScaleVertical.Name = "chkScaleVertical"
        Me.chkScaleVertical.Size = New System.Drawing.Size(91, 17)
        Me.chkScaleVertical.TabIndex = 83
        Me.chkScaleVertical.Text = "Scale Vertical"
        Me.chkScaleVertical.UseVisualStyleBackColor = True
        '
        'AdministrationPrintLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 296)
        Me.Controls.Add(Me.chkScaleVertical)
        Me.Controls.Add(Me.chkScaleHorizontal)
        Me.Controls.Add(Me.cboColor)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.udAbsoluteYPos)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.udAbsoluteXPos)
        Me.Controls.Add(Me.cboLandscape)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.cboMargins)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cboResolution)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lvPrintLink)
        Me.Controls.Add(Me.cboAlignment)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cboPaper)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboOrientation)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.udPaperWidth)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.udPaperHeight)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboPrinter)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboMapping)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboLayout)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.udCopies)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationPrintLink"
        Me.Text = "Print Link Detail"
        CType(Me.udCopies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udPaperHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udPaperWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPrint.ResumeLayout(False)
        CType(Me.udAbsoluteYPos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udAbsoluteXPos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents udCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboLayout As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents udPaperHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents udPaperWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents cboPaper As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lvPrintLink As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cboResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboMargins As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboLandscape As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents udAbsoluteYPos As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents udAbsoluteXPos As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents mnuPrint As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ASDDFToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkScaleHorizontal As System.Windows.Forms.CheckBox
    Friend WithEvents chkScaleVertical As System.Windows.Forms.CheckBox
End Class
