<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorGraphControlDesigner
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
        Me.GraphNameLabel = New System.Windows.Forms.Label()
        Me.SeriesLV = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.AddSeriesButton = New System.Windows.Forms.Button()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New MeldeNor.HMI.ColorSelector()
        Me.RemoveSeriesButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ClearValueTB = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ClearTagTB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TriggerValueTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TriggerTagTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GraphLabelColorButton = New System.Windows.Forms.Button()
        Me.GraphLabelColorPanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GraphFontButton = New System.Windows.Forms.Button()
        Me.GraphFontLabel = New System.Windows.Forms.Label()
        Me.GraphLabelTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ScalePrecisionUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ScaleFontButton = New System.Windows.Forms.Button()
        Me.ScaleFontLabel = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.GridColorButton = New System.Windows.Forms.Button()
        Me.GridColorPanel = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GridMarkYUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GridMarkXUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GraphBackgroundColorButton = New System.Windows.Forms.Button()
        Me.GraphBackgroundColorPanel = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.ScalePrecisionUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.GridMarkYUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridMarkXUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GraphNameLabel
        '
        Me.GraphNameLabel.AutoSize = True
        Me.GraphNameLabel.Location = New System.Drawing.Point(12, 13)
        Me.GraphNameLabel.Name = "GraphNameLabel"
        Me.GraphNameLabel.Size = New System.Drawing.Size(79, 13)
        Me.GraphNameLabel.TabIndex = 0
        Me.GraphNameLabel.Text = "<Graph Name>"
        '
        'SeriesLV
        '
        Me.SeriesLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.SeriesLV.Location = New System.Drawing.Point(189, 275)
        Me.SeriesLV.Name = "SeriesLV"
        Me.SeriesLV.Size = New System.Drawing.Size(376, 136)
        Me.SeriesLV.TabIndex = 5
        Me.SeriesLV.UseCompatibleStateImageBehavior = False
        Me.SeriesLV.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 113
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "X-Tag"
        Me.ColumnHeader2.Width = 126
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Y-Tag"
        Me.ColumnHeader3.Width = 133
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(490, 417)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(409, 417)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 7
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'AddSeriesButton
        '
        Me.AddSeriesButton.Location = New System.Drawing.Point(190, 417)
        Me.AddSeriesButton.Name = "AddSeriesButton"
        Me.AddSeriesButton.Size = New System.Drawing.Size(75, 23)
        Me.AddSeriesButton.TabIndex = 8
        Me.AddSeriesButton.Text = "Add Series"
        Me.AddSeriesButton.UseVisualStyleBackColor = True
        '
        'RemoveSeriesButton
        '
        Me.RemoveSeriesButton.Location = New System.Drawing.Point(271, 417)
        Me.RemoveSeriesButton.Name = "RemoveSeriesButton"
        Me.RemoveSeriesButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveSeriesButton.TabIndex = 16
        Me.RemoveSeriesButton.Text = "Del Series"
        Me.RemoveSeriesButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.ClearValueTB)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.ClearTagTB)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.TriggerValueTB)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.TriggerTagTB)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(12, 29)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(553, 88)
        Me.Panel2.TabIndex = 17
        '
        'ClearValueTB
        '
        Me.ClearValueTB.Location = New System.Drawing.Point(176, 61)
        Me.ClearValueTB.Name = "ClearValueTB"
        Me.ClearValueTB.Size = New System.Drawing.Size(100, 20)
        Me.ClearValueTB.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(173, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Clear Value:"
        '
        'ClearTagTB
        '
        Me.ClearTagTB.Location = New System.Drawing.Point(176, 17)
        Me.ClearTagTB.Name = "ClearTagTB"
        Me.ClearTagTB.Size = New System.Drawing.Size(158, 20)
        Me.ClearTagTB.TabIndex = 10
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(173, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Clear Tag:"
        '
        'TriggerValueTB
        '
        Me.TriggerValueTB.Location = New System.Drawing.Point(6, 61)
        Me.TriggerValueTB.Name = "TriggerValueTB"
        Me.TriggerValueTB.Size = New System.Drawing.Size(100, 20)
        Me.TriggerValueTB.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Trigger Value:"
        '
        'TriggerTagTB
        '
        Me.TriggerTagTB.Location = New System.Drawing.Point(6, 17)
        Me.TriggerTagTB.Name = "TriggerTagTB"
        Me.TriggerTagTB.Size = New System.Drawing.Size(158, 20)
        Me.TriggerTagTB.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Trigger Tag:"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.GraphBackgroundColorButton)
        Me.Panel1.Controls.Add(Me.GraphBackgroundColorPanel)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.GraphLabelColorButton)
        Me.Panel1.Controls.Add(Me.GraphLabelColorPanel)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.GraphFontButton)
        Me.Panel1.Controls.Add(Me.GraphFontLabel)
        Me.Panel1.Controls.Add(Me.GraphLabelTB)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(12, 123)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(553, 130)
        Me.Panel1.TabIndex = 18
        '
        'GraphLabelColorButton
        '
        Me.GraphLabelColorButton.Location = New System.Drawing.Point(36, 100)
        Me.GraphLabelColorButton.Name = "GraphLabelColorButton"
        Me.GraphLabelColorButton.Size = New System.Drawing.Size(75, 23)
        Me.GraphLabelColorButton.TabIndex = 22
        Me.GraphLabelColorButton.Text = "Edit"
        Me.GraphLabelColorButton.UseVisualStyleBackColor = True
        '
        'GraphLabelColorPanel
        '
        Me.GraphLabelColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GraphLabelColorPanel.Location = New System.Drawing.Point(6, 99)
        Me.GraphLabelColorPanel.Name = "GraphLabelColorPanel"
        Me.GraphLabelColorPanel.Size = New System.Drawing.Size(24, 24)
        Me.GraphLabelColorPanel.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Graph Label Color:"
        '
        'GraphFontButton
        '
        Me.GraphFontButton.Location = New System.Drawing.Point(6, 56)
        Me.GraphFontButton.Name = "GraphFontButton"
        Me.GraphFontButton.Size = New System.Drawing.Size(75, 23)
        Me.GraphFontButton.TabIndex = 19
        Me.GraphFontButton.Text = "Edit"
        Me.GraphFontButton.UseVisualStyleBackColor = True
        '
        'GraphFontLabel
        '
        Me.GraphFontLabel.AutoSize = True
        Me.GraphFontLabel.Location = New System.Drawing.Point(3, 39)
        Me.GraphFontLabel.Name = "GraphFontLabel"
        Me.GraphFontLabel.Size = New System.Drawing.Size(63, 13)
        Me.GraphFontLabel.TabIndex = 18
        Me.GraphFontLabel.Text = "Graph Font:"
        '
        'GraphLabelTB
        '
        Me.GraphLabelTB.Location = New System.Drawing.Point(6, 16)
        Me.GraphLabelTB.Name = "GraphLabelTB"
        Me.GraphLabelTB.Size = New System.Drawing.Size(328, 20)
        Me.GraphLabelTB.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Graph Label:"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.ScalePrecisionUpDown)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.ScaleFontButton)
        Me.Panel4.Controls.Add(Me.ScaleFontLabel)
        Me.Panel4.Location = New System.Drawing.Point(12, 259)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(171, 73)
        Me.Panel4.TabIndex = 19
        '
        'ScalePrecisionUpDown
        '
        Me.ScalePrecisionUpDown.Location = New System.Drawing.Point(92, 43)
        Me.ScalePrecisionUpDown.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ScalePrecisionUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ScalePrecisionUpDown.Name = "ScalePrecisionUpDown"
        Me.ScalePrecisionUpDown.Size = New System.Drawing.Size(40, 20)
        Me.ScalePrecisionUpDown.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Scale Precision:"
        '
        'ScaleFontButton
        '
        Me.ScaleFontButton.Location = New System.Drawing.Point(6, 17)
        Me.ScaleFontButton.Name = "ScaleFontButton"
        Me.ScaleFontButton.Size = New System.Drawing.Size(75, 23)
        Me.ScaleFontButton.TabIndex = 21
        Me.ScaleFontButton.Text = "Edit"
        Me.ScaleFontButton.UseVisualStyleBackColor = True
        '
        'ScaleFontLabel
        '
        Me.ScaleFontLabel.AutoSize = True
        Me.ScaleFontLabel.Location = New System.Drawing.Point(3, 0)
        Me.ScaleFontLabel.Name = "ScaleFontLabel"
        Me.ScaleFontLabel.Size = New System.Drawing.Size(66, 13)
        Me.ScaleFontLabel.TabIndex = 20
        Me.ScaleFontLabel.Text = "Scales Font:"
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.GridColorButton)
        Me.Panel5.Controls.Add(Me.GridColorPanel)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Controls.Add(Me.GridMarkYUpDown)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.GridMarkXUpDown)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Location = New System.Drawing.Point(12, 338)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(171, 102)
        Me.Panel5.TabIndex = 20
        '
        'GridColorButton
        '
        Me.GridColorButton.Location = New System.Drawing.Point(38, 68)
        Me.GridColorButton.Name = "GridColorButton"
        Me.GridColorButton.Size = New System.Drawing.Size(75, 23)
        Me.GridColorButton.TabIndex = 29
        Me.GridColorButton.Text = "Edit"
        Me.GridColorButton.UseVisualStyleBackColor = True
        '
        'GridColorPanel
        '
        Me.GridColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GridColorPanel.Location = New System.Drawing.Point(8, 67)
        Me.GridColorPanel.Name = "GridColorPanel"
        Me.GridColorPanel.Size = New System.Drawing.Size(24, 24)
        Me.GridColorPanel.TabIndex = 28
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Grid Color:"
        '
        'GridMarkYUpDown
        '
        Me.GridMarkYUpDown.Location = New System.Drawing.Point(82, 27)
        Me.GridMarkYUpDown.Name = "GridMarkYUpDown"
        Me.GridMarkYUpDown.Size = New System.Drawing.Size(40, 20)
        Me.GridMarkYUpDown.TabIndex = 26
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Grid Marks Y:"
        '
        'GridMarkXUpDown
        '
        Me.GridMarkXUpDown.Location = New System.Drawing.Point(82, 1)
        Me.GridMarkXUpDown.Name = "GridMarkXUpDown"
        Me.GridMarkXUpDown.Size = New System.Drawing.Size(40, 20)
        Me.GridMarkXUpDown.TabIndex = 24
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Grid Marks X:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(189, 259)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Series:"
        '
        'GraphBackgroundColorButton
        '
        Me.GraphBackgroundColorButton.Location = New System.Drawing.Point(147, 100)
        Me.GraphBackgroundColorButton.Name = "GraphBackgroundColorButton"
        Me.GraphBackgroundColorButton.Size = New System.Drawing.Size(75, 23)
        Me.GraphBackgroundColorButton.TabIndex = 25
        Me.GraphBackgroundColorButton.Text = "Edit"
        Me.GraphBackgroundColorButton.UseVisualStyleBackColor = True
        '
        'GraphBackgroundColorPanel
        '
        Me.GraphBackgroundColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GraphBackgroundColorPanel.Location = New System.Drawing.Point(117, 99)
        Me.GraphBackgroundColorPanel.Name = "GraphBackgroundColorPanel"
        Me.GraphBackgroundColorPanel.Size = New System.Drawing.Size(24, 24)
        Me.GraphBackgroundColorPanel.TabIndex = 24
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(114, 82)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(127, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Graph Background Color:"
        '
        'BeltadorGraphControlDesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(577, 447)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RemoveSeriesButton)
        Me.Controls.Add(Me.AddSeriesButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SeriesLV)
        Me.Controls.Add(Me.GraphNameLabel)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "BeltadorGraphControlDesigner"
        Me.Text = "BeltadorGraphControlDesigner"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.ScalePrecisionUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.GridMarkYUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridMarkXUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GraphNameLabel As Label
    Friend WithEvents SeriesLV As ListView
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents AddSeriesButton As Button
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents ColorDialog1 As MeldeNor.HMI.ColorSelector
    Friend WithEvents RemoveSeriesButton As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TriggerValueTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TriggerTagTB As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents GraphLabelColorButton As Button
    Friend WithEvents GraphLabelColorPanel As Panel
    Friend WithEvents Label4 As Label
    Friend WithEvents GraphFontButton As Button
    Friend WithEvents GraphFontLabel As Label
    Friend WithEvents GraphLabelTB As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents ScaleFontButton As Button
    Friend WithEvents ScaleFontLabel As Label
    Friend WithEvents ScalePrecisionUpDown As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents Panel5 As Panel
    Friend WithEvents GridColorButton As Button
    Friend WithEvents GridColorPanel As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents GridMarkYUpDown As NumericUpDown
    Friend WithEvents Label7 As Label
    Friend WithEvents GridMarkXUpDown As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents ClearValueTB As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents ClearTagTB As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents GraphBackgroundColorButton As Button
    Friend WithEvents GraphBackgroundColorPanel As Panel
    Friend WithEvents Label12 As Label
End Class
