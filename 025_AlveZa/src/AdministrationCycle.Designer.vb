<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationCycle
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
        Me.cmdAddField = New System.Windows.Forms.Button()
        Me.cmdDeleteField = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvCycle = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuCycle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddCycle = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddPromptBeforeReprocessingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AsdfToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteCycle = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtStartCycleIdentity = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lvSelectedWatchdog = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Action = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuWatchdog = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveRuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboWatchdog = New System.Windows.Forms.ComboBox()
        Me.cmdAddWatchdog = New System.Windows.Forms.Button()
        Me.txtWatchdogPrompt = New System.Windows.Forms.TextBox()
        Me.lblWatchdogPrompt = New System.Windows.Forms.Label()
        Me.cmdAddSniffer = New System.Windows.Forms.Button()
        Me.cboSniffers = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lvSniffers = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuSniffers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRemoveSniffer = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lvSelectedAutostarts = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboAutoStart = New System.Windows.Forms.ComboBox()
        Me.cmdAddAutoStart = New System.Windows.Forms.Button()
        Me.mnuAutoStarts = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveThisAutoStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SMBTN = New System.Windows.Forms.Button()
        Me.NMBTN = New System.Windows.Forms.Button()
        Me.BPBTN = New System.Windows.Forms.Button()
        Me.SelectBP = New AlveZa.Controls.AutoFillTextBox()
        Me.SelectNM = New AlveZa.Controls.AutoFillTextBox()
        Me.SelectSM = New AlveZa.Controls.AutoFillTextBox()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCycle.SuspendLayout()
        Me.mnuWatchdog.SuspendLayout()
        Me.mnuSniffers.SuspendLayout()
        Me.mnuAutoStarts.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAddField
        '
        Me.cmdAddField.Location = New System.Drawing.Point(176, 418)
        Me.cmdAddField.Name = "cmdAddField"
        Me.cmdAddField.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddField.TabIndex = 7
        Me.cmdAddField.Text = "Add"
        Me.cmdAddField.UseVisualStyleBackColor = True
        '
        'cmdDeleteField
        '
        Me.cmdDeleteField.Location = New System.Drawing.Point(268, 418)
        Me.cmdDeleteField.Name = "cmdDeleteField"
        Me.cmdDeleteField.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteField.TabIndex = 8
        Me.cmdDeleteField.Text = "Delete"
        Me.cmdDeleteField.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "Cycles"
        '
        'lvCycle
        '
        Me.lvCycle.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.lvCycle.ContextMenuStrip = Me.mnuCycle
        Me.lvCycle.FullRowSelect = True
        Me.lvCycle.HideSelection = False
        Me.lvCycle.Location = New System.Drawing.Point(13, 25)
        Me.lvCycle.Name = "lvCycle"
        Me.lvCycle.Size = New System.Drawing.Size(330, 182)
        Me.lvCycle.TabIndex = 45
        Me.lvCycle.TabStop = False
        Me.lvCycle.UseCompatibleStateImageBehavior = False
        Me.lvCycle.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 314
        '
        'mnuCycle
        '
        Me.mnuCycle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddCycle, Me.CopyToolStripMenuItem, Me.ToolStripSeparator1, Me.AddPromptBeforeReprocessingToolStripMenuItem, Me.AsdfToolStripMenuItem, Me.mnuDeleteCycle})
        Me.mnuCycle.Name = "mnuCycle"
        Me.mnuCycle.Size = New System.Drawing.Size(267, 126)
        '
        'mnuAddCycle
        '
        Me.mnuAddCycle.Name = "mnuAddCycle"
        Me.mnuAddCycle.Size = New System.Drawing.Size(266, 22)
        Me.mnuAddCycle.Text = "Add"
        '
        'AddPromptBeforeReprocessingToolStripMenuItem
        '
        Me.AddPromptBeforeReprocessingToolStripMenuItem.Name = "AddPromptBeforeReprocessingToolStripMenuItem"
        Me.AddPromptBeforeReprocessingToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.AddPromptBeforeReprocessingToolStripMenuItem.Text = "Attatch Prompt Before Reprocessing"
        '
        'AsdfToolStripMenuItem
        '
        Me.AsdfToolStripMenuItem.Name = "AsdfToolStripMenuItem"
        Me.AsdfToolStripMenuItem.Size = New System.Drawing.Size(263, 6)
        '
        'mnuDeleteCycle
        '
        Me.mnuDeleteCycle.Name = "mnuDeleteCycle"
        Me.mnuDeleteCycle.Size = New System.Drawing.Size(266, 22)
        Me.mnuDeleteCycle.Text = "Delete"
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(13, 227)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(330, 20)
        Me.txtName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 210)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 330)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Numeric Mode Tag"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 290)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "String Mode Tag"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 370)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Barcode Permission Tag"
        '
        'txtStartCycleIdentity
        '
        Me.txtStartCycleIdentity.Enabled = False
        Me.txtStartCycleIdentity.Location = New System.Drawing.Point(13, 267)
        Me.txtStartCycleIdentity.Name = "txtStartCycleIdentity"
        Me.txtStartCycleIdentity.Size = New System.Drawing.Size(330, 20)
        Me.txtStartCycleIdentity.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 250)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 13)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "Start Cycle Identity"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(12, 418)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(76, 23)
        Me.cmdSave.TabIndex = 6
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(349, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "Available Watchdog Rules"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(350, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(132, 13)
        Me.Label6.TabIndex = 63
        Me.Label6.Text = "Selected Watchdog Rules"
        '
        'lvSelectedWatchdog
        '
        Me.lvSelectedWatchdog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.Action})
        Me.lvSelectedWatchdog.ContextMenuStrip = Me.mnuWatchdog
        Me.lvSelectedWatchdog.Enabled = False
        Me.lvSelectedWatchdog.FullRowSelect = True
        Me.lvSelectedWatchdog.HideSelection = False
        Me.lvSelectedWatchdog.Location = New System.Drawing.Point(353, 82)
        Me.lvSelectedWatchdog.Name = "lvSelectedWatchdog"
        Me.lvSelectedWatchdog.Size = New System.Drawing.Size(330, 125)
        Me.lvSelectedWatchdog.TabIndex = 62
        Me.lvSelectedWatchdog.TabStop = False
        Me.lvSelectedWatchdog.UseCompatibleStateImageBehavior = False
        Me.lvSelectedWatchdog.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 182
        '
        'Action
        '
        Me.Action.Text = "Action"
        Me.Action.Width = 94
        '
        'mnuWatchdog
        '
        Me.mnuWatchdog.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveRuleToolStripMenuItem})
        Me.mnuWatchdog.Name = "mnuWatchdog"
        Me.mnuWatchdog.Size = New System.Drawing.Size(144, 26)
        '
        'RemoveRuleToolStripMenuItem
        '
        Me.RemoveRuleToolStripMenuItem.Name = "RemoveRuleToolStripMenuItem"
        Me.RemoveRuleToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.RemoveRuleToolStripMenuItem.Text = "Remove Rule"
        '
        'cboWatchdog
        '
        Me.cboWatchdog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWatchdog.Enabled = False
        Me.cboWatchdog.FormattingEnabled = True
        Me.cboWatchdog.Location = New System.Drawing.Point(352, 25)
        Me.cboWatchdog.Name = "cboWatchdog"
        Me.cboWatchdog.Size = New System.Drawing.Size(331, 21)
        Me.cboWatchdog.TabIndex = 64
        '
        'cmdAddWatchdog
        '
        Me.cmdAddWatchdog.Location = New System.Drawing.Point(556, 53)
        Me.cmdAddWatchdog.Name = "cmdAddWatchdog"
        Me.cmdAddWatchdog.Size = New System.Drawing.Size(127, 23)
        Me.cmdAddWatchdog.TabIndex = 66
        Me.cmdAddWatchdog.Text = "Add This Rule"
        Me.cmdAddWatchdog.UseVisualStyleBackColor = True
        '
        'txtWatchdogPrompt
        '
        Me.txtWatchdogPrompt.Location = New System.Drawing.Point(353, 227)
        Me.txtWatchdogPrompt.Name = "txtWatchdogPrompt"
        Me.txtWatchdogPrompt.Size = New System.Drawing.Size(330, 20)
        Me.txtWatchdogPrompt.TabIndex = 67
        '
        'lblWatchdogPrompt
        '
        Me.lblWatchdogPrompt.AutoSize = True
        Me.lblWatchdogPrompt.Location = New System.Drawing.Point(350, 210)
        Me.lblWatchdogPrompt.Name = "lblWatchdogPrompt"
        Me.lblWatchdogPrompt.Size = New System.Drawing.Size(93, 13)
        Me.lblWatchdogPrompt.TabIndex = 68
        Me.lblWatchdogPrompt.Text = "Watchdog Prompt"
        '
        'cmdAddSniffer
        '
        Me.cmdAddSniffer.Location = New System.Drawing.Point(556, 293)
        Me.cmdAddSniffer.Name = "cmdAddSniffer"
        Me.cmdAddSniffer.Size = New System.Drawing.Size(127, 23)
        Me.cmdAddSniffer.TabIndex = 73
        Me.cmdAddSniffer.Text = "Add Sniffer"
        Me.cmdAddSniffer.UseVisualStyleBackColor = True
        '
        'cboSniffers
        '
        Me.cboSniffers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSniffers.Enabled = False
        Me.cboSniffers.FormattingEnabled = True
        Me.cboSniffers.Location = New System.Drawing.Point(353, 266)
        Me.cboSniffers.Name = "cboSniffers"
        Me.cboSniffers.Size = New System.Drawing.Size(331, 21)
        Me.cboSniffers.TabIndex = 72
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(351, 314)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 13)
        Me.Label9.TabIndex = 71
        Me.Label9.Text = "Selected Sniffers"
        '
        'lvSniffers
        '
        Me.lvSniffers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvSniffers.ContextMenuStrip = Me.mnuSniffers
        Me.lvSniffers.Enabled = False
        Me.lvSniffers.FullRowSelect = True
        Me.lvSniffers.HideSelection = False
        Me.lvSniffers.Location = New System.Drawing.Point(354, 330)
        Me.lvSniffers.Name = "lvSniffers"
        Me.lvSniffers.Size = New System.Drawing.Size(330, 111)
        Me.lvSniffers.TabIndex = 70
        Me.lvSniffers.TabStop = False
        Me.lvSniffers.UseCompatibleStateImageBehavior = False
        Me.lvSniffers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 292
        '
        'mnuSniffers
        '
        Me.mnuSniffers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRemoveSniffer})
        Me.mnuSniffers.Name = "mnuSniffers"
        Me.mnuSniffers.Size = New System.Drawing.Size(155, 26)
        '
        'mnuRemoveSniffer
        '
        Me.mnuRemoveSniffer.Name = "mnuRemoveSniffer"
        Me.mnuRemoveSniffer.Size = New System.Drawing.Size(154, 22)
        Me.mnuRemoveSniffer.Text = "Remove Sniffer"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(350, 250)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 13)
        Me.Label10.TabIndex = 69
        Me.Label10.Text = "Available Sniffers"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(685, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 13)
        Me.Label11.TabIndex = 61
        Me.Label11.Text = "Available Autostarts"
        '
        'lvSelectedAutostarts
        '
        Me.lvSelectedAutostarts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.lvSelectedAutostarts.Enabled = False
        Me.lvSelectedAutostarts.FullRowSelect = True
        Me.lvSelectedAutostarts.HideSelection = False
        Me.lvSelectedAutostarts.Location = New System.Drawing.Point(689, 82)
        Me.lvSelectedAutostarts.Name = "lvSelectedAutostarts"
        Me.lvSelectedAutostarts.Size = New System.Drawing.Size(330, 125)
        Me.lvSelectedAutostarts.TabIndex = 62
        Me.lvSelectedAutostarts.TabStop = False
        Me.lvSelectedAutostarts.UseCompatibleStateImageBehavior = False
        Me.lvSelectedAutostarts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 311
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(686, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 13)
        Me.Label12.TabIndex = 63
        Me.Label12.Text = "Selected Autostarts"
        '
        'cboAutoStart
        '
        Me.cboAutoStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAutoStart.Enabled = False
        Me.cboAutoStart.FormattingEnabled = True
        Me.cboAutoStart.Location = New System.Drawing.Point(688, 25)
        Me.cboAutoStart.Name = "cboAutoStart"
        Me.cboAutoStart.Size = New System.Drawing.Size(331, 21)
        Me.cboAutoStart.TabIndex = 64
        '
        'cmdAddAutoStart
        '
        Me.cmdAddAutoStart.Location = New System.Drawing.Point(892, 53)
        Me.cmdAddAutoStart.Name = "cmdAddAutoStart"
        Me.cmdAddAutoStart.Size = New System.Drawing.Size(127, 23)
        Me.cmdAddAutoStart.TabIndex = 66
        Me.cmdAddAutoStart.Text = "Add This Autostart"
        Me.cmdAddAutoStart.UseVisualStyleBackColor = True
        '
        'mnuAutoStarts
        '
        Me.mnuAutoStarts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveThisAutoStartToolStripMenuItem})
        Me.mnuAutoStarts.Name = "mnuAutoStarts"
        Me.mnuAutoStarts.Size = New System.Drawing.Size(196, 26)
        '
        'RemoveThisAutoStartToolStripMenuItem
        '
        Me.RemoveThisAutoStartToolStripMenuItem.Name = "RemoveThisAutoStartToolStripMenuItem"
        Me.RemoveThisAutoStartToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.RemoveThisAutoStartToolStripMenuItem.Text = "Remove this Auto Start"
        '
        'SMBTN
        '
        Me.SMBTN.Location = New System.Drawing.Point(256, 307)
        Me.SMBTN.Name = "SMBTN"
        Me.SMBTN.Size = New System.Drawing.Size(86, 20)
        Me.SMBTN.TabIndex = 75
        Me.SMBTN.Text = "Select"
        Me.SMBTN.UseVisualStyleBackColor = True
        '
        'NMBTN
        '
        Me.NMBTN.Location = New System.Drawing.Point(256, 346)
        Me.NMBTN.Name = "NMBTN"
        Me.NMBTN.Size = New System.Drawing.Size(86, 20)
        Me.NMBTN.TabIndex = 77
        Me.NMBTN.Text = "Select"
        Me.NMBTN.UseVisualStyleBackColor = True
        '
        'BPBTN
        '
        Me.BPBTN.Location = New System.Drawing.Point(256, 386)
        Me.BPBTN.Name = "BPBTN"
        Me.BPBTN.Size = New System.Drawing.Size(86, 20)
        Me.BPBTN.TabIndex = 79
        Me.BPBTN.Text = "Select"
        Me.BPBTN.UseVisualStyleBackColor = True
        '
        'SelectBP
        '
        Me.SelectBP.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectBP.ForeColor = System.Drawing.Color.Black
        Me.SelectBP.Location = New System.Drawing.Point(12, 386)
        Me.SelectBP.Name = "SelectBP"
        Me.SelectBP.SearchIndices = New String() {"scan", "enable"}
        Me.SelectBP.Size = New System.Drawing.Size(238, 20)
        Me.SelectBP.TabIndex = 78
        '
        'SelectNM
        '
        Me.SelectNM.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectNM.ForeColor = System.Drawing.Color.Black
        Me.SelectNM.Location = New System.Drawing.Point(12, 346)
        Me.SelectNM.Name = "SelectNM"
        Me.SelectNM.SearchIndices = New String() {"streammode", "numericmode", "operatingmode", "systemmode", "plcmode"}
        Me.SelectNM.Size = New System.Drawing.Size(238, 20)
        Me.SelectNM.TabIndex = 76
        '
        'SelectSM
        '
        Me.SelectSM.BackColor = System.Drawing.Color.AliceBlue
        Me.SelectSM.ForeColor = System.Drawing.Color.Black
        Me.SelectSM.Location = New System.Drawing.Point(12, 307)
        Me.SelectSM.Name = "SelectSM"
        Me.SelectSM.SearchIndices = New String() {"streammode", "stringmode", "operatingmode", "systemmode", "plcmode", "beltadortags"}
        Me.SelectSM.Size = New System.Drawing.Size(238, 20)
        Me.SelectSM.TabIndex = 74
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(263, 6)
        '
        'AdministrationCycle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1034, 451)
        Me.Controls.Add(Me.BPBTN)
        Me.Controls.Add(Me.SelectBP)
        Me.Controls.Add(Me.NMBTN)
        Me.Controls.Add(Me.SelectNM)
        Me.Controls.Add(Me.SMBTN)
        Me.Controls.Add(Me.SelectSM)
        Me.Controls.Add(Me.cmdAddSniffer)
        Me.Controls.Add(Me.cboSniffers)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lvSniffers)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtWatchdogPrompt)
        Me.Controls.Add(Me.lblWatchdogPrompt)
        Me.Controls.Add(Me.cmdAddAutoStart)
        Me.Controls.Add(Me.cmdAddWatchdog)
        Me.Controls.Add(Me.cboAutoStart)
        Me.Controls.Add(Me.cboWatchdog)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lvSelectedAutostarts)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lvSelectedWatchdog)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtStartCycleIdentity)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdAddField)
        Me.Controls.Add(Me.cmdDeleteField)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lvCycle)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AdministrationCycle"
        Me.Text = "Cycle Administration"
        Me.mnuCycle.ResumeLayout(False)
        Me.mnuWatchdog.ResumeLayout(False)
        Me.mnuSniffers.ResumeLayout(False)
        Me.mnuAutoStarts.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAddField As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteField As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvCycle As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStartCycleIdentity As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents mnuCycle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddCycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AsdfToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteCycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lvSelectedWatchdog As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cboWatchdog As System.Windows.Forms.ComboBox
    Friend WithEvents mnuWatchdog As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveRuleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdAddWatchdog As System.Windows.Forms.Button
    Friend WithEvents Action As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtWatchdogPrompt As System.Windows.Forms.TextBox
    Friend WithEvents lblWatchdogPrompt As System.Windows.Forms.Label
    Friend WithEvents cmdAddSniffer As System.Windows.Forms.Button
    Friend WithEvents cboSniffers As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lvSniffers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents mnuSniffers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRemoveSniffer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lvSelectedAutostarts As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboAutoStart As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAddAutoStart As System.Windows.Forms.Button
    Friend WithEvents mnuAutoStarts As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveThisAutoStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectSM As AlveZa.Controls.AutoFillTextBox
    Friend WithEvents SMBTN As System.Windows.Forms.Button
    Friend WithEvents NMBTN As System.Windows.Forms.Button
    Friend WithEvents SelectNM As AlveZa.Controls.AutoFillTextBox
    Friend WithEvents BPBTN As System.Windows.Forms.Button
    Friend WithEvents SelectBP As AlveZa.Controls.AutoFillTextBox
    Friend WithEvents AddPromptBeforeReprocessingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
