<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlGraphSeriesDesigner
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
        Me.PointShapeCombo = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LineSizeUD = New System.Windows.Forms.NumericUpDown()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PointSizeUD = New System.Windows.Forms.NumericUpDown()
        Me.ConnectPointsCB = New System.Windows.Forms.CheckBox()
        Me.LabelScaleCB = New System.Windows.Forms.CheckBox()
        Me.GraphLabelColorButton = New System.Windows.Forms.Button()
        Me.GraphLabelColorPanel = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GraphFontButton = New System.Windows.Forms.Button()
        Me.GraphFontLabel = New System.Windows.Forms.Label()
        Me.SeriesNameTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LastXText = New System.Windows.Forms.NumericUpDown()
        Me.LastXBox = New System.Windows.Forms.CheckBox()
        Me.XScalePostionCombo = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.DisableXScaleLabelCB = New System.Windows.Forms.CheckBox()
        Me.XLabelOrientationCB = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.XLabelPositionCB = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.XScaleMinUD = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.XScaleMaxUD = New System.Windows.Forms.NumericUpDown()
        Me.XAutoScaleCB = New System.Windows.Forms.CheckBox()
        Me.XTagTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.XLabelTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LastYText = New System.Windows.Forms.NumericUpDown()
        Me.LastYBox = New System.Windows.Forms.CheckBox()
        Me.YScalePositionCombo = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DisableYScaleLabelCB = New System.Windows.Forms.CheckBox()
        Me.YLogCB = New System.Windows.Forms.CheckBox()
        Me.YLabelOrientationCB = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.YLabelPositionCB = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.YScaleMinUD = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.YScaleMaxUD = New System.Windows.Forms.NumericUpDown()
        Me.AutoScaleYCB = New System.Windows.Forms.CheckBox()
        Me.YTagTB = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.YLabelTB = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.RemoveFormulaButton = New System.Windows.Forms.Button()
        Me.AddFormulaButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.FormulaLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColorDialog1 = New MeldeNor.HMI.ColorSelector()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.Panel1.SuspendLayout()
        CType(Me.LineSizeUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PointSizeUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.LastXText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XScaleMinUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XScaleMaxUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.LastYText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YScaleMinUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YScaleMaxUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PointShapeCombo)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.LineSizeUD)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.PointSizeUD)
        Me.Panel1.Controls.Add(Me.ConnectPointsCB)
        Me.Panel1.Controls.Add(Me.LabelScaleCB)
        Me.Panel1.Controls.Add(Me.GraphLabelColorButton)
        Me.Panel1.Controls.Add(Me.GraphLabelColorPanel)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.GraphFontButton)
        Me.Panel1.Controls.Add(Me.GraphFontLabel)
        Me.Panel1.Controls.Add(Me.SeriesNameTB)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 54)
        Me.Panel1.TabIndex = 0
        '
        'PointShapeCombo
        '
        Me.PointShapeCombo.FormattingEnabled = True
        Me.PointShapeCombo.Location = New System.Drawing.Point(580, 20)
        Me.PointShapeCombo.Name = "PointShapeCombo"
        Me.PointShapeCombo.Size = New System.Drawing.Size(86, 21)
        Me.PointShapeCombo.TabIndex = 35
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(577, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 13)
        Me.Label19.TabIndex = 34
        Me.Label19.Text = "Point Shape:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(481, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 13)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Line Size:"
        '
        'LineSizeUD
        '
        Me.LineSizeUD.Location = New System.Drawing.Point(484, 21)
        Me.LineSizeUD.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.LineSizeUD.Name = "LineSizeUD"
        Me.LineSizeUD.Size = New System.Drawing.Size(90, 20)
        Me.LineSizeUD.TabIndex = 32
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(385, 4)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(57, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Point Size:"
        '
        'PointSizeUD
        '
        Me.PointSizeUD.Location = New System.Drawing.Point(388, 21)
        Me.PointSizeUD.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.PointSizeUD.Name = "PointSizeUD"
        Me.PointSizeUD.Size = New System.Drawing.Size(90, 20)
        Me.PointSizeUD.TabIndex = 30
        '
        'ConnectPointsCB
        '
        Me.ConnectPointsCB.AutoSize = True
        Me.ConnectPointsCB.Location = New System.Drawing.Point(673, 24)
        Me.ConnectPointsCB.Name = "ConnectPointsCB"
        Me.ConnectPointsCB.Size = New System.Drawing.Size(98, 17)
        Me.ConnectPointsCB.TabIndex = 29
        Me.ConnectPointsCB.Text = "Connect Points"
        Me.ConnectPointsCB.UseVisualStyleBackColor = True
        '
        'LabelScaleCB
        '
        Me.LabelScaleCB.AutoSize = True
        Me.LabelScaleCB.Location = New System.Drawing.Point(673, 4)
        Me.LabelScaleCB.Name = "LabelScaleCB"
        Me.LabelScaleCB.Size = New System.Drawing.Size(82, 17)
        Me.LabelScaleCB.TabIndex = 28
        Me.LabelScaleCB.Text = "Label Scale"
        Me.LabelScaleCB.UseVisualStyleBackColor = True
        '
        'GraphLabelColorButton
        '
        Me.GraphLabelColorButton.Location = New System.Drawing.Point(305, 22)
        Me.GraphLabelColorButton.Name = "GraphLabelColorButton"
        Me.GraphLabelColorButton.Size = New System.Drawing.Size(75, 23)
        Me.GraphLabelColorButton.TabIndex = 27
        Me.GraphLabelColorButton.Text = "Edit"
        Me.GraphLabelColorButton.UseVisualStyleBackColor = True
        '
        'GraphLabelColorPanel
        '
        Me.GraphLabelColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GraphLabelColorPanel.Location = New System.Drawing.Point(275, 21)
        Me.GraphLabelColorPanel.Name = "GraphLabelColorPanel"
        Me.GraphLabelColorPanel.Size = New System.Drawing.Size(24, 24)
        Me.GraphLabelColorPanel.TabIndex = 26
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(272, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 13)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Series Color:"
        '
        'GraphFontButton
        '
        Me.GraphFontButton.Location = New System.Drawing.Point(191, 21)
        Me.GraphFontButton.Name = "GraphFontButton"
        Me.GraphFontButton.Size = New System.Drawing.Size(75, 23)
        Me.GraphFontButton.TabIndex = 24
        Me.GraphFontButton.Text = "Edit"
        Me.GraphFontButton.UseVisualStyleBackColor = True
        '
        'GraphFontLabel
        '
        Me.GraphFontLabel.AutoSize = True
        Me.GraphFontLabel.Location = New System.Drawing.Point(188, 4)
        Me.GraphFontLabel.Name = "GraphFontLabel"
        Me.GraphFontLabel.Size = New System.Drawing.Size(60, 13)
        Me.GraphFontLabel.TabIndex = 23
        Me.GraphFontLabel.Text = "Label Font:"
        '
        'SeriesNameTB
        '
        Me.SeriesNameTB.Location = New System.Drawing.Point(4, 21)
        Me.SeriesNameTB.Name = "SeriesNameTB"
        Me.SeriesNameTB.Size = New System.Drawing.Size(178, 20)
        Me.SeriesNameTB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Series Name:"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.LastXText)
        Me.Panel2.Controls.Add(Me.LastXBox)
        Me.Panel2.Controls.Add(Me.XScalePostionCombo)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Controls.Add(Me.DisableXScaleLabelCB)
        Me.Panel2.Controls.Add(Me.XLabelOrientationCB)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.XLabelPositionCB)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.XScaleMinUD)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.XScaleMaxUD)
        Me.Panel2.Controls.Add(Me.XAutoScaleCB)
        Me.Panel2.Controls.Add(Me.XTagTB)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.XLabelTB)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(12, 72)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(189, 329)
        Me.Panel2.TabIndex = 1
        '
        'LastXText
        '
        Me.LastXText.Enabled = False
        Me.LastXText.Location = New System.Drawing.Point(7, 117)
        Me.LastXText.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.LastXText.Name = "LastXText"
        Me.LastXText.Size = New System.Drawing.Size(175, 20)
        Me.LastXText.TabIndex = 21
        '
        'LastXBox
        '
        Me.LastXBox.AutoSize = True
        Me.LastXBox.BackColor = System.Drawing.SystemColors.Control
        Me.LastXBox.Location = New System.Drawing.Point(8, 94)
        Me.LastXBox.Name = "LastXBox"
        Me.LastXBox.Size = New System.Drawing.Size(122, 17)
        Me.LastXBox.TabIndex = 20
        Me.LastXBox.Text = "Show Last 'X' Points"
        Me.LastXBox.UseVisualStyleBackColor = False
        '
        'XScalePostionCombo
        '
        Me.XScalePostionCombo.FormattingEnabled = True
        Me.XScalePostionCombo.Location = New System.Drawing.Point(96, 295)
        Me.XScalePostionCombo.Name = "XScalePostionCombo"
        Me.XScalePostionCombo.Size = New System.Drawing.Size(86, 21)
        Me.XScalePostionCombo.TabIndex = 15
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(4, 298)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(87, 13)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "X Scale Position:"
        '
        'DisableXScaleLabelCB
        '
        Me.DisableXScaleLabelCB.AutoSize = True
        Me.DisableXScaleLabelCB.Location = New System.Drawing.Point(4, 278)
        Me.DisableXScaleLabelCB.Name = "DisableXScaleLabelCB"
        Me.DisableXScaleLabelCB.Size = New System.Drawing.Size(125, 17)
        Me.DisableXScaleLabelCB.TabIndex = 13
        Me.DisableXScaleLabelCB.Text = "Disable X Scale Text"
        Me.DisableXScaleLabelCB.UseVisualStyleBackColor = True
        '
        'XLabelOrientationCB
        '
        Me.XLabelOrientationCB.FormattingEnabled = True
        Me.XLabelOrientationCB.Location = New System.Drawing.Point(110, 250)
        Me.XLabelOrientationCB.Name = "XLabelOrientationCB"
        Me.XLabelOrientationCB.Size = New System.Drawing.Size(72, 21)
        Me.XLabelOrientationCB.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(4, 253)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "X Label Orientation:"
        '
        'XLabelPositionCB
        '
        Me.XLabelPositionCB.FormattingEnabled = True
        Me.XLabelPositionCB.Location = New System.Drawing.Point(96, 223)
        Me.XLabelPositionCB.Name = "XLabelPositionCB"
        Me.XLabelPositionCB.Size = New System.Drawing.Size(86, 21)
        Me.XLabelPositionCB.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 226)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "X Label Position:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 198)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "X Scale Min:"
        '
        'XScaleMinUD
        '
        Me.XScaleMinUD.Location = New System.Drawing.Point(80, 196)
        Me.XScaleMinUD.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.XScaleMinUD.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.XScaleMinUD.Name = "XScaleMinUD"
        Me.XScaleMinUD.Size = New System.Drawing.Size(102, 20)
        Me.XScaleMinUD.TabIndex = 7
        Me.XScaleMinUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 172)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "X Scale Max:"
        '
        'XScaleMaxUD
        '
        Me.XScaleMaxUD.Location = New System.Drawing.Point(80, 170)
        Me.XScaleMaxUD.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.XScaleMaxUD.Minimum = New Decimal(New Integer() {-727379969, 232, 0, -2147483648})
        Me.XScaleMaxUD.Name = "XScaleMaxUD"
        Me.XScaleMaxUD.Size = New System.Drawing.Size(102, 20)
        Me.XScaleMaxUD.TabIndex = 5
        '
        'XAutoScaleCB
        '
        Me.XAutoScaleCB.AutoSize = True
        Me.XAutoScaleCB.Location = New System.Drawing.Point(7, 152)
        Me.XAutoScaleCB.Name = "XAutoScaleCB"
        Me.XAutoScaleCB.Size = New System.Drawing.Size(88, 17)
        Me.XAutoScaleCB.TabIndex = 4
        Me.XAutoScaleCB.Text = "Auto Scale X"
        Me.XAutoScaleCB.UseVisualStyleBackColor = True
        '
        'XTagTB
        '
        Me.XTagTB.Location = New System.Drawing.Point(4, 65)
        Me.XTagTB.Name = "XTagTB"
        Me.XTagTB.Size = New System.Drawing.Size(178, 20)
        Me.XTagTB.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "X Tag:"
        '
        'XLabelTB
        '
        Me.XLabelTB.Location = New System.Drawing.Point(4, 21)
        Me.XLabelTB.Name = "XLabelTB"
        Me.XLabelTB.Size = New System.Drawing.Size(178, 20)
        Me.XLabelTB.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "X Label Text:"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.LastYText)
        Me.Panel3.Controls.Add(Me.LastYBox)
        Me.Panel3.Controls.Add(Me.YScalePositionCombo)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.DisableYScaleLabelCB)
        Me.Panel3.Controls.Add(Me.YLogCB)
        Me.Panel3.Controls.Add(Me.YLabelOrientationCB)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.YLabelPositionCB)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.YScaleMinUD)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.YScaleMaxUD)
        Me.Panel3.Controls.Add(Me.AutoScaleYCB)
        Me.Panel3.Controls.Add(Me.YTagTB)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.YLabelTB)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Location = New System.Drawing.Point(207, 72)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(189, 329)
        Me.Panel3.TabIndex = 2
        '
        'LastYText
        '
        Me.LastYText.Enabled = False
        Me.LastYText.Location = New System.Drawing.Point(6, 117)
        Me.LastYText.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.LastYText.Name = "LastYText"
        Me.LastYText.Size = New System.Drawing.Size(173, 20)
        Me.LastYText.TabIndex = 19
        '
        'LastYBox
        '
        Me.LastYBox.AutoSize = True
        Me.LastYBox.BackColor = System.Drawing.SystemColors.Control
        Me.LastYBox.Location = New System.Drawing.Point(7, 94)
        Me.LastYBox.Name = "LastYBox"
        Me.LastYBox.Size = New System.Drawing.Size(122, 17)
        Me.LastYBox.TabIndex = 18
        Me.LastYBox.Text = "Show Last 'X' Points"
        Me.LastYBox.UseVisualStyleBackColor = False
        '
        'YScalePositionCombo
        '
        Me.YScalePositionCombo.FormattingEnabled = True
        Me.YScalePositionCombo.Location = New System.Drawing.Point(93, 296)
        Me.YScalePositionCombo.Name = "YScalePositionCombo"
        Me.YScalePositionCombo.Size = New System.Drawing.Size(86, 21)
        Me.YScalePositionCombo.TabIndex = 17
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(1, 299)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(87, 13)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "Y Scale Position:"
        '
        'DisableYScaleLabelCB
        '
        Me.DisableYScaleLabelCB.AutoSize = True
        Me.DisableYScaleLabelCB.Location = New System.Drawing.Point(7, 279)
        Me.DisableYScaleLabelCB.Name = "DisableYScaleLabelCB"
        Me.DisableYScaleLabelCB.Size = New System.Drawing.Size(125, 17)
        Me.DisableYScaleLabelCB.TabIndex = 14
        Me.DisableYScaleLabelCB.Text = "Disable Y Scale Text"
        Me.DisableYScaleLabelCB.UseVisualStyleBackColor = True
        '
        'YLogCB
        '
        Me.YLogCB.AutoSize = True
        Me.YLogCB.BackColor = System.Drawing.SystemColors.Control
        Me.YLogCB.Location = New System.Drawing.Point(94, 153)
        Me.YLogCB.Name = "YLogCB"
        Me.YLogCB.Size = New System.Drawing.Size(91, 17)
        Me.YLogCB.TabIndex = 13
        Me.YLogCB.Text = "Is Logarithmic"
        Me.YLogCB.UseVisualStyleBackColor = False
        '
        'YLabelOrientationCB
        '
        Me.YLabelOrientationCB.FormattingEnabled = True
        Me.YLabelOrientationCB.Location = New System.Drawing.Point(110, 251)
        Me.YLabelOrientationCB.Name = "YLabelOrientationCB"
        Me.YLabelOrientationCB.Size = New System.Drawing.Size(72, 21)
        Me.YLabelOrientationCB.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(4, 254)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Y Label Orientation:"
        '
        'YLabelPositionCB
        '
        Me.YLabelPositionCB.FormattingEnabled = True
        Me.YLabelPositionCB.Location = New System.Drawing.Point(96, 224)
        Me.YLabelPositionCB.Name = "YLabelPositionCB"
        Me.YLabelPositionCB.Size = New System.Drawing.Size(86, 21)
        Me.YLabelPositionCB.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 227)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Y Label Position:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 199)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 13)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Y Scale Min:"
        '
        'YScaleMinUD
        '
        Me.YScaleMinUD.Location = New System.Drawing.Point(80, 197)
        Me.YScaleMinUD.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.YScaleMinUD.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.YScaleMinUD.Name = "YScaleMinUD"
        Me.YScaleMinUD.Size = New System.Drawing.Size(102, 20)
        Me.YScaleMinUD.TabIndex = 7
        Me.YScaleMinUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 173)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Y Scale Max:"
        '
        'YScaleMaxUD
        '
        Me.YScaleMaxUD.Location = New System.Drawing.Point(80, 171)
        Me.YScaleMaxUD.Maximum = New Decimal(New Integer() {1215752191, 23, 0, 0})
        Me.YScaleMaxUD.Minimum = New Decimal(New Integer() {1215752191, 23, 0, -2147483648})
        Me.YScaleMaxUD.Name = "YScaleMaxUD"
        Me.YScaleMaxUD.Size = New System.Drawing.Size(102, 20)
        Me.YScaleMaxUD.TabIndex = 5
        '
        'AutoScaleYCB
        '
        Me.AutoScaleYCB.AutoSize = True
        Me.AutoScaleYCB.Location = New System.Drawing.Point(7, 153)
        Me.AutoScaleYCB.Name = "AutoScaleYCB"
        Me.AutoScaleYCB.Size = New System.Drawing.Size(88, 17)
        Me.AutoScaleYCB.TabIndex = 4
        Me.AutoScaleYCB.Text = "Auto Scale Y"
        Me.AutoScaleYCB.UseVisualStyleBackColor = True
        '
        'YTagTB
        '
        Me.YTagTB.Location = New System.Drawing.Point(4, 65)
        Me.YTagTB.Name = "YTagTB"
        Me.YTagTB.Size = New System.Drawing.Size(178, 20)
        Me.YTagTB.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 49)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(39, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Y Tag:"
        '
        'YLabelTB
        '
        Me.YLabelTB.Location = New System.Drawing.Point(4, 21)
        Me.YLabelTB.Name = "YLabelTB"
        Me.YLabelTB.Size = New System.Drawing.Size(178, 20)
        Me.YLabelTB.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Y Label Text:"
        '
        'RemoveFormulaButton
        '
        Me.RemoveFormulaButton.Location = New System.Drawing.Point(498, 331)
        Me.RemoveFormulaButton.Name = "RemoveFormulaButton"
        Me.RemoveFormulaButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveFormulaButton.TabIndex = 20
        Me.RemoveFormulaButton.Text = "Del Formula"
        Me.RemoveFormulaButton.UseVisualStyleBackColor = True
        '
        'AddFormulaButton
        '
        Me.AddFormulaButton.Location = New System.Drawing.Point(417, 331)
        Me.AddFormulaButton.Name = "AddFormulaButton"
        Me.AddFormulaButton.Size = New System.Drawing.Size(75, 23)
        Me.AddFormulaButton.TabIndex = 19
        Me.AddFormulaButton.Text = "Add Formula"
        Me.AddFormulaButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(636, 381)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 18
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(717, 381)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'FormulaLV
        '
        Me.FormulaLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.FormulaLV.HideSelection = False
        Me.FormulaLV.Location = New System.Drawing.Point(402, 72)
        Me.FormulaLV.Name = "FormulaLV"
        Me.FormulaLV.Size = New System.Drawing.Size(390, 251)
        Me.FormulaLV.TabIndex = 21
        Me.FormulaLV.UseCompatibleStateImageBehavior = False
        Me.FormulaLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Formula"
        Me.ColumnHeader1.Width = 268
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Color"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Line Size"
        Me.ColumnHeader3.Width = 57
        '
        'ControlGraphSeriesDesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(804, 413)
        Me.Controls.Add(Me.FormulaLV)
        Me.Controls.Add(Me.RemoveFormulaButton)
        Me.Controls.Add(Me.AddFormulaButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ControlGraphSeriesDesigner"
        Me.Text = "ControlGraphSeriesDesigner"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.LineSizeUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PointSizeUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.LastXText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XScaleMinUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XScaleMaxUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.LastYText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YScaleMinUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YScaleMaxUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SeriesNameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents XLabelOrientationCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents XLabelPositionCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents XScaleMinUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents XScaleMaxUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents XAutoScaleCB As System.Windows.Forms.CheckBox
    Friend WithEvents XTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents XLabelTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents YLabelOrientationCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents YLabelPositionCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents YScaleMinUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents YScaleMaxUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents AutoScaleYCB As System.Windows.Forms.CheckBox
    Friend WithEvents YTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents YLabelTB As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LabelScaleCB As System.Windows.Forms.CheckBox
    Friend WithEvents GraphLabelColorButton As System.Windows.Forms.Button
    Friend WithEvents GraphLabelColorPanel As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GraphFontButton As System.Windows.Forms.Button
    Friend WithEvents GraphFontLabel As System.Windows.Forms.Label
    Friend WithEvents ConnectPointsCB As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveFormulaButton As System.Windows.Forms.Button
    Friend WithEvents AddFormulaButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents FormulaLV As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents YLogCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PointSizeUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LineSizeUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents ColorDialog1 As MeldeNor.HMI.ColorSelector
    Friend WithEvents XScalePostionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents DisableXScaleLabelCB As System.Windows.Forms.CheckBox
    Friend WithEvents YScalePositionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents DisableYScaleLabelCB As System.Windows.Forms.CheckBox
    Friend WithEvents PointShapeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LastXBox As System.Windows.Forms.CheckBox
    Friend WithEvents LastYBox As System.Windows.Forms.CheckBox
    Friend WithEvents LastXText As System.Windows.Forms.NumericUpDown
    Friend WithEvents LastYText As System.Windows.Forms.NumericUpDown
End Class
