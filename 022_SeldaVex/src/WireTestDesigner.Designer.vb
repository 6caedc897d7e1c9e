<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WireTestDesigner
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DOHeight = New System.Windows.Forms.NumericUpDown()
        Me.DOWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WireTestTitleTB = New System.Windows.Forms.TextBox()
        Me.DesignTabPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.YWiresUD = New System.Windows.Forms.NumericUpDown()
        Me.XWiresUD = New System.Windows.Forms.NumericUpDown()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvPresetTags = New System.Windows.Forms.ListView()
        Me.lvTagList = New System.Windows.Forms.ListView()
        Me.colTagGroup = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTag = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnRemoveTagPreset = New System.Windows.Forms.Button()
        Me.btnFromTaglistPreset = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvResultTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.lvTagList2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.btnRemoveTagResult = New System.Windows.Forms.Button()
        Me.btnFromTaglistResult = New System.Windows.Forms.Button()
        Me.CreateButton = New System.Windows.Forms.Button()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DOHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DOWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YWiresUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XWiresUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(826, 532)
        Me.TabControl1.TabIndex = 17
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.DOHeight)
        Me.TabPage1.Controls.Add(Me.DOWidth)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.WireTestTitleTB)
        Me.TabPage1.Controls.Add(Me.DesignTabPanel)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.YWiresUD)
        Me.TabPage1.Controls.Add(Me.XWiresUD)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(818, 506)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Design"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 266)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Container Height:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 225)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Container Width:"
        '
        'DOHeight
        '
        Me.DOHeight.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.DOHeight.Location = New System.Drawing.Point(14, 282)
        Me.DOHeight.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.DOHeight.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.DOHeight.Name = "DOHeight"
        Me.DOHeight.Size = New System.Drawing.Size(120, 20)
        Me.DOHeight.TabIndex = 3
        Me.DOHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DOHeight.Value = New Decimal(New Integer() {250, 0, 0, 0})
        '
        'DOWidth
        '
        Me.DOWidth.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.DOWidth.Location = New System.Drawing.Point(14, 243)
        Me.DOWidth.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.DOWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.DOWidth.Name = "DOWidth"
        Me.DOWidth.Size = New System.Drawing.Size(120, 20)
        Me.DOWidth.TabIndex = 2
        Me.DOWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DOWidth.Value = New Decimal(New Integer() {250, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(440, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Wire Test Title"
        '
        'WireTestTitleTB
        '
        Me.WireTestTitleTB.Location = New System.Drawing.Point(371, 64)
        Me.WireTestTitleTB.Name = "WireTestTitleTB"
        Me.WireTestTitleTB.Size = New System.Drawing.Size(230, 20)
        Me.WireTestTitleTB.TabIndex = 5
        '
        'DesignTabPanel
        '
        Me.DesignTabPanel.AutoScroll = True
        Me.DesignTabPanel.ColumnCount = 1
        Me.DesignTabPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DesignTabPanel.Location = New System.Drawing.Point(144, 87)
        Me.DesignTabPanel.Name = "DesignTabPanel"
        Me.DesignTabPanel.RowCount = 1
        Me.DesignTabPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DesignTabPanel.Size = New System.Drawing.Size(668, 413)
        Me.DesignTabPanel.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Number of Wires Down:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Number of Wires Across:"
        '
        'YWiresUD
        '
        Me.YWiresUD.Location = New System.Drawing.Point(19, 64)
        Me.YWiresUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.YWiresUD.Name = "YWiresUD"
        Me.YWiresUD.Size = New System.Drawing.Size(120, 20)
        Me.YWiresUD.TabIndex = 1
        Me.YWiresUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.YWiresUD.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'XWiresUD
        '
        Me.XWiresUD.Location = New System.Drawing.Point(19, 25)
        Me.XWiresUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.XWiresUD.Name = "XWiresUD"
        Me.XWiresUD.Size = New System.Drawing.Size(120, 20)
        Me.XWiresUD.TabIndex = 0
        Me.XWiresUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.XWiresUD.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.lvPresetTags)
        Me.TabPage2.Controls.Add(Me.lvTagList)
        Me.TabPage2.Controls.Add(Me.btnRemoveTagPreset)
        Me.TabPage2.Controls.Add(Me.btnFromTaglistPreset)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(818, 506)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Preset Tags"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(68, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Preset Tags:"
        '
        'lvPresetTags
        '
        Me.lvPresetTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvPresetTags.FullRowSelect = True
        Me.lvPresetTags.GridLines = True
        Me.lvPresetTags.HideSelection = False
        Me.lvPresetTags.Location = New System.Drawing.Point(68, 37)
        Me.lvPresetTags.Name = "lvPresetTags"
        Me.lvPresetTags.Size = New System.Drawing.Size(317, 400)
        Me.lvPresetTags.TabIndex = 17
        Me.lvPresetTags.UseCompatibleStateImageBehavior = False
        Me.lvPresetTags.View = System.Windows.Forms.View.Details
        '
        'lvTagList
        '
        Me.lvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagGroup, Me.colTag})
        Me.lvTagList.GridLines = True
        Me.lvTagList.Location = New System.Drawing.Point(453, 37)
        Me.lvTagList.Name = "lvTagList"
        Me.lvTagList.Size = New System.Drawing.Size(315, 407)
        Me.lvTagList.TabIndex = 20
        Me.lvTagList.UseCompatibleStateImageBehavior = False
        Me.lvTagList.View = System.Windows.Forms.View.Details
        '
        'colTagGroup
        '
        Me.colTagGroup.Text = "TAGGROUP"
        Me.colTagGroup.Width = 156
        '
        'colTag
        '
        Me.colTag.Text = "TAG"
        Me.colTag.Width = 154
        '
        'btnRemoveTagPreset
        '
        Me.btnRemoveTagPreset.Location = New System.Drawing.Point(389, 177)
        Me.btnRemoveTagPreset.Name = "btnRemoveTagPreset"
        Me.btnRemoveTagPreset.Size = New System.Drawing.Size(58, 23)
        Me.btnRemoveTagPreset.TabIndex = 19
        Me.btnRemoveTagPreset.Text = "Delete"
        Me.btnRemoveTagPreset.UseVisualStyleBackColor = True
        '
        'btnFromTaglistPreset
        '
        Me.btnFromTaglistPreset.Location = New System.Drawing.Point(389, 138)
        Me.btnFromTaglistPreset.Name = "btnFromTaglistPreset"
        Me.btnFromTaglistPreset.Size = New System.Drawing.Size(58, 23)
        Me.btnFromTaglistPreset.TabIndex = 18
        Me.btnFromTaglistPreset.Text = "<--"
        Me.btnFromTaglistPreset.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.lvResultTags)
        Me.TabPage3.Controls.Add(Me.lvTagList2)
        Me.TabPage3.Controls.Add(Me.btnRemoveTagResult)
        Me.TabPage3.Controls.Add(Me.btnFromTaglistResult)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(818, 506)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Result Tags"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(68, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Result Tags:"
        '
        'lvResultTags
        '
        Me.lvResultTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvResultTags.FullRowSelect = True
        Me.lvResultTags.GridLines = True
        Me.lvResultTags.HideSelection = False
        Me.lvResultTags.Location = New System.Drawing.Point(68, 37)
        Me.lvResultTags.Name = "lvResultTags"
        Me.lvResultTags.Size = New System.Drawing.Size(317, 400)
        Me.lvResultTags.TabIndex = 22
        Me.lvResultTags.UseCompatibleStateImageBehavior = False
        Me.lvResultTags.View = System.Windows.Forms.View.Details
        '
        'lvTagList2
        '
        Me.lvTagList2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvTagList2.GridLines = True
        Me.lvTagList2.Location = New System.Drawing.Point(453, 37)
        Me.lvTagList2.Name = "lvTagList2"
        Me.lvTagList2.Size = New System.Drawing.Size(315, 407)
        Me.lvTagList2.TabIndex = 25
        Me.lvTagList2.UseCompatibleStateImageBehavior = False
        Me.lvTagList2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "TAGGROUP"
        Me.ColumnHeader1.Width = 156
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "TAG"
        Me.ColumnHeader2.Width = 154
        '
        'btnRemoveTagResult
        '
        Me.btnRemoveTagResult.Location = New System.Drawing.Point(389, 177)
        Me.btnRemoveTagResult.Name = "btnRemoveTagResult"
        Me.btnRemoveTagResult.Size = New System.Drawing.Size(58, 23)
        Me.btnRemoveTagResult.TabIndex = 24
        Me.btnRemoveTagResult.Text = "Delete"
        Me.btnRemoveTagResult.UseVisualStyleBackColor = True
        '
        'btnFromTaglistResult
        '
        Me.btnFromTaglistResult.Location = New System.Drawing.Point(389, 138)
        Me.btnFromTaglistResult.Name = "btnFromTaglistResult"
        Me.btnFromTaglistResult.Size = New System.Drawing.Size(58, 23)
        Me.btnFromTaglistResult.TabIndex = 23
        Me.btnFromTaglistResult.Text = "<--"
        Me.btnFromTaglistResult.UseVisualStyleBackColor = True
        '
        'CreateButton
        '
        Me.CreateButton.Location = New System.Drawing.Point(759, 550)
        Me.CreateButton.Name = "CreateButton"
        Me.CreateButton.Size = New System.Drawing.Size(75, 23)
        Me.CreateButton.TabIndex = 900
        Me.CreateButton.Text = "Create"
        Me.CreateButton.UseVisualStyleBackColor = True
        '
        'WireTestDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(850, 587)
        Me.Controls.Add(Me.CreateButton)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "WireTestDesigner"
        Me.Text = "WireTestDesigner"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DOHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DOWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YWiresUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XWiresUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents lvPresetTags As ListView
    Friend WithEvents lvTagList As ListView
    Friend WithEvents colTagGroup As ColumnHeader
    Friend WithEvents colTag As ColumnHeader
    Friend WithEvents btnRemoveTagPreset As Button
    Friend WithEvents btnFromTaglistPreset As Button
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents lvResultTags As ListView
    Friend WithEvents lvTagList2 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents btnRemoveTagResult As Button
    Friend WithEvents btnFromTaglistResult As Button
    Friend WithEvents CreateButton As Button
    Friend WithEvents YWiresUD As NumericUpDown
    Friend WithEvents XWiresUD As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents DesignTabPanel As TableLayoutPanel
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents DOHeight As NumericUpDown
    Friend WithEvents DOWidth As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents WireTestTitleTB As TextBox
    Friend WithEvents ColumnHeader4 As ColumnHeader
End Class
