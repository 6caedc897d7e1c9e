<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationCalibration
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
        Me.ToolsPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.DisplayPanel = New System.Windows.Forms.Panel()
        Me.FlowUnitCombo = New System.Windows.Forms.ComboBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.KFactorTagBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolNumberBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ToolDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.OutputBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.RecipeBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TypeBox = New System.Windows.Forms.TextBox()
        Me.RequestedBox = New System.Windows.Forms.TextBox()
        Me.MeasuredBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DisplayedBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AddNewToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowInOutputViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayPanel.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolsPanel
        '
        Me.ToolsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ToolsPanel.AutoScroll = True
        Me.ToolsPanel.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ToolsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolsPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.ToolsPanel.Location = New System.Drawing.Point(8, 39)
        Me.ToolsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ToolsPanel.Name = "ToolsPanel"
        Me.ToolsPanel.Size = New System.Drawing.Size(507, 679)
        Me.ToolsPanel.TabIndex = 9
        Me.ToolsPanel.WrapContents = False
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DisplayPanel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.DisplayPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DisplayPanel.Controls.Add(Me.FlowUnitCombo)
        Me.DisplayPanel.Controls.Add(Me.Button15)
        Me.DisplayPanel.Controls.Add(Me.Label12)
        Me.DisplayPanel.Controls.Add(Me.Button8)
        Me.DisplayPanel.Controls.Add(Me.Button9)
        Me.DisplayPanel.Controls.Add(Me.Button10)
        Me.DisplayPanel.Controls.Add(Me.Button11)
        Me.DisplayPanel.Controls.Add(Me.Button12)
        Me.DisplayPanel.Controls.Add(Me.Button13)
        Me.DisplayPanel.Controls.Add(Me.Button14)
        Me.DisplayPanel.Controls.Add(Me.Button7)
        Me.DisplayPanel.Controls.Add(Me.KFactorTagBox)
        Me.DisplayPanel.Controls.Add(Me.Label8)
        Me.DisplayPanel.Controls.Add(Me.ToolNumberBox)
        Me.DisplayPanel.Controls.Add(Me.Label7)
        Me.DisplayPanel.Controls.Add(Me.ToolDescription)
        Me.DisplayPanel.Controls.Add(Me.Label1)
        Me.DisplayPanel.Controls.Add(Me.Label11)
        Me.DisplayPanel.Controls.Add(Me.Button6)
        Me.DisplayPanel.Controls.Add(Me.OutputBox)
        Me.DisplayPanel.Controls.Add(Me.Label10)
        Me.DisplayPanel.Controls.Add(Me.Button5)
        Me.DisplayPanel.Controls.Add(Me.RecipeBox)
        Me.DisplayPanel.Controls.Add(Me.Label9)
        Me.DisplayPanel.Controls.Add(Me.Button4)
        Me.DisplayPanel.Controls.Add(Me.Button3)
        Me.DisplayPanel.Controls.Add(Me.Button2)
        Me.DisplayPanel.Controls.Add(Me.Button1)
        Me.DisplayPanel.Controls.Add(Me.TypeBox)
        Me.DisplayPanel.Controls.Add(Me.RequestedBox)
        Me.DisplayPanel.Controls.Add(Me.MeasuredBox)
        Me.DisplayPanel.Controls.Add(Me.Label6)
        Me.DisplayPanel.Controls.Add(Me.Label5)
        Me.DisplayPanel.Controls.Add(Me.DisplayedBox)
        Me.DisplayPanel.Controls.Add(Me.Label4)
        Me.DisplayPanel.Controls.Add(Me.Label3)
        Me.DisplayPanel.Controls.Add(Me.Label2)
        Me.DisplayPanel.Location = New System.Drawing.Point(518, 39)
        Me.DisplayPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DisplayPanel.Name = "DisplayPanel"
        Me.DisplayPanel.Size = New System.Drawing.Size(547, 679)
        Me.DisplayPanel.TabIndex = 13
        '
        'FlowUnitCombo
        '
        Me.FlowUnitCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FlowUnitCombo.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlowUnitCombo.FormattingEnabled = True
        Me.FlowUnitCombo.Location = New System.Drawing.Point(12, 633)
        Me.FlowUnitCombo.Name = "FlowUnitCombo"
        Me.FlowUnitCombo.Size = New System.Drawing.Size(394, 31)
        Me.FlowUnitCombo.TabIndex = 10
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button15.FlatAppearance.BorderSize = 0
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button15.Location = New System.Drawing.Point(414, 632)
        Me.Button15.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(125, 30)
        Me.Button15.TabIndex = 25
        Me.Button15.Text = "Propagate ↗"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(6, 607)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 22)
        Me.Label12.TabIndex = 51
        Me.Label12.Text = "Flow Unit"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button8.Location = New System.Drawing.Point(414, 350)
        Me.Button8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(125, 30)
        Me.Button8.TabIndex = 24
        Me.Button8.Text = "Propagate ↗"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button9.FlatAppearance.BorderSize = 0
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button9.Location = New System.Drawing.Point(414, 569)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(125, 30)
        Me.Button9.TabIndex = 23
        Me.Button9.Text = "Propagate ↗"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button10.FlatAppearance.BorderSize = 0
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button10.Location = New System.Drawing.Point(414, 511)
        Me.Button10.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(125, 30)
        Me.Button10.TabIndex = 22
        Me.Button10.Text = "Propagate ↗"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button11.FlatAppearance.BorderSize = 0
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button11.Location = New System.Drawing.Point(414, 452)
        Me.Button11.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(125, 30)
        Me.Button11.TabIndex = 21
        Me.Button11.Text = "Propagate ↗"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button12.FlatAppearance.BorderSize = 0
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button12.Location = New System.Drawing.Point(414, 287)
        Me.Button12.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(125, 30)
        Me.Button12.TabIndex = 20
        Me.Button12.Text = "Propagate ↗"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button13.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button13.Location = New System.Drawing.Point(414, 229)
        Me.Button13.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(125, 30)
        Me.Button13.TabIndex = 19
        Me.Button13.Text = "Propagate ↗"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button14.FlatAppearance.BorderSize = 0
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button14.Location = New System.Drawing.Point(414, 172)
        Me.Button14.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(125, 30)
        Me.Button14.TabIndex = 18
        Me.Button14.Text = "Propagate ↗"
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button7.FlatAppearance.BorderSize = 0
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(372, 350)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(34, 30)
        Me.Button7.TabIndex = 17
        Me.Button7.Text = "..."
        Me.Button7.UseVisualStyleBackColor = False
        '
        'KFactorTagBox
        '
        Me.KFactorTagBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KFactorTagBox.Location = New System.Drawing.Point(8, 348)
        Me.KFactorTagBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KFactorTagBox.Name = "KFactorTagBox"
        Me.KFactorTagBox.Size = New System.Drawing.Size(357, 34)
        Me.KFactorTagBox.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 322)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(159, 22)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "K-Factor Tag"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolNumberBox
        '
        Me.ToolNumberBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolNumberBox.Location = New System.Drawing.Point(9, 55)
        Me.ToolNumberBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ToolNumberBox.Name = "ToolNumberBox"
        Me.ToolNumberBox.Size = New System.Drawing.Size(533, 34)
        Me.ToolNumberBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 31)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 23)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Tool Number"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolDescription
        '
        Me.ToolDescription.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolDescription.Location = New System.Drawing.Point(9, 112)
        Me.ToolDescription.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ToolDescription.Name = "ToolDescription"
        Me.ToolDescription.Size = New System.Drawing.Size(533, 34)
        Me.ToolDescription.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 87)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 23)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Tool Description"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label11.Location = New System.Drawing.Point(0, 391)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(546, 28)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Optional / Advanced"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(373, 569)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(34, 30)
        Me.Button6.TabIndex = 16
        Me.Button6.Text = "..."
        Me.Button6.UseVisualStyleBackColor = False
        '
        'OutputBox
        '
        Me.OutputBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputBox.Location = New System.Drawing.Point(9, 569)
        Me.OutputBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OutputBox.Name = "OutputBox"
        Me.OutputBox.Size = New System.Drawing.Size(357, 34)
        Me.OutputBox.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 543)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 22)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Output Field"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(373, 509)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(34, 30)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "..."
        Me.Button5.UseVisualStyleBackColor = False
        '
        'RecipeBox
        '
        Me.RecipeBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecipeBox.Location = New System.Drawing.Point(9, 509)
        Me.RecipeBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RecipeBox.Name = "RecipeBox"
        Me.RecipeBox.Size = New System.Drawing.Size(357, 34)
        Me.RecipeBox.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 484)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(160, 22)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Recipe Field"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(372, 450)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(34, 30)
        Me.Button4.TabIndex = 14
        Me.Button4.Text = "..."
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(372, 287)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(34, 30)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "..."
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(372, 229)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(34, 30)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "..."
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(373, 172)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 30)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TypeBox
        '
        Me.TypeBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypeBox.Location = New System.Drawing.Point(8, 170)
        Me.TypeBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TypeBox.Name = "TypeBox"
        Me.TypeBox.Size = New System.Drawing.Size(357, 34)
        Me.TypeBox.TabIndex = 3
        '
        'RequestedBox
        '
        Me.RequestedBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestedBox.Location = New System.Drawing.Point(8, 227)
        Me.RequestedBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RequestedBox.Name = "RequestedBox"
        Me.RequestedBox.Size = New System.Drawing.Size(357, 34)
        Me.RequestedBox.TabIndex = 4
        '
        'MeasuredBox
        '
        Me.MeasuredBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasuredBox.Location = New System.Drawing.Point(8, 285)
        Me.MeasuredBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MeasuredBox.Name = "MeasuredBox"
        Me.MeasuredBox.Size = New System.Drawing.Size(357, 34)
        Me.MeasuredBox.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(543, 28)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Tool Configuration"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 146)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 23)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Calibration Type Tag"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DisplayedBox
        '
        Me.DisplayedBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayedBox.Location = New System.Drawing.Point(8, 449)
        Me.DisplayedBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DisplayedBox.Name = "DisplayedBox"
        Me.DisplayedBox.Size = New System.Drawing.Size(357, 34)
        Me.DisplayedBox.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 423)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 22)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Displayed Tag"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 260)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(159, 22)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Measured Tag"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 202)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 22)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Requested Tag"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewToolToolStripMenuItem, Me.ImportToolsToolStripMenuItem, Me.ShowInOutputViewToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1072, 28)
        Me.MenuStrip1.TabIndex = 14
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AddNewToolToolStripMenuItem
        '
        Me.AddNewToolToolStripMenuItem.Name = "AddNewToolToolStripMenuItem"
        Me.AddNewToolToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.AddNewToolToolStripMenuItem.Text = "Add New Tool"
        '
        'ImportToolsToolStripMenuItem
        '
        Me.ImportToolsToolStripMenuItem.Name = "ImportToolsToolStripMenuItem"
        Me.ImportToolsToolStripMenuItem.Size = New System.Drawing.Size(107, 24)
        Me.ImportToolsToolStripMenuItem.Text = "Import Tools"
        '
        'ShowInOutputViewToolStripMenuItem
        '
        Me.ShowInOutputViewToolStripMenuItem.Name = "ShowInOutputViewToolStripMenuItem"
        Me.ShowInOutputViewToolStripMenuItem.Size = New System.Drawing.Size(161, 24)
        Me.ShowInOutputViewToolStripMenuItem.Text = "Show in Output View"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(81, 24)
        Me.SaveToolStripMenuItem.Text = "Save File"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(133, 28)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(132, 24)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button15.FlatAppearance.BorderSize = 0
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button15.Location = New System.Drawing.Point(414, 632)
        Me.Button15.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(125, 30)
        Me.Button15.TabIndex = 25
        Me.Button15.Text = "Propagate ↗"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(6, 607)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 22)
        Me.Label12.TabIndex = 51
        Me.Label12.Text = "Flow Unit"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button8.Location = New System.Drawing.Point(414, 350)
        Me.Button8.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(125, 30)
        Me.Button8.TabIndex = 24
        Me.Button8.Text = "Propagate ↗"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button9.FlatAppearance.BorderSize = 0
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button9.Location = New System.Drawing.Point(414, 569)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(125, 30)
        Me.Button9.TabIndex = 23
        Me.Button9.Text = "Propagate ↗"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button10.FlatAppearance.BorderSize = 0
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button10.Location = New System.Drawing.Point(414, 511)
        Me.Button10.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(125, 30)
        Me.Button10.TabIndex = 22
        Me.Button10.Text = "Propagate ↗"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button11.FlatAppearance.BorderSize = 0
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button11.Location = New System.Drawing.Point(414, 452)
        Me.Button11.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(125, 30)
        Me.Button11.TabIndex = 21
        Me.Button11.Text = "Propagate ↗"
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button12.FlatAppearance.BorderSize = 0
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button12.Location = New System.Drawing.Point(414, 287)
        Me.Button12.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(125, 30)
        Me.Button12.TabIndex = 20
        Me.Button12.Text = "Propagate ↗"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button13.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button13.Location = New System.Drawing.Point(414, 229)
        Me.Button13.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(125, 30)
        Me.Button13.TabIndex = 19
        Me.Button13.Text = "Propagate ↗"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.SystemColors.Highlight
        Me.Button14.FlatAppearance.BorderSize = 0
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button14.Location = New System.Drawing.Point(414, 172)
        Me.Button14.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(125, 30)
        Me.Button14.TabIndex = 18
        Me.Button14.Text = "Propagate ↗"
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button7.FlatAppearance.BorderSize = 0
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(372, 350)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(34, 30)
        Me.Button7.TabIndex = 17
        Me.Button7.Text = "..."
        Me.Button7.UseVisualStyleBackColor = False
        '
        'KFactorTagBox
        '
        Me.KFactorTagBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KFactorTagBox.Location = New System.Drawing.Point(8, 348)
        Me.KFactorTagBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KFactorTagBox.Name = "KFactorTagBox"
        Me.KFactorTagBox.Size = New System.Drawing.Size(357, 34)
        Me.KFactorTagBox.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 322)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(159, 22)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "K-Factor Tag"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolNumberBox
        '
        Me.ToolNumberBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolNumberBox.Location = New System.Drawing.Point(9, 55)
        Me.ToolNumberBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ToolNumberBox.Name = "ToolNumberBox"
        Me.ToolNumberBox.Size = New System.Drawing.Size(533, 34)
        Me.ToolNumberBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 31)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 23)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Tool Number"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolDescription
        '
        Me.ToolDescription.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolDescription.Location = New System.Drawing.Point(9, 112)
        Me.ToolDescription.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ToolDescription.Name = "ToolDescription"
        Me.ToolDescription.Size = New System.Drawing.Size(533, 34)
        Me.ToolDescription.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 87)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 23)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Tool Description"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label11.Location = New System.Drawing.Point(0, 391)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(546, 28)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Optional / Advanced"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(373, 569)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(34, 30)
        Me.Button6.TabIndex = 16
        Me.Button6.Text = "..."
        Me.Button6.UseVisualStyleBackColor = False
        '
        'OutputBox
        '
        Me.OutputBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputBox.Location = New System.Drawing.Point(9, 569)
        Me.OutputBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OutputBox.Name = "OutputBox"
        Me.OutputBox.Size = New System.Drawing.Size(357, 34)
        Me.OutputBox.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 543)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 22)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Output Field"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(373, 509)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(34, 30)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "..."
        Me.Button5.UseVisualStyleBackColor = False
        '
        'RecipeBox
        '
        Me.RecipeBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecipeBox.Location = New System.Drawing.Point(9, 509)
        Me.RecipeBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RecipeBox.Name = "RecipeBox"
        Me.RecipeBox.Size = New System.Drawing.Size(357, 34)
        Me.RecipeBox.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 484)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(160, 22)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Recipe Field"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(372, 450)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(34, 30)
        Me.Button4.TabIndex = 14
        Me.Button4.Text = "..."
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(372, 287)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(34, 30)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "..."
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(372, 229)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(34, 30)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "..."
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(373, 172)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 30)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TypeBox
        '
        Me.TypeBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypeBox.Location = New System.Drawing.Point(8, 170)
        Me.TypeBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TypeBox.Name = "TypeBox"
        Me.TypeBox.Size = New System.Drawing.Size(357, 34)
        Me.TypeBox.TabIndex = 3
        '
        'RequestedBox
        '
        Me.RequestedBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RequestedBox.Location = New System.Drawing.Point(8, 227)
        Me.RequestedBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RequestedBox.Name = "RequestedBox"
        Me.RequestedBox.Size = New System.Drawing.Size(357, 34)
        Me.RequestedBox.TabIndex = 4
        '
        'MeasuredBox
        '
        Me.MeasuredBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasuredBox.Location = New System.Drawing.Point(8, 285)
        Me.MeasuredBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MeasuredBox.Name = "MeasuredBox"
        Me.MeasuredBox.Size = New System.Drawing.Size(357, 34)
        Me.MeasuredBox.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(543, 28)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Tool Configuration"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 146)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 23)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Calibration Type Tag"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DisplayedBox
        '
        Me.DisplayedBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayedBox.Location = New System.Drawing.Point(8, 449)
        Me.DisplayedBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DisplayedBox.Name = "DisplayedBox"
        Me.DisplayedBox.Size = New System.Drawing.Size(357, 34)
        Me.DisplayedBox.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 423)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 22)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Displayed Tag"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 260)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(159, 22)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Measured Tag"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 202)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 22)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Requested Tag"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewToolToolStripMenuItem, Me.ImportToolsToolStripMenuItem, Me.ShowInOutputViewToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1072, 28)
        Me.MenuStrip1.TabIndex = 14
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AddNewToolToolStripMenuItem
        '
        Me.AddNewToolToolStripMenuItem.Name = "AddNewToolToolStripMenuItem"
        Me.AddNewToolToolStripMenuItem.Size = New System.Drawing.Size(120, 24)
        Me.AddNewToolToolStripMenuItem.Text = "Add Tool"
        '
        'ImportToolsToolStripMenuItem
        '
        Me.ImportToolsToolStripMenuItem.Name = "ImportToolsToolStripMenuItem"
        Me.ImportToolsToolStripMenuItem.Size = New System.Drawing.Size(107, 24)
        Me.ImportToolsToolStripMenuItem.Text = "Import Tools"
        '
        'ShowInOutputViewToolStripMenuItem
        '
        Me.ShowInOutputViewToolStripMenuItem.Name = "ShowInOutputViewToolStripMenuItem"
        Me.ShowInOutputViewToolStripMenuItem.Size = New System.Drawing.Size(161, 24)
        Me.ShowInOutputViewToolStripMenuItem.Text = "Show in Output View"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(81, 24)
        Me.SaveToolStripMenuItem.Text = "Save File"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(133, 28)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(132, 24)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'AdministrationCalibration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1072, 724)
        Me.Controls.Add(Me.DisplayPanel)
        Me.Controls.Add(Me.ToolsPanel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "AdministrationCalibration"
        Me.Text = "AdministrationCalibration"
        Me.DisplayPanel.ResumeLayout(False)
        Me.DisplayPanel.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolsPanel As FlowLayoutPanel
    Friend WithEvents DisplayPanel As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents DisplayedBox As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents MeasuredBox As TextBox
    Friend WithEvents TypeBox As TextBox
    Friend WithEvents RequestedBox As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents OutputBox As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents RecipeBox As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents AddNewToolToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolNumberBox As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents ToolDescription As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button7 As Button
    Friend WithEvents KFactorTagBox As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents RemoveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button15 As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents FlowUnitCombo As ComboBox
    Friend WithEvents ShowInOutputViewToolStripMenuItem As ToolStripMenuItem
End Class
