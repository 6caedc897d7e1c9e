<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailConfigForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MailConfigForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnAddUpdate = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tbFromAddress = New System.Windows.Forms.TextBox()
        Me.FromLabel = New System.Windows.Forms.Label()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.tbUsername = New System.Windows.Forms.TextBox()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.tbServerPort = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.tbServerHost = New System.Windows.Forms.TextBox()
        Me.HostLabel = New System.Windows.Forms.Label()
        Me.tbServerName = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MailServersListView = New System.Windows.Forms.ListView()
        Me.NameCoulmn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DefaultColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.AddressDeleteButton = New System.Windows.Forms.Button()
        Me.AddressAddButton = New System.Windows.Forms.Button()
        Me.NewAddressTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupDeleteButton = New System.Windows.Forms.Button()
        Me.GroupAddButton = New System.Windows.Forms.Button()
        Me.NewGroupTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbAddresses = New System.Windows.Forms.ListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lbAddressGroups = New System.Windows.Forms.ListBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GlobalFooterBaseTB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GlobalSubjectTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GlobalSendToTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GlobalMachineTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GlobalCompanyTB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GlobalSave = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.TabControl1.Size = New System.Drawing.Size(598, 362)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ErrorLabel)
        Me.TabPage1.Controls.Add(Me.btnDelete)
        Me.TabPage1.Controls.Add(Me.btnTest)
        Me.TabPage1.Controls.Add(Me.btnAddUpdate)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.MailServersListView)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(590, 336)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Servers"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Location = New System.Drawing.Point(381, 304)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(203, 23)
        Me.ErrorLabel.TabIndex = 9
        Me.ErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(303, 304)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.TabStop = False
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(391, 278)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(75, 23)
        Me.btnTest.TabIndex = 7
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'btnAddUpdate
        '
        Me.btnAddUpdate.Location = New System.Drawing.Point(506, 277)
        Me.btnAddUpdate.Name = "btnAddUpdate"
        Me.btnAddUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnAddUpdate.TabIndex = 8
        Me.btnAddUpdate.Text = "Add/Update"
        Me.btnAddUpdate.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tbFromAddress)
        Me.Panel1.Controls.Add(Me.FromLabel)
        Me.Panel1.Controls.Add(Me.tbPassword)
        Me.Panel1.Controls.Add(Me.PasswordLabel)
        Me.Panel1.Controls.Add(Me.tbUsername)
        Me.Panel1.Controls.Add(Me.UserNameLabel)
        Me.Panel1.Controls.Add(Me.tbServerPort)
        Me.Panel1.Controls.Add(Me.PortLabel)
        Me.Panel1.Controls.Add(Me.tbServerHost)
        Me.Panel1.Controls.Add(Me.HostLabel)
        Me.Panel1.Controls.Add(Me.tbServerName)
        Me.Panel1.Controls.Add(Me.NameLabel)
        Me.Panel1.Location = New System.Drawing.Point(384, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 252)
        Me.Panel1.TabIndex = 5
        '
        'tbFromAddress
        '
        Me.tbFromAddress.Location = New System.Drawing.Point(7, 221)
        Me.tbFromAddress.Name = "tbFromAddress"
        Me.tbFromAddress.Size = New System.Drawing.Size(190, 20)
        Me.tbFromAddress.TabIndex = 6
        '
        'FromLabel
        '
        Me.FromLabel.AutoSize = True
        Me.FromLabel.Location = New System.Drawing.Point(4, 204)
        Me.FromLabel.Name = "FromLabel"
        Me.FromLabel.Size = New System.Drawing.Size(74, 13)
        Me.FromLabel.TabIndex = 10
        Me.FromLabel.Text = "From Address:"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(7, 181)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(190, 20)
        Me.tbPassword.TabIndex = 5
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(4, 164)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 8
        Me.PasswordLabel.Text = "Password:"
        '
        'tbUsername
        '
        Me.tbUsername.Location = New System.Drawing.Point(7, 141)
        Me.tbUsername.Name = "tbUsername"
        Me.tbUsername.Size = New System.Drawing.Size(190, 20)
        Me.tbUsername.TabIndex = 4
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(4, 124)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 6
        Me.UserNameLabel.Text = "User Name:"
        '
        'tbServerPort
        '
        Me.tbServerPort.Location = New System.Drawing.Point(7, 101)
        Me.tbServerPort.Name = "tbServerPort"
        Me.tbServerPort.Size = New System.Drawing.Size(190, 20)
        Me.tbServerPort.TabIndex = 3
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(4, 84)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(29, 13)
        Me.PortLabel.TabIndex = 4
        Me.PortLabel.Text = "Port:"
        '
        'tbServerHost
        '
        Me.tbServerHost.Location = New System.Drawing.Point(7, 61)
        Me.tbServerHost.Name = "tbServerHost"
        Me.tbServerHost.Size = New System.Drawing.Size(190, 20)
        Me.tbServerHost.TabIndex = 2
        '
        'HostLabel
        '
        Me.HostLabel.AutoSize = True
        Me.HostLabel.Location = New System.Drawing.Point(4, 44)
        Me.HostLabel.Name = "HostLabel"
        Me.HostLabel.Size = New System.Drawing.Size(73, 13)
        Me.HostLabel.TabIndex = 2
        Me.HostLabel.Text = "IP/Hostname:"
        '
        'tbServerName
        '
        Me.tbServerName.Location = New System.Drawing.Point(7, 21)
        Me.tbServerName.Name = "tbServerName"
        Me.tbServerName.Size = New System.Drawing.Size(190, 20)
        Me.tbServerName.TabIndex = 1
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(4, 4)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(38, 13)
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = "Name:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Mail Servers:"
        '
        'MailServersListView
        '
        Me.MailServersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameCoulmn, Me.StatusColumn, Me.DefaultColumn})
        Me.MailServersListView.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailServersListView.FullRowSelect = True
        Me.MailServersListView.HideSelection = False
        Me.MailServersListView.Location = New System.Drawing.Point(9, 19)
        Me.MailServersListView.MultiSelect = False
        Me.MailServersListView.Name = "MailServersListView"
        Me.MailServersListView.Size = New System.Drawing.Size(369, 282)
        Me.MailServersListView.TabIndex = 3
        Me.MailServersListView.UseCompatibleStateImageBehavior = False
        Me.MailServersListView.View = System.Windows.Forms.View.Details
        '
        'NameCoulmn
        '
        Me.NameCoulmn.Text = "Name"
        Me.NameCoulmn.Width = 218
        '
        'StatusColumn
        '
        Me.StatusColumn.Text = "Status"
        Me.StatusColumn.Width = 87
        '
        'DefaultColumn
        '
        Me.DefaultColumn.Text = "Default"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.AddressDeleteButton)
        Me.TabPage2.Controls.Add(Me.AddressAddButton)
        Me.TabPage2.Controls.Add(Me.NewAddressTextBox)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.GroupDeleteButton)
        Me.TabPage2.Controls.Add(Me.GroupAddButton)
        Me.TabPage2.Controls.Add(Me.NewGroupTextBox)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.lbAddresses)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.lbAddressGroups)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(590, 336)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Address Groups"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'AddressDeleteButton
        '
        Me.AddressDeleteButton.Location = New System.Drawing.Point(506, 264)
        Me.AddressDeleteButton.Name = "AddressDeleteButton"
        Me.AddressDeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.AddressDeleteButton.TabIndex = 12
        Me.AddressDeleteButton.TabStop = False
        Me.AddressDeleteButton.Text = "Remove"
        Me.AddressDeleteButton.UseVisualStyleBackColor = True
        '
        'AddressAddButton
        '
        Me.AddressAddButton.Location = New System.Drawing.Point(299, 265)
        Me.AddressAddButton.Name = "AddressAddButton"
        Me.AddressAddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddressAddButton.TabIndex = 5
        Me.AddressAddButton.Text = "Add"
        Me.AddressAddButton.UseVisualStyleBackColor = True
        '
        'NewAddressTextBox
        '
        Me.NewAddressTextBox.Location = New System.Drawing.Point(375, 239)
        Me.NewAddressTextBox.Name = "NewAddressTextBox"
        Me.NewAddressTextBox.Size = New System.Drawing.Size(209, 20)
        Me.NewAddressTextBox.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(296, 239)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "New Address:"
        '
        'GroupDeleteButton
        '
        Me.GroupDeleteButton.Location = New System.Drawing.Point(217, 309)
        Me.GroupDeleteButton.Name = "GroupDeleteButton"
        Me.GroupDeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.GroupDeleteButton.TabIndex = 8
        Me.GroupDeleteButton.TabStop = False
        Me.GroupDeleteButton.Text = "Delete"
        Me.GroupDeleteButton.UseVisualStyleBackColor = True
        '
        'GroupAddButton
        '
        Me.GroupAddButton.Location = New System.Drawing.Point(10, 310)
        Me.GroupAddButton.Name = "GroupAddButton"
        Me.GroupAddButton.Size = New System.Drawing.Size(75, 23)
        Me.GroupAddButton.TabIndex = 2
        Me.GroupAddButton.Text = "Add"
        Me.GroupAddButton.UseVisualStyleBackColor = True
        '
        'NewGroupTextBox
        '
        Me.NewGroupTextBox.Location = New System.Drawing.Point(78, 284)
        Me.NewGroupTextBox.Name = "NewGroupTextBox"
        Me.NewGroupTextBox.Size = New System.Drawing.Size(215, 20)
        Me.NewGroupTextBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 284)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "New Group:"
        '
        'lbAddresses
        '
        Me.lbAddresses.FormattingEnabled = True
        Me.lbAddresses.Location = New System.Drawing.Point(299, 24)
        Me.lbAddresses.Name = "lbAddresses"
        Me.lbAddresses.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbAddresses.Size = New System.Drawing.Size(285, 212)
        Me.lbAddresses.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(296, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Addresses:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Address Groups:"
        '
        'lbAddressGroups
        '
        Me.lbAddressGroups.FormattingEnabled = True
        Me.lbAddressGroups.Location = New System.Drawing.Point(10, 23)
        Me.lbAddressGroups.Name = "lbAddressGroups"
        Me.lbAddressGroups.Size = New System.Drawing.Size(283, 251)
        Me.lbAddressGroups.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GlobalFooterBaseTB)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.GlobalSubjectTB)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.GlobalSendToTB)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.GlobalMachineTB)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.GlobalCompanyTB)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.GlobalSave)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(590, 336)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Global Mail Settings"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GlobalFooterBaseTB
        '
        Me.GlobalFooterBaseTB.Location = New System.Drawing.Point(10, 184)
        Me.GlobalFooterBaseTB.Multiline = True
        Me.GlobalFooterBaseTB.Name = "GlobalFooterBaseTB"
        Me.GlobalFooterBaseTB.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.GlobalFooterBaseTB.Size = New System.Drawing.Size(574, 117)
        Me.GlobalFooterBaseTB.TabIndex = 10
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 167)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Footer Base:"
        '
        'GlobalSubjectTB
        '
        Me.GlobalSubjectTB.Location = New System.Drawing.Point(10, 144)
        Me.GlobalSubjectTB.Name = "GlobalSubjectTB"
        Me.GlobalSubjectTB.Size = New System.Drawing.Size(574, 20)
        Me.GlobalSubjectTB.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 127)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Subject Base:"
        '
        'GlobalSendToTB
        '
        Me.GlobalSendToTB.Location = New System.Drawing.Point(10, 104)
        Me.GlobalSendToTB.Name = "GlobalSendToTB"
        Me.GlobalSendToTB.Size = New System.Drawing.Size(574, 20)
        Me.GlobalSendToTB.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(293, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Default Send To (all messages will always be sent here also):"
        '
        'GlobalMachineTB
        '
        Me.GlobalMachineTB.Location = New System.Drawing.Point(10, 64)
        Me.GlobalMachineTB.Name = "GlobalMachineTB"
        Me.GlobalMachineTB.Size = New System.Drawing.Size(574, 20)
        Me.GlobalMachineTB.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Machine:"
        '
        'GlobalCompanyTB
        '
        Me.GlobalCompanyTB.Location = New System.Drawing.Point(10, 24)
        Me.GlobalCompanyTB.Name = "GlobalCompanyTB"
        Me.GlobalCompanyTB.Size = New System.Drawing.Size(574, 20)
        Me.GlobalCompanyTB.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Company:"
        '
        'GlobalSave
        '
        Me.GlobalSave.Location = New System.Drawing.Point(509, 307)
        Me.GlobalSave.Name = "GlobalSave"
        Me.GlobalSave.Size = New System.Drawing.Size(75, 23)
        Me.GlobalSave.TabIndex = 0
        Me.GlobalSave.Text = "Save"
        Me.GlobalSave.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Location = New System.Drawing.Point(535, 380)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 4
        Me.btnDone.Text = "Apply"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(454, 380)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'MailConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 409)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MailConfigForm"
        Me.Text = "Mail Configuration"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnAddUpdate As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tbFromAddress As System.Windows.Forms.TextBox
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents tbUsername As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents tbServerPort As System.Windows.Forms.TextBox
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents tbServerHost As System.Windows.Forms.TextBox
    Friend WithEvents HostLabel As System.Windows.Forms.Label
    Friend WithEvents tbServerName As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MailServersListView As System.Windows.Forms.ListView
    Friend WithEvents NameCoulmn As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents DefaultColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lbAddresses As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lbAddressGroups As System.Windows.Forms.ListBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents AddressDeleteButton As System.Windows.Forms.Button
    Friend WithEvents AddressAddButton As System.Windows.Forms.Button
    Friend WithEvents NewAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupDeleteButton As System.Windows.Forms.Button
    Friend WithEvents GroupAddButton As System.Windows.Forms.Button
    Friend WithEvents NewGroupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GlobalSave As System.Windows.Forms.Button
    Friend WithEvents GlobalMachineTB As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GlobalCompanyTB As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GlobalSubjectTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GlobalSendToTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GlobalFooterBaseTB As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
