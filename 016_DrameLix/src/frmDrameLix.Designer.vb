<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDrameLix
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            If Me.InvokeRequired Then
                Me.Invoke(New Action(Sub() MyBase.Dispose(disposing)))
            Else
                MyBase.Dispose(disposing)
            End If
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDrameLix))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.LicensingInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataSourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RulesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecurityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbActivityLog = New System.Windows.Forms.RichTextBox()
        Me.lDataSourceListViewLabel = New System.Windows.Forms.Label()
        Me.lActivityLogLabel = New System.Windows.Forms.Label()
        Me.lvActivityLog = New System.Windows.Forms.ListView()
        Me.Time = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Message = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DataSourcePLCValueMonitor1 = New DataSourcePLCValueMonitor()
        Me.lvDataSources = New DoubleBufferedListView()
        Me.DataSourceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Active = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Connected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AliasesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ConfigurationToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(754, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoginToolStripMenuItem, Me.LogToolStripMenuItem, Me.ToolStripSeparator1, Me.DisableToolStripMenuItem, Me.ToolStripSeparator2, Me.LicensingInformationToolStripMenuItem, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.FileToolStripMenuItem.Text = "System"
        '
        'LoginToolStripMenuItem
        '
        Me.LoginToolStripMenuItem.Name = "LoginToolStripMenuItem"
        Me.LoginToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.LoginToolStripMenuItem.Text = "Login"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.Enabled = False
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.LogToolStripMenuItem.Text = "Log Out"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'DisableToolStripMenuItem
        '
        Me.DisableToolStripMenuItem.Name = "DisableToolStripMenuItem"
        Me.DisableToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.DisableToolStripMenuItem.Text = "Disable "
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(187, 6)
        '
        'LicensingInformationToolStripMenuItem
        '
        Me.LicensingInformationToolStripMenuItem.Name = "LicensingInformationToolStripMenuItem"
        Me.LicensingInformationToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.LicensingInformationToolStripMenuItem.Text = "Licensing Information"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(187, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MailToolStripMenuItem, Me.DataSourcesToolStripMenuItem, Me.RulesToolStripMenuItem, Me.SecurityToolStripMenuItem, Me.AliasesToolStripMenuItem})
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(93, 20)
        Me.ConfigurationToolStripMenuItem.Text = "Configuration"
        '
        'MailToolStripMenuItem
        '
        Me.MailToolStripMenuItem.Name = "MailToolStripMenuItem"
        Me.MailToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.MailToolStripMenuItem.Text = "Mail"
        '
        'DataSourcesToolStripMenuItem
        '
        Me.DataSourcesToolStripMenuItem.Name = "DataSourcesToolStripMenuItem"
        Me.DataSourcesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DataSourcesToolStripMenuItem.Text = "Data Sources"
        '
        'RulesToolStripMenuItem
        '
        Me.RulesToolStripMenuItem.Name = "RulesToolStripMenuItem"
        Me.RulesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.RulesToolStripMenuItem.Text = "Rules"
        '
        'SecurityToolStripMenuItem
        '
        Me.SecurityToolStripMenuItem.Name = "SecurityToolStripMenuItem"
        Me.SecurityToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SecurityToolStripMenuItem.Text = "Security"
        '
        'tbActivityLog
        '
        Me.tbActivityLog.Location = New System.Drawing.Point(12, 366)
        Me.tbActivityLog.Name = "tbActivityLog"
        Me.tbActivityLog.ReadOnly = True
        Me.tbActivityLog.Size = New System.Drawing.Size(730, 292)
        Me.tbActivityLog.TabIndex = 2
        Me.tbActivityLog.Text = ""
        '
        'lDataSourceListViewLabel
        '
        Me.lDataSourceListViewLabel.AutoSize = True
        Me.lDataSourceListViewLabel.Location = New System.Drawing.Point(13, 33)
        Me.lDataSourceListViewLabel.Name = "lDataSourceListViewLabel"
        Me.lDataSourceListViewLabel.Size = New System.Drawing.Size(75, 13)
        Me.lDataSourceListViewLabel.TabIndex = 3
        Me.lDataSourceListViewLabel.Text = "Data Sources:"
        '
        'lActivityLogLabel
        '
        Me.lActivityLogLabel.AutoSize = True
        Me.lActivityLogLabel.Location = New System.Drawing.Point(9, 347)
        Me.lActivityLogLabel.Name = "lActivityLogLabel"
        Me.lActivityLogLabel.Size = New System.Drawing.Size(68, 13)
        Me.lActivityLogLabel.TabIndex = 4
        Me.lActivityLogLabel.Text = "Activity Log: "
        '
        'lvActivityLog
        '
        Me.lvActivityLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Time, Me.Message})
        Me.lvActivityLog.FullRowSelect = True
        Me.lvActivityLog.GridLines = True
        Me.lvActivityLog.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvActivityLog.HideSelection = False
        Me.lvActivityLog.Location = New System.Drawing.Point(12, 366)
        Me.lvActivityLog.MultiSelect = False
        Me.lvActivityLog.Name = "lvActivityLog"
        Me.lvActivityLog.Size = New System.Drawing.Size(730, 292)
        Me.lvActivityLog.TabIndex = 8
        Me.lvActivityLog.UseCompatibleStateImageBehavior = False
        Me.lvActivityLog.View = System.Windows.Forms.View.Details
        '
        'Time
        '
        Me.Time.Text = "Time"
        Me.Time.Width = 119
        '
        'Message
        '
        Me.Message.Text = "Message"
        Me.Message.Width = 607
        '
        'DataSourcePLCValueMonitor1
        '
        Me.DataSourcePLCValueMonitor1.DataSource = Nothing
        Me.DataSourcePLCValueMonitor1.Location = New System.Drawing.Point(352, 52)
        Me.DataSourcePLCValueMonitor1.Name = "DataSourcePLCValueMonitor1"
        Me.DataSourcePLCValueMonitor1.Size = New System.Drawing.Size(390, 292)
        Me.DataSourcePLCValueMonitor1.TabIndex = 7
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DataSourceName, Me.Active, Me.Connected})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HideSelection = False
        Me.lvDataSources.Location = New System.Drawing.Point(12, 52)
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.Size = New System.Drawing.Size(334, 292)
        Me.lvDataSources.TabIndex = 0
        Me.lvDataSources.UseCompatibleStateImageBehavior = False
        Me.lvDataSources.View = System.Windows.Forms.View.Details
        '
        'DataSourceName
        '
        Me.DataSourceName.Text = "DataSource Name:"
        Me.DataSourceName.Width = 210
        '
        'Active
        '
        Me.Active.Text = "Active"
        Me.Active.Width = 50
        '
        'Connected
        '
        Me.Connected.Text = "Connected"
        Me.Connected.Width = 70
        '
        'AliasesToolStripMenuItem
        '
        Me.AliasesToolStripMenuItem.Name = "AliasesToolStripMenuItem"
        Me.AliasesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AliasesToolStripMenuItem.Text = "Aliases"
        '
        'frmDrameLix
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 666)
        Me.Controls.Add(Me.lvActivityLog)
        Me.Controls.Add(Me.DataSourcePLCValueMonitor1)
        Me.Controls.Add(Me.lActivityLogLabel)
        Me.Controls.Add(Me.lDataSourceListViewLabel)
        Me.Controls.Add(Me.tbActivityLog)
        Me.Controls.Add(Me.lvDataSources)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmDrameLix"
        Me.Text = "DrameLix"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvDataSources As DoubleBufferedListView
    Friend WithEvents DataSourceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Active As System.Windows.Forms.ColumnHeader
    Friend WithEvents Connected As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbActivityLog As System.Windows.Forms.RichTextBox
    Friend WithEvents lDataSourceListViewLabel As System.Windows.Forms.Label
    Friend WithEvents lActivityLogLabel As System.Windows.Forms.Label
    Friend WithEvents DataSourcePLCValueMonitor1 As DataSourcePLCValueMonitor
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataSourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RulesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecurityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DisableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicensingInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lvActivityLog As System.Windows.Forms.ListView
    Friend WithEvents Time As System.Windows.Forms.ColumnHeader
    Friend WithEvents Message As System.Windows.Forms.ColumnHeader
    Friend WithEvents AliasesToolStripMenuItem As ToolStripMenuItem
End Class
