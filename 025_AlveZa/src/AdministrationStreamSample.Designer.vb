<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationStreamSample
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
        Me.cmdDeleteMapping = New System.Windows.Forms.Button()
        Me.cmdAddMapping = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lvOutput = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cboOutputMappings = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Samples = New System.Windows.Forms.Label()
        Me.lvSample = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cboSampleType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTriggerValue = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdAddStreamSample = New System.Windows.Forms.Button()
        Me.cmdDeleteStreamSample = New System.Windows.Forms.Button()
        Me.udSampleInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TriggerTagBtn = New System.Windows.Forms.Button()
        Me.TriggerTagTB = New System.Windows.Forms.TextBox()
        Me.IndexValueTagTB = New System.Windows.Forms.TextBox()
        Me.IndexValueTagBtn = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GenerateLayoutBtn = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.udSampleInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDeleteMapping
        '
        Me.cmdDeleteMapping.Location = New System.Drawing.Point(176, 176)
        Me.cmdDeleteMapping.Name = "cmdDeleteMapping"
        Me.cmdDeleteMapping.Size = New System.Drawing.Size(143, 23)
        Me.cmdDeleteMapping.TabIndex = 96
        Me.cmdDeleteMapping.Text = "Delete This Mapping"
        Me.cmdDeleteMapping.UseVisualStyleBackColor = True
        '
        'cmdAddMapping
        '
        Me.cmdAddMapping.Location = New System.Drawing.Point(176, 44)
        Me.cmdAddMapping.Name = "cmdAddMapping"
        Me.cmdAddMapping.Size = New System.Drawing.Size(143, 23)
        Me.cmdAddMapping.TabIndex = 95
        Me.cmdAddMapping.Text = "Add This Mapping"
        Me.cmdAddMapping.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 13)
        Me.Label10.TabIndex = 94
        Me.Label10.Text = "Output Mappings"
        '
        'lvOutput
        '
        Me.lvOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvOutput.Enabled = False
        Me.lvOutput.FullRowSelect = True
        Me.lvOutput.HideSelection = False
        Me.lvOutput.Location = New System.Drawing.Point(5, 72)
        Me.lvOutput.Name = "lvOutput"
        Me.lvOutput.Size = New System.Drawing.Size(314, 98)
        Me.lvOutput.TabIndex = 93
        Me.lvOutput.UseCompatibleStateImageBehavior = False
        Me.lvOutput.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Output"
        Me.ColumnHeader1.Width = 474
        '
        'cboOutputMappings
        '
        Me.cboOutputMappings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutputMappings.Enabled = False
        Me.cboOutputMappings.FormattingEnabled = True
        Me.cboOutputMappings.Location = New System.Drawing.Point(5, 16)
        Me.cboOutputMappings.Name = "cboOutputMappings"
        Me.cboOutputMappings.Size = New System.Drawing.Size(313, 21)
        Me.cboOutputMappings.TabIndex = 92
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(134, 13)
        Me.Label9.TabIndex = 91
        Me.Label9.Text = "Available Output Mappings"
        '
        'Samples
        '
        Me.Samples.AutoSize = True
        Me.Samples.Location = New System.Drawing.Point(12, 9)
        Me.Samples.Name = "Samples"
        Me.Samples.Size = New System.Drawing.Size(83, 13)
        Me.Samples.TabIndex = 98
        Me.Samples.Text = "Stream Samples"
        '
        'lvSample
        '
        Me.lvSample.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvSample.FullRowSelect = True
        Me.lvSample.HideSelection = False
        Me.lvSample.Location = New System.Drawing.Point(14, 25)
        Me.lvSample.Name = "lvSample"
        Me.lvSample.Size = New System.Drawing.Size(329, 155)
        Me.lvSample.TabIndex = 97
        Me.lvSample.UseCompatibleStateImageBehavior = False
        Me.lvSample.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 314
        '
        'cboSampleType
        '
        Me.cboSampleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSampleType.Enabled = False
        Me.cboSampleType.FormattingEnabled = True
        Me.cboSampleType.Location = New System.Drawing.Point(5, 56)
        Me.cboSampleType.Name = "cboSampleType"
        Me.cboSampleType.Size = New System.Drawing.Size(330, 21)
        Me.cboSampleType.TabIndex = 100
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 13)
        Me.Label11.TabIndex = 99
        Me.Label11.Text = "Sample Type"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 101
        Me.Label1.Text = "Trigger Tag"
        '
        'txtTriggerValue
        '
        Me.txtTriggerValue.Enabled = False
        Me.txtTriggerValue.Location = New System.Drawing.Point(3, 176)
        Me.txtTriggerValue.Name = "txtTriggerValue"
        Me.txtTriggerValue.Size = New System.Drawing.Size(329, 20)
        Me.txtTriggerValue.TabIndex = 104
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 103
        Me.Label2.Text = "Trigger Value"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 199)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 105
        Me.Label3.Text = "Indexing Value Tag"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(5, 17)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(330, 20)
        Me.txtName.TabIndex = 109
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 108
        Me.Label4.Text = "Name"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 186)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(76, 23)
        Me.cmdSave.TabIndex = 112
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdAddStreamSample
        '
        Me.cmdAddStreamSample.Location = New System.Drawing.Point(186, 186)
        Me.cmdAddStreamSample.Name = "cmdAddStreamSample"
        Me.cmdAddStreamSample.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddStreamSample.TabIndex = 111
        Me.cmdAddStreamSample.Text = "Add"
        Me.cmdAddStreamSample.UseVisualStyleBackColor = True
        '
        'cmdDeleteStreamSample
        '
        Me.cmdDeleteStreamSample.Location = New System.Drawing.Point(267, 186)
        Me.cmdDeleteStreamSample.Name = "cmdDeleteStreamSample"
        Me.cmdDeleteStreamSample.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteStreamSample.TabIndex = 110
        Me.cmdDeleteStreamSample.Text = "Delete"
        Me.cmdDeleteStreamSample.UseVisualStyleBackColor = True
        '
        'udSampleInterval
        '
        Me.udSampleInterval.Enabled = False
        Me.udSampleInterval.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.udSampleInterval.Location = New System.Drawing.Point(4, 96)
        Me.udSampleInterval.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.udSampleInterval.Name = "udSampleInterval"
        Me.udSampleInterval.Size = New System.Drawing.Size(330, 20)
        Me.udSampleInterval.TabIndex = 113
        Me.udSampleInterval.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 114
        Me.Label5.Text = "Sample Interval"
        '
        'TriggerTagBtn
        '
        Me.TriggerTagBtn.Location = New System.Drawing.Point(264, 135)
        Me.TriggerTagBtn.Name = "TriggerTagBtn"
        Me.TriggerTagBtn.Size = New System.Drawing.Size(73, 20)
        Me.TriggerTagBtn.TabIndex = 203
        Me.TriggerTagBtn.Text = "Select"
        Me.TriggerTagBtn.UseVisualStyleBackColor = True
        '
        'TriggerTagTB
        '
        Me.TriggerTagTB.Enabled = False
        Me.TriggerTagTB.Location = New System.Drawing.Point(3, 135)
        Me.TriggerTagTB.Name = "TriggerTagTB"
        Me.TriggerTagTB.Size = New System.Drawing.Size(255, 20)
        Me.TriggerTagTB.TabIndex = 204
        '
        'IndexValueTagTB
        '
        Me.IndexValueTagTB.Enabled = False
        Me.IndexValueTagTB.Location = New System.Drawing.Point(3, 216)
        Me.IndexValueTagTB.Name = "IndexValueTagTB"
        Me.IndexValueTagTB.Size = New System.Drawing.Size(255, 20)
        Me.IndexValueTagTB.TabIndex = 206
        '
        'IndexValueTagBtn
        '
        Me.IndexValueTagBtn.Location = New System.Drawing.Point(264, 216)
        Me.IndexValueTagBtn.Name = "IndexValueTagBtn"
        Me.IndexValueTagBtn.Size = New System.Drawing.Size(73, 20)
        Me.IndexValueTagBtn.TabIndex = 205
        Me.IndexValueTagBtn.Text = "Select"
        Me.IndexValueTagBtn.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.IndexValueTagTB)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.IndexValueTagBtn)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.TriggerTagTB)
        Me.Panel1.Controls.Add(Me.cboSampleType)
        Me.Panel1.Controls.Add(Me.TriggerTagBtn)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.udSampleInterval)
        Me.Panel1.Controls.Add(Me.txtTriggerValue)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Location = New System.Drawing.Point(349, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(351, 524)
        Me.Panel1.TabIndex = 207
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.GenerateLayoutBtn)
        Me.Panel3.Location = New System.Drawing.Point(3, 452)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(334, 60)
        Me.Panel3.TabIndex = 207
        '
        'GenerateLayoutBtn
        '
        Me.GenerateLayoutBtn.Location = New System.Drawing.Point(4, 4)
        Me.GenerateLayoutBtn.Name = "GenerateLayoutBtn"
        Me.GenerateLayoutBtn.Size = New System.Drawing.Size(118, 23)
        Me.GenerateLayoutBtn.TabIndex = 0
        Me.GenerateLayoutBtn.Text = "Generate Layout"
        Me.GenerateLayoutBtn.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.cboOutputMappings)
        Me.Panel2.Controls.Add(Me.lvOutput)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.cmdAddMapping)
        Me.Panel2.Controls.Add(Me.cmdDeleteMapping)
        Me.Panel2.Location = New System.Drawing.Point(3, 242)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(334, 203)
        Me.Panel2.TabIndex = 0
        '
        'AdministrationStreamSample
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 571)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddStreamSample)
        Me.Controls.Add(Me.cmdDeleteStreamSample)
        Me.Controls.Add(Me.Samples)
        Me.Controls.Add(Me.lvSample)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationStreamSample"
        Me.Text = "AdministrationStreamSample"
        CType(Me.udSampleInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDeleteMapping As Button
    Friend WithEvents cmdAddMapping As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents lvOutput As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents cboOutputMappings As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Samples As Label
    Friend WithEvents lvSample As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents cboSampleType As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtTriggerValue As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdAddStreamSample As Button
    Friend WithEvents cmdDeleteStreamSample As Button
    Friend WithEvents udSampleInterval As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents TriggerTagBtn As Button
    Friend WithEvents TriggerTagTB As TextBox
    Friend WithEvents IndexValueTagTB As TextBox
    Friend WithEvents IndexValueTagBtn As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents GenerateLayoutBtn As Button
    Friend WithEvents Panel2 As Panel
End Class
