<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputMultistateButtonDesigner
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
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SlotTextFormatTB = New System.Windows.Forms.TextBox()
        Me.SlotNumberUD = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PrependSlotTextCB = New System.Windows.Forms.CheckBox()
        Me.OffWriteValueTB = New System.Windows.Forms.TextBox()
        Me.OnWriteValueTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DisplayTextPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OutputLengthUD = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OutputNumberUD = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvReadTags = New System.Windows.Forms.ListView()
        Me.OutputNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Tag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvTagList = New System.Windows.Forms.ListView()
        Me.colTagGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnRemoveTag = New System.Windows.Forms.Button()
        Me.btnFromTaglist = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.LvWriteTags = New System.Windows.Forms.ListView()
        Me.OutputNumberWrite = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WriteTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvTagList2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnRemoveTag2 = New System.Windows.Forms.Button()
        Me.btnFromTaglist2 = New System.Windows.Forms.Button()
        Me.MainTabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SlotNumberUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.DisplayTextPanel.SuspendLayout()
        CType(Me.OutputLengthUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutputNumberUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(669, 467)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.TabPage1)
        Me.MainTabControl.Controls.Add(Me.TabPage2)
        Me.MainTabControl.Controls.Add(Me.TabPage3)
        Me.MainTabControl.Location = New System.Drawing.Point(13, 13)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(731, 452)
        Me.MainTabControl.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SlotTextFormatTB)
        Me.TabPage1.Controls.Add(Me.SlotNumberUD)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.PrependSlotTextCB)
        Me.TabPage1.Controls.Add(Me.OffWriteValueTB)
        Me.TabPage1.Controls.Add(Me.OnWriteValueTB)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.OutputLengthUD)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.OutputNumberUD)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(723, 426)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Display Text"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SlotTextFormatTB
        '
        Me.SlotTextFormatTB.Location = New System.Drawing.Point(10, 150)
        Me.SlotTextFormatTB.Multiline = True
        Me.SlotTextFormatTB.Name = "SlotTextFormatTB"
        Me.SlotTextFormatTB.Size = New System.Drawing.Size(122, 138)
        Me.SlotTextFormatTB.TabIndex = 13
        Me.SlotTextFormatTB.Text = "Slot %Slot% - Output %Bit% - "
        '
        'SlotNumberUD
        '
        Me.SlotNumberUD.Location = New System.Drawing.Point(86, 71)
        Me.SlotNumberUD.Name = "SlotNumberUD"
        Me.SlotNumberUD.Size = New System.Drawing.Size(45, 20)
        Me.SlotNumberUD.TabIndex = 12
        Me.SlotNumberUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Slot Number:"
        '
        'PrependSlotTextCB
        '
        Me.PrependSlotTextCB.AutoSize = True
        Me.PrependSlotTextCB.Checked = True
        Me.PrependSlotTextCB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrependSlotTextCB.Location = New System.Drawing.Point(10, 126)
        Me.PrependSlotTextCB.Name = "PrependSlotTextCB"
        Me.PrependSlotTextCB.Size = New System.Drawing.Size(122, 17)
        Me.PrependSlotTextCB.TabIndex = 10
        Me.PrependSlotTextCB.Text = "Prepend Slot Format"
        Me.PrependSlotTextCB.UseVisualStyleBackColor = True
        '
        'OffWriteValueTB
        '
        Me.OffWriteValueTB.Location = New System.Drawing.Point(10, 398)
        Me.OffWriteValueTB.Name = "OffWriteValueTB"
        Me.OffWriteValueTB.Size = New System.Drawing.Size(104, 20)
        Me.OffWriteValueTB.TabIndex = 9
        Me.OffWriteValueTB.Text = "False"
        '
        'OnWriteValueTB
        '
        Me.OnWriteValueTB.Location = New System.Drawing.Point(10, 344)
        Me.OnWriteValueTB.Name = "OnWriteValueTB"
        Me.OnWriteValueTB.Size = New System.Drawing.Size(104, 20)
        Me.OnWriteValueTB.TabIndex = 8
        Me.OnWriteValueTB.Text = "True"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 382)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Turn Off Write Value:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 327)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Turn On Write Value:"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.DisplayTextPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(155, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(565, 420)
        Me.Panel1.TabIndex = 5
        '
        'DisplayTextPanel
        '
        Me.DisplayTextPanel.AutoScroll = True
        Me.DisplayTextPanel.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.DisplayTextPanel.AutoScrollMinSize = New System.Drawing.Size(10, 10)
        Me.DisplayTextPanel.AutoSize = True
        Me.DisplayTextPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DisplayTextPanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.DisplayTextPanel.ColumnCount = 3
        Me.DisplayTextPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.DisplayTextPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 350.0!))
        Me.DisplayTextPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.DisplayTextPanel.Controls.Add(Me.Label7, 2, 0)
        Me.DisplayTextPanel.Controls.Add(Me.Label4, 1, 0)
        Me.DisplayTextPanel.Controls.Add(Me.Label3, 0, 0)
        Me.DisplayTextPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DisplayTextPanel.Location = New System.Drawing.Point(0, 0)
        Me.DisplayTextPanel.MaximumSize = New System.Drawing.Size(545, 420)
        Me.DisplayTextPanel.Name = "DisplayTextPanel"
        Me.DisplayTextPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.DisplayTextPanel.RowCount = 1
        Me.DisplayTextPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.DisplayTextPanel.Size = New System.Drawing.Size(545, 62)
        Me.DisplayTextPanel.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(489, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 54)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Danger"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(138, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(344, 54)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Display Text"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 54)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Output Number"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OutputLengthUD
        '
        Me.OutputLengthUD.Location = New System.Drawing.Point(86, 37)
        Me.OutputLengthUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.OutputLengthUD.Name = "OutputLengthUD"
        Me.OutputLengthUD.Size = New System.Drawing.Size(45, 20)
        Me.OutputLengthUD.TabIndex = 3
        Me.OutputLengthUD.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output Length:"
        '
        'OutputNumberUD
        '
        Me.OutputNumberUD.Location = New System.Drawing.Point(86, 5)
        Me.OutputNumberUD.Name = "OutputNumberUD"
        Me.OutputNumberUD.Size = New System.Drawing.Size(45, 20)
        Me.OutputNumberUD.TabIndex = 1
        Me.OutputNumberUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Output Number:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvReadTags)
        Me.TabPage2.Controls.Add(Me.lvTagList)
        Me.TabPage2.Controls.Add(Me.btnRemoveTag)
        Me.TabPage2.Controls.Add(Me.btnFromTaglist)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(723, 426)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Read Tags"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvReadTags
        '
        Me.lvReadTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OutputNumber, Me.Tag})
        Me.lvReadTags.FullRowSelect = True
        Me.lvReadTags.GridLines = True
        Me.lvReadTags.HideSelection = False
        Me.lvReadTags.Location = New System.Drawing.Point(6, 6)
        Me.lvReadTags.Name = "lvReadTags"
        Me.lvReadTags.Size = New System.Drawing.Size(317, 400)
        Me.lvReadTags.TabIndex = 0
        Me.lvReadTags.UseCompatibleStateImageBehavior = False
        Me.lvReadTags.View = System.Windows.Forms.View.Details
        '
        'OutputNumber
        '
        Me.OutputNumber.Text = "Output Number"
        Me.OutputNumber.Width = 85
        '
        'Tag
        '
        Me.Tag.Text = "Read Tag"
        Me.Tag.Width = 366
        '
        'lvTagList
        '
        Me.lvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagGroup, Me.colTag})
        Me.lvTagList.GridLines = True
        Me.lvTagList.HideSelection = False
        Me.lvTagList.Location = New System.Drawing.Point(402, 6)
        Me.lvTagList.Name = "lvTagList"
        Me.lvTagList.Size = New System.Drawing.Size(315, 407)
        Me.lvTagList.TabIndex = 12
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
        'btnRemoveTag
        '
        Me.btnRemoveTag.Location = New System.Drawing.Point(327, 146)
        Me.btnRemoveTag.Name = "btnRemoveTag"
        Me.btnRemoveTag.Size = New System.Drawing.Size(58, 23)
        Me.btnRemoveTag.TabIndex = 10
        Me.btnRemoveTag.Text = "Delete"
        Me.btnRemoveTag.UseVisualStyleBackColor = True
        '
        'btnFromTaglist
        '
        Me.btnFromTaglist.Location = New System.Drawing.Point(327, 107)
        Me.btnFromTaglist.Name = "btnFromTaglist"
        Me.btnFromTaglist.Size = New System.Drawing.Size(58, 23)
        Me.btnFromTaglist.TabIndex = 9
        Me.btnFromTaglist.Text = "<--"
        Me.btnFromTaglist.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.LvWriteTags)
        Me.TabPage3.Controls.Add(Me.lvTagList2)
        Me.TabPage3.Controls.Add(Me.btnRemoveTag2)
        Me.TabPage3.Controls.Add(Me.btnFromTaglist2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(723, 426)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Write Tags"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LvWriteTags
        '
        Me.LvWriteTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OutputNumberWrite, Me.WriteTag})
        Me.LvWriteTags.FullRowSelect = True
        Me.LvWriteTags.GridLines = True
        Me.LvWriteTags.HideSelection = False
        Me.LvWriteTags.Location = New System.Drawing.Point(6, 6)
        Me.LvWriteTags.Name = "LvWriteTags"
        Me.LvWriteTags.Size = New System.Drawing.Size(317, 400)
        Me.LvWriteTags.TabIndex = 13
        Me.LvWriteTags.UseCompatibleStateImageBehavior = False
        Me.LvWriteTags.View = System.Windows.Forms.View.Details
        '
        'OutputNumberWrite
        '
        Me.OutputNumberWrite.Text = "Output Number"
        Me.OutputNumberWrite.Width = 84
        '
        'WriteTag
        '
        Me.WriteTag.Text = "Write Tag"
        Me.WriteTag.Width = 466
        '
        'lvTagList2
        '
        Me.lvTagList2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvTagList2.GridLines = True
        Me.lvTagList2.HideSelection = False
        Me.lvTagList2.Location = New System.Drawing.Point(402, 6)
        Me.lvTagList2.Name = "lvTagList2"
        Me.lvTagList2.Size = New System.Drawing.Size(315, 407)
        Me.lvTagList2.TabIndex = 16
        Me.lvTagList2.UseCompatibleStateImageBehavior = False
        Me.lvTagList2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "TAGGROUP"
        Me.ColumnHeader3.Width = 156
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "TAG"
        Me.ColumnHeader4.Width = 154
        '
        'btnRemoveTag2
        '
        Me.btnRemoveTag2.Location = New System.Drawing.Point(327, 146)
        Me.btnRemoveTag2.Name = "btnRemoveTag2"
        Me.btnRemoveTag2.Size = New System.Drawing.Size(58, 23)
        Me.btnRemoveTag2.TabIndex = 15
        Me.btnRemoveTag2.Text = "Delete"
        Me.btnRemoveTag2.UseVisualStyleBackColor = True
        '
        'btnFromTaglist2
        '
        Me.btnFromTaglist2.Location = New System.Drawing.Point(327, 107)
        Me.btnFromTaglist2.Name = "btnFromTaglist2"
        Me.btnFromTaglist2.Size = New System.Drawing.Size(58, 23)
        Me.btnFromTaglist2.TabIndex = 14
        Me.btnFromTaglist2.Text = "<--"
        Me.btnFromTaglist2.UseVisualStyleBackColor = True
        '
        'OutputMultistateButtonDesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(749, 498)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.btnCreate)
        Me.Name = "OutputMultistateButtonDesigner"
        Me.Text = "OutputMultistateDesigner"
        Me.MainTabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.SlotNumberUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.DisplayTextPanel.ResumeLayout(False)
        Me.DisplayTextPanel.PerformLayout()
        CType(Me.OutputLengthUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutputNumberUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvReadTags As System.Windows.Forms.ListView
    Friend WithEvents OutputNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents Tag As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvTagList As System.Windows.Forms.ListView
    Friend WithEvents colTagGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRemoveTag As System.Windows.Forms.Button
    Friend WithEvents btnFromTaglist As System.Windows.Forms.Button
    Friend WithEvents OutputLengthUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OutputNumberUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents DisplayTextPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OffWriteValueTB As System.Windows.Forms.TextBox
    Friend WithEvents OnWriteValueTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents LvWriteTags As System.Windows.Forms.ListView
    Friend WithEvents OutputNumberWrite As System.Windows.Forms.ColumnHeader
    Friend WithEvents WriteTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvTagList2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRemoveTag2 As System.Windows.Forms.Button
    Friend WithEvents btnFromTaglist2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PrependSlotTextCB As System.Windows.Forms.CheckBox
    Friend WithEvents SlotTextFormatTB As System.Windows.Forms.TextBox
    Friend WithEvents SlotNumberUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
