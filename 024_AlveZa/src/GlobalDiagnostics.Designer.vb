<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GlobalDiagnostics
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvOtherIP = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuPing = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PingInCommandWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ARPInCommandWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TraceRouteInCommandWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lvPLC = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lvThisComputerAddress = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMachineName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtIPConfig = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtARP = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.txtNetstat = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdCMD = New System.Windows.Forms.Button()
        Me.OpenElevatedWindowButton = New System.Windows.Forms.Button()
        Me.cboDomains = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.OpenSetIpUtilityButton = New System.Windows.Forms.Button()
        Me.MobileQrBox = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.mnuPing.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.MobileQrBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(16, 15)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1011, 724)
        Me.TabControl1.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvOtherIP)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.lvPLC)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.lvThisComputerAddress)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.lblMachineName)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(1003, 695)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "IP Addresses"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvOtherIP
        '
        Me.lvOtherIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lvOtherIP.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lvOtherIP.ContextMenuStrip = Me.mnuPing
        Me.lvOtherIP.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvOtherIP.FullRowSelect = True
        Me.lvOtherIP.HideSelection = False
        Me.lvOtherIP.Location = New System.Drawing.Point(8, 478)
        Me.lvOtherIP.Margin = New System.Windows.Forms.Padding(4)
        Me.lvOtherIP.Name = "lvOtherIP"
        Me.lvOtherIP.Size = New System.Drawing.Size(983, 206)
        Me.lvOtherIP.TabIndex = 17
        Me.lvOtherIP.UseCompatibleStateImageBehavior = False
        Me.lvOtherIP.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Description"
        Me.ColumnHeader6.Width = 248
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Address"
        Me.ColumnHeader7.Width = 218
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Ping"
        Me.ColumnHeader8.Width = 207
        '
        'mnuPing
        '
        Me.mnuPing.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuPing.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PingInCommandWindowToolStripMenuItem, Me.ARPInCommandWindowToolStripMenuItem, Me.TraceRouteInCommandWindowToolStripMenuItem})
        Me.mnuPing.Name = "mnuPing"
        Me.mnuPing.Size = New System.Drawing.Size(305, 76)
        '
        'PingInCommandWindowToolStripMenuItem
        '
        Me.PingInCommandWindowToolStripMenuItem.Name = "PingInCommandWindowToolStripMenuItem"
        Me.PingInCommandWindowToolStripMenuItem.Size = New System.Drawing.Size(304, 24)
        Me.PingInCommandWindowToolStripMenuItem.Text = "Ping in Command Window"
        '
        'ARPInCommandWindowToolStripMenuItem
        '
        Me.ARPInCommandWindowToolStripMenuItem.Name = "ARPInCommandWindowToolStripMenuItem"
        Me.ARPInCommandWindowToolStripMenuItem.Size = New System.Drawing.Size(304, 24)
        Me.ARPInCommandWindowToolStripMenuItem.Text = "ARP in Command Window"
        '
        'TraceRouteInCommandWindowToolStripMenuItem
        '
        Me.TraceRouteInCommandWindowToolStripMenuItem.Name = "TraceRouteInCommandWindowToolStripMenuItem"
        Me.TraceRouteInCommandWindowToolStripMenuItem.Size = New System.Drawing.Size(304, 24)
        Me.TraceRouteInCommandWindowToolStripMenuItem.Text = "Trace Route in Command Window"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 450)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 24)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Other Addresses"
        '
        'lvPLC
        '
        Me.lvPLC.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lvPLC.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvPLC.ContextMenuStrip = Me.mnuPing
        Me.lvPLC.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvPLC.FullRowSelect = True
        Me.lvPLC.HideSelection = False
        Me.lvPLC.Location = New System.Drawing.Point(8, 298)
        Me.lvPLC.Margin = New System.Windows.Forms.Padding(4)
        Me.lvPLC.Name = "lvPLC"
        Me.lvPLC.Size = New System.Drawing.Size(983, 148)
        Me.lvPLC.TabIndex = 15
        Me.lvPLC.UseCompatibleStateImageBehavior = False
        Me.lvPLC.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 248
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Address"
        Me.ColumnHeader3.Width = 218
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Ping"
        Me.ColumnHeader4.Width = 207
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 271)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "PLC Addresses"
        '
        'lvThisComputerAddress
        '
        Me.lvThisComputerAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lvThisComputerAddress.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader5})
        Me.lvThisComputerAddress.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvThisComputerAddress.FullRowSelect = True
        Me.lvThisComputerAddress.HideSelection = False
        Me.lvThisComputerAddress.Location = New System.Drawing.Point(8, 91)
        Me.lvThisComputerAddress.Margin = New System.Windows.Forms.Padding(4)
        Me.lvThisComputerAddress.Name = "lvThisComputerAddress"
        Me.lvThisComputerAddress.Size = New System.Drawing.Size(983, 175)
        Me.lvThisComputerAddress.TabIndex = 13
        Me.lvThisComputerAddress.UseCompatibleStateImageBehavior = False
        Me.lvThisComputerAddress.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Address"
        Me.ColumnHeader1.Width = 449
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "IP Version"
        Me.ColumnHeader5.Width = 211
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(332, 24)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "I.P. Addresses of This Computer"
        '
        'lblMachineName
        '
        Me.lblMachineName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMachineName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMachineName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMachineName.Location = New System.Drawing.Point(8, 28)
        Me.lblMachineName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMachineName.Name = "lblMachineName"
        Me.lblMachineName.Size = New System.Drawing.Size(984, 32)
        Me.lblMachineName.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Machine Name"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtIPConfig)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(1003, 695)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "IP Config"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtIPConfig
        '
        Me.txtIPConfig.BackColor = System.Drawing.SystemColors.MenuText
        Me.txtIPConfig.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIPConfig.ForeColor = System.Drawing.Color.White
        Me.txtIPConfig.Location = New System.Drawing.Point(8, 32)
        Me.txtIPConfig.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIPConfig.Multiline = True
        Me.txtIPConfig.Name = "txtIPConfig"
        Me.txtIPConfig.ReadOnly = True
        Me.txtIPConfig.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtIPConfig.Size = New System.Drawing.Size(983, 651)
        Me.txtIPConfig.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Console IPConfig /all"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtARP)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Size = New System.Drawing.Size(1003, 695)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "ARP"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'txtARP
        '
        Me.txtARP.BackColor = System.Drawing.SystemColors.MenuText
        Me.txtARP.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtARP.ForeColor = System.Drawing.Color.White
        Me.txtARP.Location = New System.Drawing.Point(8, 32)
        Me.txtARP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtARP.Multiline = True
        Me.txtARP.Name = "txtARP"
        Me.txtARP.ReadOnly = True
        Me.txtARP.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtARP.Size = New System.Drawing.Size(983, 651)
        Me.txtARP.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 4)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(155, 24)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Console arp -a"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.txtNetstat)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Size = New System.Drawing.Size(1003, 695)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Netstat"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'txtNetstat
        '
        Me.txtNetstat.BackColor = System.Drawing.SystemColors.MenuText
        Me.txtNetstat.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNetstat.ForeColor = System.Drawing.Color.White
        Me.txtNetstat.Location = New System.Drawing.Point(8, 32)
        Me.txtNetstat.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNetstat.Multiline = True
        Me.txtNetstat.Name = "txtNetstat"
        Me.txtNetstat.ReadOnly = True
        Me.txtNetstat.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtNetstat.Size = New System.Drawing.Size(983, 651)
        Me.txtNetstat.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 4)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(215, 24)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Console netstat -f -o"
        '
        'cmdCMD
        '
        Me.cmdCMD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCMD.Location = New System.Drawing.Point(16, 746)
        Me.cmdCMD.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCMD.Name = "cmdCMD"
        Me.cmdCMD.Size = New System.Drawing.Size(248, 46)
        Me.cmdCMD.TabIndex = 13
        Me.cmdCMD.Text = "Open Command Window"
        Me.cmdCMD.UseVisualStyleBackColor = True
        '
        'OpenElevatedWindowButton
        '
        Me.OpenElevatedWindowButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenElevatedWindowButton.Location = New System.Drawing.Point(16, 799)
        Me.OpenElevatedWindowButton.Margin = New System.Windows.Forms.Padding(4)
        Me.OpenElevatedWindowButton.Name = "OpenElevatedWindowButton"
        Me.OpenElevatedWindowButton.Size = New System.Drawing.Size(248, 46)
        Me.OpenElevatedWindowButton.TabIndex = 14
        Me.OpenElevatedWindowButton.Text = "Open Elevated Window"
        Me.OpenElevatedWindowButton.UseVisualStyleBackColor = True
        '
        'cboDomains
        '
        Me.cboDomains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomains.FormattingEnabled = True
        Me.cboDomains.Location = New System.Drawing.Point(272, 767)
        Me.cboDomains.Margin = New System.Windows.Forms.Padding(4)
        Me.cboDomains.Name = "cboDomains"
        Me.cboDomains.Size = New System.Drawing.Size(341, 24)
        Me.cboDomains.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(273, 747)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(121, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Available Domains"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(272, 796)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "User Name"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(272, 817)
        Me.txtUserName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(341, 22)
        Me.txtUserName.TabIndex = 18
        '
        'OpenSetIpUtilityButton
        '
        Me.OpenSetIpUtilityButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenSetIpUtilityButton.Location = New System.Drawing.Point(16, 852)
        Me.OpenSetIpUtilityButton.Margin = New System.Windows.Forms.Padding(4)
        Me.OpenSetIpUtilityButton.Name = "OpenSetIpUtilityButton"
        Me.OpenSetIpUtilityButton.Size = New System.Drawing.Size(248, 46)
        Me.OpenSetIpUtilityButton.TabIndex = 19
        Me.OpenSetIpUtilityButton.Text = "Open Set IP Utility"
        Me.OpenSetIpUtilityButton.UseVisualStyleBackColor = True
        '
        'MobileQrBox
        '
        Me.MobileQrBox.Location = New System.Drawing.Point(815, 774)
        Me.MobileQrBox.Name = "MobileQrBox"
        Me.MobileQrBox.Size = New System.Drawing.Size(133, 133)
        Me.MobileQrBox.TabIndex = 20
        Me.MobileQrBox.TabStop = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(750, 740)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(281, 32)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Add to Beltador Mobile"
        '
        'GlobalDiagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1043, 919)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MobileQrBox)
        Me.Controls.Add(Me.OpenSetIpUtilityButton)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboDomains)
        Me.Controls.Add(Me.OpenElevatedWindowButton)
        Me.Controls.Add(Me.cmdCMD)
        Me.Controls.Add(Me.TabControl1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "GlobalDiagnostics"
        Me.Text = "GlobalDiagnostics"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.mnuPing.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.MobileQrBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lvOtherIP As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lvPLC As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lvThisComputerAddress As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMachineName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtIPConfig As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtARP As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents mnuPing As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PingInCommandWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdCMD As System.Windows.Forms.Button
    Friend WithEvents ARPInCommandWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TraceRouteInCommandWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents txtNetstat As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents OpenElevatedWindowButton As Button
    Friend WithEvents cboDomains As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtUserName As TextBox
    Friend WithEvents OpenSetIpUtilityButton As Button
    Friend WithEvents MobileQrBox As PictureBox
    Friend WithEvents Label10 As Label
End Class
