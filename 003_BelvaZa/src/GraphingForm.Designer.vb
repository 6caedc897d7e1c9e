<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphingForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtRegularGraphTitle = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtRegularXAxisTitle = New System.Windows.Forms.TextBox()
        Me.cboRegularSort = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmdShowGraph = New System.Windows.Forms.Button()
        Me.lstYAxisFields = New System.Windows.Forms.ListBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboXAxisField = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cboParetoField = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtParetoTitle = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtParetoYAxisPercentage = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmdShowPareto = New System.Windows.Forms.Button()
        Me.txtParetoYAxisOccurence = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtParetoXAxis = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboSelection = New System.Windows.Forms.ComboBox()
        Me.txtYAxisLabel = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtXAxisLabel = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdShowXBarR = New System.Windows.Forms.Button()
        Me.cboGroupTime = New System.Windows.Forms.ComboBox()
        Me.lblGroupTime = New System.Windows.Forms.Label()
        Me.udGroupSize = New System.Windows.Forms.NumericUpDown()
        Me.cboValueField = New System.Windows.Forms.ComboBox()
        Me.cboGroupField = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtHistogramMin = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txtHistogramMax = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtHistogramIntervalSize = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtHistogramRange = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.udHistogramDecimalPlaces = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtHistogramYAxisLabel = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtHistogramXAxisLabel = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cmdShowHistogram = New System.Windows.Forms.Button()
        Me.udHistogramIntervals = New System.Windows.Forms.NumericUpDown()
        Me.cboHistogramValueField = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.udGroupSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.udHistogramDecimalPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udHistogramIntervals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(634, 456)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.txtRegularGraphTitle)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.txtRegularXAxisTitle)
        Me.TabPage1.Controls.Add(Me.cboRegularSort)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.cmdShowGraph)
        Me.TabPage1.Controls.Add(Me.lstYAxisFields)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.cboXAxisField)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(626, 430)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Regular"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(304, 214)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(59, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Graph Title"
        '
        'txtRegularGraphTitle
        '
        Me.txtRegularGraphTitle.Location = New System.Drawing.Point(304, 230)
        Me.txtRegularGraphTitle.Name = "txtRegularGraphTitle"
        Me.txtRegularGraphTitle.Size = New System.Drawing.Size(196, 20)
        Me.txtRegularGraphTitle.TabIndex = 45
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(304, 175)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 13)
        Me.Label16.TabIndex = 44
        Me.Label16.Text = "X Axis Legend"
        '
        'txtRegularXAxisTitle
        '
        Me.txtRegularXAxisTitle.Location = New System.Drawing.Point(304, 191)
        Me.txtRegularXAxisTitle.Name = "txtRegularXAxisTitle"
        Me.txtRegularXAxisTitle.Size = New System.Drawing.Size(196, 20)
        Me.txtRegularXAxisTitle.TabIndex = 43
        '
        'cboRegularSort
        '
        Me.cboRegularSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegularSort.FormattingEnabled = True
        Me.cboRegularSort.Items.AddRange(New Object() {"Ascending", "Descending"})
        Me.cboRegularSort.Location = New System.Drawing.Point(304, 151)
        Me.cboRegularSort.Name = "cboRegularSort"
        Me.cboRegularSort.Size = New System.Drawing.Size(121, 21)
        Me.cboRegularSort.TabIndex = 42
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(304, 134)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(87, 13)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "X Axis Sort Index"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(100, 66)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(445, 23)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "Regular Graph Parameters"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdShowGraph
        '
        Me.cmdShowGraph.Location = New System.Drawing.Point(304, 261)
        Me.cmdShowGraph.Name = "cmdShowGraph"
        Me.cmdShowGraph.Size = New System.Drawing.Size(113, 23)
        Me.cmdShowGraph.TabIndex = 39
        Me.cmdShowGraph.Text = "Show Graph"
        Me.cmdShowGraph.UseVisualStyleBackColor = True
        '
        'lstYAxisFields
        '
        Me.lstYAxisFields.FormattingEnabled = True
        Me.lstYAxisFields.Location = New System.Drawing.Point(104, 111)
        Me.lstYAxisFields.Name = "lstYAxisFields"
        Me.lstYAxisFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstYAxisFields.Size = New System.Drawing.Size(194, 173)
        Me.lstYAxisFields.TabIndex = 38
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(101, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 13)
        Me.Label13.TabIndex = 37
        Me.Label13.Text = "Y Axis Fields"
        '
        'cboXAxisField
        '
        Me.cboXAxisField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXAxisField.FormattingEnabled = True
        Me.cboXAxisField.Location = New System.Drawing.Point(304, 110)
        Me.cboXAxisField.Name = "cboXAxisField"
        Me.cboXAxisField.Size = New System.Drawing.Size(196, 21)
        Me.cboXAxisField.TabIndex = 36
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(304, 94)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 13)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "X Axis Field"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cboParetoField)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.txtParetoTitle)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.txtParetoYAxisPercentage)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label20)
        Me.TabPage2.Controls.Add(Me.cmdShowPareto)
        Me.TabPage2.Controls.Add(Me.txtParetoYAxisOccurence)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.txtParetoXAxis)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(626, 430)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pareto"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cboParetoField
        '
        Me.cboParetoField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParetoField.FormattingEnabled = True
        Me.cboParetoField.Location = New System.Drawing.Point(317, 162)
        Me.cboParetoField.Name = "cboParetoField"
        Me.cboParetoField.Size = New System.Drawing.Size(236, 21)
        Me.cboParetoField.TabIndex = 45
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(312, 146)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Pareto Field"
        '
        'txtParetoTitle
        '
        Me.txtParetoTitle.Location = New System.Drawing.Point(315, 123)
        Me.txtParetoTitle.Name = "txtParetoTitle"
        Me.txtParetoTitle.Size = New System.Drawing.Size(238, 20)
        Me.txtParetoTitle.TabIndex = 43
        Me.txtParetoTitle.Text = "Pareto Chart"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(312, 107)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(59, 13)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "Graph Title"
        '
        'txtParetoYAxisPercentage
        '
        Me.txtParetoYAxisPercentage.Location = New System.Drawing.Point(73, 201)
        Me.txtParetoYAxisPercentage.Name = "txtParetoYAxisPercentage"
        Me.txtParetoYAxisPercentage.Size = New System.Drawing.Size(238, 20)
        Me.txtParetoYAxisPercentage.TabIndex = 41
        Me.txtParetoYAxisPercentage.Text = "Percentage"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(70, 185)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(126, 13)
        Me.Label21.TabIndex = 40
        Me.Label21.Text = "Y Axis Label, Percentage"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(51, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(445, 23)
        Me.Label20.TabIndex = 39
        Me.Label20.Text = "Pareto Chart Parameters"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdShowPareto
        '
        Me.cmdShowPareto.Location = New System.Drawing.Point(165, 231)
        Me.cmdShowPareto.Name = "cmdShowPareto"
        Me.cmdShowPareto.Size = New System.Drawing.Size(146, 23)
        Me.cmdShowPareto.TabIndex = 38
        Me.cmdShowPareto.Text = "Show Pareto Chart"
        Me.cmdShowPareto.UseVisualStyleBackColor = True
        '
        'txtParetoYAxisOccurence
        '
        Me.txtParetoYAxisOccurence.Location = New System.Drawing.Point(73, 162)
        Me.txtParetoYAxisOccurence.Name = "txtParetoYAxisOccurence"
        Me.txtParetoYAxisOccurence.Size = New System.Drawing.Size(238, 20)
        Me.txtParetoYAxisOccurence.TabIndex = 37
        Me.txtParetoYAxisOccurence.Text = "Occurence"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(70, 146)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(124, 13)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "Y Axis Label, Occurence"
        '
        'txtParetoXAxis
        '
        Me.txtParetoXAxis.Location = New System.Drawing.Point(73, 123)
        Me.txtParetoXAxis.Name = "txtParetoXAxis"
        Me.txtParetoXAxis.Size = New System.Drawing.Size(238, 20)
        Me.txtParetoXAxis.TabIndex = 35
        Me.txtParetoXAxis.Text = "Errors"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(70, 107)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 13)
        Me.Label18.TabIndex = 34
        Me.Label18.Text = "X Axis Legend"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.cboSelection)
        Me.TabPage3.Controls.Add(Me.txtYAxisLabel)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.txtXAxisLabel)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.cmdShowXBarR)
        Me.TabPage3.Controls.Add(Me.cboGroupTime)
        Me.TabPage3.Controls.Add(Me.lblGroupTime)
        Me.TabPage3.Controls.Add(Me.udGroupSize)
        Me.TabPage3.Controls.Add(Me.cboValueField)
        Me.TabPage3.Controls.Add(Me.cboGroupField)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(626, 430)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "XBar R"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(172, 85)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(18, 20)
        Me.Button1.TabIndex = 45
        Me.Button1.Text = "?"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(83, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(445, 23)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "X-Bar and R-Bar Parameters"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(250, 130)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = "Member Selection"
        '
        'cboSelection
        '
        Me.cboSelection.FormattingEnabled = True
        Me.cboSelection.Items.AddRange(New Object() {"First", "Last", "Random"})
        Me.cboSelection.Location = New System.Drawing.Point(253, 146)
        Me.cboSelection.Name = "cboSelection"
        Me.cboSelection.Size = New System.Drawing.Size(121, 21)
        Me.cboSelection.TabIndex = 41
        '
        'txtYAxisLabel
        '
        Me.txtYAxisLabel.Location = New System.Drawing.Point(386, 145)
        Me.txtYAxisLabel.Name = "txtYAxisLabel"
        Me.txtYAxisLabel.Size = New System.Drawing.Size(142, 20)
        Me.txtYAxisLabel.TabIndex = 40
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(383, 131)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Y Axis Label"
        '
        'txtXAxisLabel
        '
        Me.txtXAxisLabel.Location = New System.Drawing.Point(386, 106)
        Me.txtXAxisLabel.Name = "txtXAxisLabel"
        Me.txtXAxisLabel.Size = New System.Drawing.Size(142, 20)
        Me.txtXAxisLabel.TabIndex = 38
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(383, 92)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "X Axis Label"
        '
        'cmdShowXBarR
        '
        Me.cmdShowXBarR.Location = New System.Drawing.Point(386, 185)
        Me.cmdShowXBarR.Name = "cmdShowXBarR"
        Me.cmdShowXBarR.Size = New System.Drawing.Size(121, 23)
        Me.cmdShowXBarR.TabIndex = 36
        Me.cmdShowXBarR.Text = "Show Chart"
        Me.cmdShowXBarR.UseVisualStyleBackColor = True
        '
        'cboGroupTime
        '
        Me.cboGroupTime.FormattingEnabled = True
        Me.cboGroupTime.Items.AddRange(New Object() {"Day", "Hour", "Minute"})
        Me.cboGroupTime.Location = New System.Drawing.Point(253, 106)
        Me.cboGroupTime.Name = "cboGroupTime"
        Me.cboGroupTime.Size = New System.Drawing.Size(121, 21)
        Me.cboGroupTime.TabIndex = 35
        Me.cboGroupTime.Visible = False
        '
        'lblGroupTime
        '
        Me.lblGroupTime.AutoSize = True
        Me.lblGroupTime.Location = New System.Drawing.Point(250, 90)
        Me.lblGroupTime.Name = "lblGroupTime"
        Me.lblGroupTime.Size = New System.Drawing.Size(51, 13)
        Me.lblGroupTime.TabIndex = 34
        Me.lblGroupTime.Text = "Group By"
        Me.lblGroupTime.Visible = False
        '
        'udGroupSize
        '
        Me.udGroupSize.Location = New System.Drawing.Point(83, 146)
        Me.udGroupSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.udGroupSize.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.udGroupSize.Name = "udGroupSize"
        Me.udGroupSize.Size = New System.Drawing.Size(154, 20)
        Me.udGroupSize.TabIndex = 33
        Me.udGroupSize.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'cboValueField
        '
        Me.cboValueField.FormattingEnabled = True
        Me.cboValueField.Location = New System.Drawing.Point(83, 185)
        Me.cboValueField.Name = "cboValueField"
        Me.cboValueField.Size = New System.Drawing.Size(155, 21)
        Me.cboValueField.TabIndex = 32
        '
        'cboGroupField
        '
        Me.cboGroupField.FormattingEnabled = True
        Me.cboGroupField.Location = New System.Drawing.Point(83, 106)
        Me.cboGroupField.Name = "cboGroupField"
        Me.cboGroupField.Size = New System.Drawing.Size(155, 21)
        Me.cboGroupField.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(83, 169)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Value Field"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(83, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Sub-Group Size"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(83, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Sub-Group Field"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ComboBox1)
        Me.TabPage4.Controls.Add(Me.Label41)
        Me.TabPage4.Controls.Add(Me.txtHistogramMin)
        Me.TabPage4.Controls.Add(Me.Label39)
        Me.TabPage4.Controls.Add(Me.txtHistogramMax)
        Me.TabPage4.Controls.Add(Me.Label40)
        Me.TabPage4.Controls.Add(Me.txtHistogramIntervalSize)
        Me.TabPage4.Controls.Add(Me.Label36)
        Me.TabPage4.Controls.Add(Me.txtHistogramRange)
        Me.TabPage4.Controls.Add(Me.Label35)
        Me.TabPage4.Controls.Add(Me.udHistogramDecimalPlaces)
        Me.TabPage4.Controls.Add(Me.Label32)
        Me.TabPage4.Controls.Add(Me.Label24)
        Me.TabPage4.Controls.Add(Me.txtHistogramYAxisLabel)
        Me.TabPage4.Controls.Add(Me.Label33)
        Me.TabPage4.Controls.Add(Me.txtHistogramXAxisLabel)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.cmdShowHistogram)
        Me.TabPage4.Controls.Add(Me.udHistogramIntervals)
        Me.TabPage4.Controls.Add(Me.cboHistogramValueField)
        Me.TabPage4.Controls.Add(Me.Label37)
        Me.TabPage4.Controls.Add(Me.Label38)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(626, 430)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Histogram"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(219, 158)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(155, 21)
        Me.ComboBox1.TabIndex = 61
        Me.ComboBox1.Visible = False
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(219, 143)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(137, 13)
        Me.Label41.TabIndex = 60
        Me.Label41.Text = "Interval Choosing Method..."
        Me.Label41.Visible = False
        '
        'txtHistogramMin
        '
        Me.txtHistogramMin.Location = New System.Drawing.Point(60, 195)
        Me.txtHistogramMin.Name = "txtHistogramMin"
        Me.txtHistogramMin.ReadOnly = True
        Me.txtHistogramMin.Size = New System.Drawing.Size(154, 20)
        Me.txtHistogramMin.TabIndex = 59
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(60, 180)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(54, 13)
        Me.Label39.TabIndex = 58
        Me.Label39.Text = "Min Value"
        '
        'txtHistogramMax
        '
        Me.txtHistogramMax.Location = New System.Drawing.Point(219, 195)
        Me.txtHistogramMax.Name = "txtHistogramMax"
        Me.txtHistogramMax.ReadOnly = True
        Me.txtHistogramMax.Size = New System.Drawing.Size(154, 20)
        Me.txtHistogramMax.TabIndex = 57
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(219, 180)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(57, 13)
        Me.Label40.TabIndex = 56
        Me.Label40.Text = "Max Value"
        '
        'txtHistogramIntervalSize
        '
        Me.txtHistogramIntervalSize.Location = New System.Drawing.Point(60, 232)
        Me.txtHistogramIntervalSize.Name = "txtHistogramIntervalSize"
        Me.txtHistogramIntervalSize.Size = New System.Drawing.Size(154, 20)
        Me.txtHistogramIntervalSize.TabIndex = 55
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(60, 217)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(65, 13)
        Me.Label36.TabIndex = 54
        Me.Label36.Text = "Interval Size"
        '
        'txtHistogramRange
        '
        Me.txtHistogramRange.Location = New System.Drawing.Point(219, 232)
        Me.txtHistogramRange.Name = "txtHistogramRange"
        Me.txtHistogramRange.ReadOnly = True
        Me.txtHistogramRange.Size = New System.Drawing.Size(154, 20)
        Me.txtHistogramRange.TabIndex = 53
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(219, 217)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(39, 13)
        Me.Label35.TabIndex = 52
        Me.Label35.Text = "Range"
        '
        'udHistogramDecimalPlaces
        '
        Me.udHistogramDecimalPlaces.Location = New System.Drawing.Point(219, 121)
        Me.udHistogramDecimalPlaces.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.udHistogramDecimalPlaces.Name = "udHistogramDecimalPlaces"
        Me.udHistogramDecimalPlaces.Size = New System.Drawing.Size(154, 20)
        Me.udHistogramDecimalPlaces.TabIndex = 51
        Me.udHistogramDecimalPlaces.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(219, 105)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(80, 13)
        Me.Label32.TabIndex = 50
        Me.Label32.Text = "Decimal Places"
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(60, 79)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(445, 23)
        Me.Label24.TabIndex = 49
        Me.Label24.Text = "Histogram Parameters"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtHistogramYAxisLabel
        '
        Me.txtHistogramYAxisLabel.Location = New System.Drawing.Point(384, 161)
        Me.txtHistogramYAxisLabel.Name = "txtHistogramYAxisLabel"
        Me.txtHistogramYAxisLabel.Size = New System.Drawing.Size(142, 20)
        Me.txtHistogramYAxisLabel.TabIndex = 48
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(381, 146)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(65, 13)
        Me.Label33.TabIndex = 47
        Me.Label33.Text = "Y Axis Label"
        '
        'txtHistogramXAxisLabel
        '
        Me.txtHistogramXAxisLabel.Location = New System.Drawing.Point(383, 121)
        Me.txtHistogramXAxisLabel.Name = "txtHistogramXAxisLabel"
        Me.txtHistogramXAxisLabel.Size = New System.Drawing.Size(142, 20)
        Me.txtHistogramXAxisLabel.TabIndex = 46
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(381, 107)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(65, 13)
        Me.Label34.TabIndex = 45
        Me.Label34.Text = "X Axis Label"
        '
        'cmdShowHistogram
        '
        Me.cmdShowHistogram.Location = New System.Drawing.Point(384, 200)
        Me.cmdShowHistogram.Name = "cmdShowHistogram"
        Me.cmdShowHistogram.Size = New System.Drawing.Size(121, 23)
        Me.cmdShowHistogram.TabIndex = 44
        Me.cmdShowHistogram.Text = "Show Histogram"
        Me.cmdShowHistogram.UseVisualStyleBackColor = True
        '
        'udHistogramIntervals
        '
        Me.udHistogramIntervals.Location = New System.Drawing.Point(60, 158)
        Me.udHistogramIntervals.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.udHistogramIntervals.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.udHistogramIntervals.Name = "udHistogramIntervals"
        Me.udHistogramIntervals.ReadOnly = True
        Me.udHistogramIntervals.Size = New System.Drawing.Size(154, 20)
        Me.udHistogramIntervals.TabIndex = 43
        Me.udHistogramIntervals.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'cboHistogramValueField
        '
        Me.cboHistogramValueField.FormattingEnabled = True
        Me.cboHistogramValueField.Location = New System.Drawing.Point(60, 120)
        Me.cboHistogramValueField.Name = "cboHistogramValueField"
        Me.cboHistogramValueField.Size = New System.Drawing.Size(155, 21)
        Me.cboHistogramValueField.TabIndex = 42
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(60, 143)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(47, 13)
        Me.Label37.TabIndex = 41
        Me.Label37.Text = "Intervals"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(60, 105)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(59, 13)
        Me.Label38.TabIndex = 40
        Me.Label38.Text = "Value Field"
        '
        'GraphingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 478)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "GraphingForm"
        Me.Text = "GraphingForm"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.udGroupSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.udHistogramDecimalPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udHistogramIntervals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtRegularGraphTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtRegularXAxisTitle As System.Windows.Forms.TextBox
    Friend WithEvents cboRegularSort As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmdShowGraph As System.Windows.Forms.Button
    Friend WithEvents lstYAxisFields As System.Windows.Forms.ListBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboXAxisField As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtParetoTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtParetoYAxisPercentage As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmdShowPareto As System.Windows.Forms.Button
    Friend WithEvents txtParetoYAxisOccurence As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtParetoXAxis As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboSelection As System.Windows.Forms.ComboBox
    Friend WithEvents txtYAxisLabel As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtXAxisLabel As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdShowXBarR As System.Windows.Forms.Button
    Friend WithEvents cboGroupTime As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupTime As System.Windows.Forms.Label
    Friend WithEvents udGroupSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboValueField As System.Windows.Forms.ComboBox
    Friend WithEvents cboGroupField As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramMin As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramMax As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramIntervalSize As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramRange As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents udHistogramDecimalPlaces As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramYAxisLabel As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtHistogramXAxisLabel As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents cmdShowHistogram As System.Windows.Forms.Button
    Friend WithEvents udHistogramIntervals As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboHistogramValueField As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents cboParetoField As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
