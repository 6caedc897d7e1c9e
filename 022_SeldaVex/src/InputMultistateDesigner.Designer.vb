<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputMultistateDesigner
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SlotTextFormatTB = New System.Windows.Forms.TextBox()
        Me.SlotNumberUD = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PrependSlotTextCB = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DisplayTextPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.InputLengthUD = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.InputNumberUD = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvReadTags = New System.Windows.Forms.ListView()
        Me.InputNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Tag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvTagList = New System.Windows.Forms.ListView()
        Me.colTagGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnRemoveTag = New System.Windows.Forms.Button()
        Me.btnFromTaglist = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SlotNumberUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.DisplayTextPanel.SuspendLayout()
        CType(Me.InputLengthUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputNumberUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(669, 467)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Create"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(13, 13)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(731, 452)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SlotTextFormatTB)
        Me.TabPage1.Controls.Add(Me.SlotNumberUD)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.PrependSlotTextCB)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.InputLengthUD)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.InputNumberUD)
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
        Me.SlotTextFormatTB.Location = New System.Drawing.Point(10, 136)
        Me.SlotTextFormatTB.Multiline = True
        Me.SlotTextFormatTB.Name = "SlotTextFormatTB"
        Me.SlotTextFormatTB.Size = New System.Drawing.Size(122, 138)
        Me.SlotTextFormatTB.TabIndex = 19
        Me.SlotTextFormatTB.Text = "Slot %Slot% - Input %Bit% - "
        '
        'SlotNumberUD
        '
        Me.SlotNumberUD.Location = New System.Drawing.Point(86, 57)
        Me.SlotNumberUD.Name = "SlotNumberUD"
        Me.SlotNumberUD.Size = New System.Drawing.Size(45, 20)
        Me.SlotNumberUD.TabIndex = 18
        Me.SlotNumberUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 59)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Slot Number:"
        '
        'PrependSlotTextCB
        '
        Me.PrependSlotTextCB.AutoSize = True
        Me.PrependSlotTextCB.Checked = True
        Me.PrependSlotTextCB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrependSlotTextCB.Location = New System.Drawing.Point(10, 112)
        Me.PrependSlotTextCB.Name = "PrependSlotTextCB"
        Me.PrependSlotTextCB.Size = New System.Drawing.Size(122, 17)
        Me.PrependSlotTextCB.TabIndex = 16
        Me.PrependSlotTextCB.Text = "Prepend Slot Format"
        Me.PrependSlotTextCB.UseVisualStyleBackColor = True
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
        Me.DisplayTextPanel.ColumnCount = 2
        Me.DisplayTextPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.DisplayTextPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 407.0!))
        Me.DisplayTextPanel.Controls.Add(Me.Label4, 1, 0)
        Me.DisplayTextPanel.Controls.Add(Me.Label3, 0, 0)
        Me.DisplayTextPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DisplayTextPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.DisplayTextPanel.Location = New System.Drawing.Point(0, 0)
        Me.DisplayTextPanel.MaximumSize = New System.Drawing.Size(545, 420)
        Me.DisplayTextPanel.Name = "DisplayTextPanel"
        Me.DisplayTextPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.DisplayTextPanel.RowCount = 1
        Me.DisplayTextPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 46.0!))
        Me.DisplayTextPanel.Size = New System.Drawing.Size(545, 54)
        Me.DisplayTextPanel.TabIndex = 4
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
        Me.Label4.Size = New System.Drawing.Size(401, 46)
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
        Me.Label3.Size = New System.Drawing.Size(124, 46)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Input Number"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InputLengthUD
        '
        Me.InputLengthUD.Location = New System.Drawing.Point(86, 31)
        Me.InputLengthUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.InputLengthUD.Name = "InputLengthUD"
        Me.InputLengthUD.Size = New System.Drawing.Size(45, 20)
        Me.InputLengthUD.TabIndex = 3
        Me.InputLengthUD.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Input Length:"
        '
        'InputNumberUD
        '
        Me.InputNumberUD.Location = New System.Drawing.Point(86, 5)
        Me.InputNumberUD.Name = "InputNumberUD"
        Me.InputNumberUD.Size = New System.Drawing.Size(45, 20)
        Me.InputNumberUD.TabIndex = 1
        Me.InputNumberUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input Number:"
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
        Me.lvReadTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.InputNumber, Me.Tag})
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
        'InputNumber
        '
        Me.InputNumber.Text = "Input Number"
        Me.InputNumber.Width = 76
        '
        'Tag
        '
        Me.Tag.Text = "Read Tag"
        Me.Tag.Width = 350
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
        'InputMultistateDesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(749, 498)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "InputMultistateDesigner"
        Me.Text = "InputMultistateDesigner"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.SlotNumberUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.DisplayTextPanel.ResumeLayout(False)
        Me.DisplayTextPanel.PerformLayout()
        CType(Me.InputLengthUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputNumberUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents lvReadTags As ListView
    Friend WithEvents InputNumber As ColumnHeader
    Friend WithEvents Tag As ColumnHeader
    Friend WithEvents lvTagList As ListView
    Friend WithEvents colTagGroup As ColumnHeader
    Friend WithEvents colTag As ColumnHeader
    Friend WithEvents btnRemoveTag As Button
    Friend WithEvents btnFromTaglist As Button
    Friend WithEvents InputLengthUD As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents InputNumberUD As NumericUpDown
    Friend WithEvents DisplayTextPanel As TableLayoutPanel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents SlotTextFormatTB As TextBox
    Friend WithEvents SlotNumberUD As NumericUpDown
    Friend WithEvents Label8 As Label
    Friend WithEvents PrependSlotTextCB As CheckBox
End Class
