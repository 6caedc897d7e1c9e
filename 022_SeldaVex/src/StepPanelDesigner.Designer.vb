<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StepPanelDesigner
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
        Me.components = New System.ComponentModel.Container
        Me.lvTagList = New System.Windows.Forms.ListView
        Me.colTagGroup = New System.Windows.Forms.ColumnHeader
        Me.colTag = New System.Windows.Forms.ColumnHeader
        Me.colValue = New System.Windows.Forms.ColumnHeader
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Button1 = New System.Windows.Forms.Button
        Me.doStepPanelDesigner = New SeldaVex.DisplayObject
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.StepTagTB = New System.Windows.Forms.TextBox
        Me.ErrorStepTagTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CreateStepsButton = New System.Windows.Forms.Button
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvTagList
        '
        Me.lvTagList.AllowDrop = True
        Me.lvTagList.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagGroup, Me.colTag, Me.colValue})
        Me.lvTagList.FullRowSelect = True
        Me.lvTagList.GridLines = True
        Me.lvTagList.HideSelection = False
        Me.lvTagList.Location = New System.Drawing.Point(12, 6)
        Me.lvTagList.MultiSelect = False
        Me.lvTagList.Name = "lvTagList"
        Me.lvTagList.Size = New System.Drawing.Size(317, 412)
        Me.lvTagList.TabIndex = 9
        Me.lvTagList.UseCompatibleStateImageBehavior = False
        Me.lvTagList.View = System.Windows.Forms.View.Details
        '
        'colTagGroup
        '
        Me.colTagGroup.Text = "TAGGROUP"
        Me.colTagGroup.Width = 97
        '
        'colTag
        '
        Me.colTag.Text = "TAG"
        Me.colTag.Width = 117
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 83
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyTagToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(126, 26)
        '
        'CopyTagToolStripMenuItem
        '
        Me.CopyTagToolStripMenuItem.Name = "CopyTagToolStripMenuItem"
        Me.CopyTagToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.CopyTagToolStripMenuItem.Text = "Copy Tag"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Location = New System.Drawing.Point(12, 424)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(885, 243)
        Me.Panel1.TabIndex = 10
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.AutoScroll = True
        Me.TableLayoutPanel2.AutoScrollMinSize = New System.Drawing.Size(665, 45)
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.TableLayoutPanel2.ColumnCount = 8
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label9, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label10, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label11, 7, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label12, 6, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label13, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label14, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label15, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label16, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(859, 50)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(208, 2)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(111, 46)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Unit"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.Location = New System.Drawing.Point(5, 2)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(19, 46)
        Me.Label10.TabIndex = 7
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label11.Location = New System.Drawing.Point(684, 2)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(170, 46)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Actual Time Tag"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label12.Location = New System.Drawing.Point(565, 2)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(111, 46)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "Actual Tag"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label13.Location = New System.Drawing.Point(446, 2)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(111, 46)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Preset Time Tag"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label14.Location = New System.Drawing.Point(327, 2)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(111, 46)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Preset Tag"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label15.Location = New System.Drawing.Point(89, 2)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 46)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Step Name"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label16.Location = New System.Drawing.Point(32, 2)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 46)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Step Number"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoScroll = True
        Me.TableLayoutPanel1.AutoScrollMargin = New System.Drawing.Size(5, 5)
        Me.TableLayoutPanel1.AutoScrollMinSize = New System.Drawing.Size(665, 200)
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.TableLayoutPanel1.ColumnCount = 8
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 51)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(876, 185)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 673)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "Add Step"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'doStepPanelDesigner
        '
        Me.doStepPanelDesigner.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.doStepPanelDesigner.BackColor = System.Drawing.Color.Transparent
        Me.doStepPanelDesigner.BackgroundColor = System.Drawing.Color.LightGray
        Me.doStepPanelDesigner.DisplayBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.doStepPanelDesigner.Editing = False
        Me.doStepPanelDesigner.ForegroundColor = System.Drawing.SystemColors.ControlText
        Me.doStepPanelDesigner.InFront = True
        Me.doStepPanelDesigner.Location = New System.Drawing.Point(557, 6)
        Me.doStepPanelDesigner.MinimumSize = New System.Drawing.Size(10, 10)
        Me.doStepPanelDesigner.Movable = True
        Me.doStepPanelDesigner.Name = "doStepPanelDesigner"
        Me.doStepPanelDesigner.ParentDisplayObject = Nothing
        Me.doStepPanelDesigner.Pastable = True
        Me.doStepPanelDesigner.Selected = SeldaVex.DisplayObject.SelectedType.NotSelected
        Me.doStepPanelDesigner.Sizable = True
        Me.doStepPanelDesigner.Size = New System.Drawing.Size(340, 410)
        Me.doStepPanelDesigner.TabIndex = 0
        Me.doStepPanelDesigner.TakeParentColors = False
        Me.doStepPanelDesigner.TextFont = Nothing
        Me.doStepPanelDesigner.ZOrder = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(93, 673)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(124, 23)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "Remove Current Step"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(336, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Step Tag:"
        '
        'StepTagTB
        '
        Me.StepTagTB.Location = New System.Drawing.Point(339, 23)
        Me.StepTagTB.Name = "StepTagTB"
        Me.StepTagTB.Size = New System.Drawing.Size(212, 20)
        Me.StepTagTB.TabIndex = 15
        '
        'ErrorStepTagTB
        '
        Me.ErrorStepTagTB.Location = New System.Drawing.Point(339, 63)
        Me.ErrorStepTagTB.Name = "ErrorStepTagTB"
        Me.ErrorStepTagTB.Size = New System.Drawing.Size(212, 20)
        Me.ErrorStepTagTB.TabIndex = 17
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(336, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Error Step Tag:"
        '
        'CreateStepsButton
        '
        Me.CreateStepsButton.Location = New System.Drawing.Point(453, 385)
        Me.CreateStepsButton.Name = "CreateStepsButton"
        Me.CreateStepsButton.Size = New System.Drawing.Size(97, 30)
        Me.CreateStepsButton.TabIndex = 18
        Me.CreateStepsButton.Text = "Create Steps"
        Me.CreateStepsButton.UseVisualStyleBackColor = True
        '
        'StepPanelDesigner
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(909, 711)
        Me.Controls.Add(Me.CreateStepsButton)
        Me.Controls.Add(Me.ErrorStepTagTB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.StepTagTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lvTagList)
        Me.Controls.Add(Me.doStepPanelDesigner)
        Me.Name = "StepPanelDesigner"
        Me.Text = "StepPanelDesigner"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents doStepPanelDesigner As DisplayObject
    Friend WithEvents lvTagList As System.Windows.Forms.ListView
    Friend WithEvents colTagGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StepTagTB As System.Windows.Forms.TextBox
    Friend WithEvents ErrorStepTagTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CreateStepsButton As System.Windows.Forms.Button
End Class
