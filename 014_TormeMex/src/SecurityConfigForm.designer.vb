<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecurityConfigForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SecurityConfigForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Users_ErrorLabel = New System.Windows.Forms.Label()
        Me.Users_UpdateButton = New System.Windows.Forms.Button()
        Me.Users_AddNewButton = New System.Windows.Forms.Button()
        Me.Users_RemoveButton = New System.Windows.Forms.Button()
        Me.Users_UsersListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UpdateUserPanel = New System.Windows.Forms.Panel()
        Me.Users_UpdateDescriptorSubmit = New System.Windows.Forms.Button()
        Me.UpdateDescriptorTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Users_UpdateUserNameSubmit = New System.Windows.Forms.Button()
        Me.Users_UpdateUserPasswordSubmit = New System.Windows.Forms.Button()
        Me.UpdateUserAdminErrorLabel = New System.Windows.Forms.Label()
        Me.Users_UpdateUserAdminCB = New System.Windows.Forms.CheckBox()
        Me.Users_UpdateUserAdminSubmit = New System.Windows.Forms.Button()
        Me.UpdateUserPasswordErrorLabel = New System.Windows.Forms.Label()
        Me.UpdateUserNameErrorLabel = New System.Windows.Forms.Label()
        Me.UpdateUserPasswordTB1 = New System.Windows.Forms.TextBox()
        Me.UpdateUserPasswordTB2 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.UpdateUsernameTB = New System.Windows.Forms.TextBox()
        Me.UpdateHeaderLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NewUserPanel = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NewUserDescriptorTB = New System.Windows.Forms.TextBox()
        Me.NewUserAdminErrorLabel = New System.Windows.Forms.Label()
        Me.Users_NewUserAdminCB = New System.Windows.Forms.CheckBox()
        Me.Users_NewUserCreateButton = New System.Windows.Forms.Button()
        Me.NewUserPasswordErrorLabel = New System.Windows.Forms.Label()
        Me.NewUsernameErrorLabel = New System.Windows.Forms.Label()
        Me.NewUserPasswordTB1 = New System.Windows.Forms.TextBox()
        Me.NewUserPasswordTB2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NewUserNameTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.AddUserToGroup = New System.Windows.Forms.Button()
        Me.DeleteGroupButton = New System.Windows.Forms.Button()
        Me.AddNewGroupButton = New System.Windows.Forms.Button()
        Me.NewGroupNameTB = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.RemoveGroupFromUserButton = New System.Windows.Forms.Button()
        Me.AllGroupsList = New System.Windows.Forms.ListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CurrentGroupsLabel = New System.Windows.Forms.Label()
        Me.SelectedUsersGroupsList = New System.Windows.Forms.ListBox()
        Me.Groups_UsersListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GiveAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.Permissions_SaveButton = New System.Windows.Forms.Button()
        Me.Permissions_PermissionsLabel = New System.Windows.Forms.Label()
        Me.GroupsListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Permissions_UsersListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PermissionsListView = New AlveZa.AdvancedListView()
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.UpdateUserPanel.SuspendLayout()
        Me.NewUserPanel.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(13, 13)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(655, 550)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Users_ErrorLabel)
        Me.TabPage1.Controls.Add(Me.Users_UpdateButton)
        Me.TabPage1.Controls.Add(Me.Users_AddNewButton)
        Me.TabPage1.Controls.Add(Me.Users_RemoveButton)
        Me.TabPage1.Controls.Add(Me.Users_UsersListView)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.UpdateUserPanel)
        Me.TabPage1.Controls.Add(Me.NewUserPanel)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(647, 524)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Users"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Users_ErrorLabel
        '
        Me.Users_ErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_ErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.Users_ErrorLabel.Location = New System.Drawing.Point(6, 493)
        Me.Users_ErrorLabel.Name = "Users_ErrorLabel"
        Me.Users_ErrorLabel.Size = New System.Drawing.Size(635, 23)
        Me.Users_ErrorLabel.TabIndex = 11
        Me.Users_ErrorLabel.Text = "<Default>"
        Me.Users_ErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Users_UpdateButton
        '
        Me.Users_UpdateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateButton.Location = New System.Drawing.Point(88, 467)
        Me.Users_UpdateButton.Name = "Users_UpdateButton"
        Me.Users_UpdateButton.Size = New System.Drawing.Size(75, 23)
        Me.Users_UpdateButton.TabIndex = 12
        Me.Users_UpdateButton.Text = "Update"
        Me.Users_UpdateButton.UseVisualStyleBackColor = True
        '
        'Users_AddNewButton
        '
        Me.Users_AddNewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Users_AddNewButton.Location = New System.Drawing.Point(7, 467)
        Me.Users_AddNewButton.Name = "Users_AddNewButton"
        Me.Users_AddNewButton.Size = New System.Drawing.Size(75, 23)
        Me.Users_AddNewButton.TabIndex = 11
        Me.Users_AddNewButton.Text = "Add"
        Me.Users_AddNewButton.UseVisualStyleBackColor = True
        '
        'Users_RemoveButton
        '
        Me.Users_RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Users_RemoveButton.Location = New System.Drawing.Point(169, 467)
        Me.Users_RemoveButton.Name = "Users_RemoveButton"
        Me.Users_RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.Users_RemoveButton.TabIndex = 13
        Me.Users_RemoveButton.Text = "Remove"
        Me.Users_RemoveButton.UseVisualStyleBackColor = True
        '
        'Users_UsersListView
        '
        Me.Users_UsersListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Users_UsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.Users_UsersListView.FullRowSelect = True
        Me.Users_UsersListView.HideSelection = False
        Me.Users_UsersListView.Location = New System.Drawing.Point(9, 19)
        Me.Users_UsersListView.MultiSelect = False
        Me.Users_UsersListView.Name = "Users_UsersListView"
        Me.Users_UsersListView.Size = New System.Drawing.Size(237, 438)
        Me.Users_UsersListView.TabIndex = 10
        Me.Users_UsersListView.UseCompatibleStateImageBehavior = False
        Me.Users_UsersListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Username"
        Me.ColumnHeader1.Width = 172
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Is Admin"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Users:"
        '
        'UpdateUserPanel
        '
        Me.UpdateUserPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UpdateUserPanel.Controls.Add(Me.Users_UpdateDescriptorSubmit)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateDescriptorTB)
        Me.UpdateUserPanel.Controls.Add(Me.Label5)
        Me.UpdateUserPanel.Controls.Add(Me.Users_UpdateUserNameSubmit)
        Me.UpdateUserPanel.Controls.Add(Me.Users_UpdateUserPasswordSubmit)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUserAdminErrorLabel)
        Me.UpdateUserPanel.Controls.Add(Me.Users_UpdateUserAdminCB)
        Me.UpdateUserPanel.Controls.Add(Me.Users_UpdateUserAdminSubmit)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUserPasswordErrorLabel)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUserNameErrorLabel)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUserPasswordTB1)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUserPasswordTB2)
        Me.UpdateUserPanel.Controls.Add(Me.Label10)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateUsernameTB)
        Me.UpdateUserPanel.Controls.Add(Me.UpdateHeaderLabel)
        Me.UpdateUserPanel.Controls.Add(Me.Label11)
        Me.UpdateUserPanel.Location = New System.Drawing.Point(294, 23)
        Me.UpdateUserPanel.Name = "UpdateUserPanel"
        Me.UpdateUserPanel.Size = New System.Drawing.Size(282, 438)
        Me.UpdateUserPanel.TabIndex = 6
        '
        'Users_UpdateDescriptorSubmit
        '
        Me.Users_UpdateDescriptorSubmit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateDescriptorSubmit.Location = New System.Drawing.Point(77, 358)
        Me.Users_UpdateDescriptorSubmit.Name = "Users_UpdateDescriptorSubmit"
        Me.Users_UpdateDescriptorSubmit.Size = New System.Drawing.Size(119, 23)
        Me.Users_UpdateDescriptorSubmit.TabIndex = 9
        Me.Users_UpdateDescriptorSubmit.Text = "Update Descriptor"
        Me.Users_UpdateDescriptorSubmit.UseVisualStyleBackColor = True
        '
        'UpdateDescriptorTB
        '
        Me.UpdateDescriptorTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateDescriptorTB.Location = New System.Drawing.Point(3, 336)
        Me.UpdateDescriptorTB.Name = "UpdateDescriptorTB"
        Me.UpdateDescriptorTB.Size = New System.Drawing.Size(272, 20)
        Me.UpdateDescriptorTB.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 320)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Descriptor:"
        '
        'Users_UpdateUserNameSubmit
        '
        Me.Users_UpdateUserNameSubmit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateUserNameSubmit.Location = New System.Drawing.Point(77, 94)
        Me.Users_UpdateUserNameSubmit.Name = "Users_UpdateUserNameSubmit"
        Me.Users_UpdateUserNameSubmit.Size = New System.Drawing.Size(119, 23)
        Me.Users_UpdateUserNameSubmit.TabIndex = 2
        Me.Users_UpdateUserNameSubmit.Text = "Update Username"
        Me.Users_UpdateUserNameSubmit.UseVisualStyleBackColor = True
        '
        'Users_UpdateUserPasswordSubmit
        '
        Me.Users_UpdateUserPasswordSubmit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateUserPasswordSubmit.Location = New System.Drawing.Point(77, 215)
        Me.Users_UpdateUserPasswordSubmit.Name = "Users_UpdateUserPasswordSubmit"
        Me.Users_UpdateUserPasswordSubmit.Size = New System.Drawing.Size(119, 23)
        Me.Users_UpdateUserPasswordSubmit.TabIndex = 5
        Me.Users_UpdateUserPasswordSubmit.Text = "Update Password"
        Me.Users_UpdateUserPasswordSubmit.UseVisualStyleBackColor = True
        '
        'UpdateUserAdminErrorLabel
        '
        Me.UpdateUserAdminErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserAdminErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.UpdateUserAdminErrorLabel.Location = New System.Drawing.Point(0, 263)
        Me.UpdateUserAdminErrorLabel.Name = "UpdateUserAdminErrorLabel"
        Me.UpdateUserAdminErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.UpdateUserAdminErrorLabel.TabIndex = 10
        Me.UpdateUserAdminErrorLabel.Text = "<Default>"
        Me.UpdateUserAdminErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Users_UpdateUserAdminCB
        '
        Me.Users_UpdateUserAdminCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateUserAdminCB.AutoSize = True
        Me.Users_UpdateUserAdminCB.Location = New System.Drawing.Point(101, 243)
        Me.Users_UpdateUserAdminCB.Name = "Users_UpdateUserAdminCB"
        Me.Users_UpdateUserAdminCB.Size = New System.Drawing.Size(55, 17)
        Me.Users_UpdateUserAdminCB.TabIndex = 6
        Me.Users_UpdateUserAdminCB.Text = "Admin"
        Me.Users_UpdateUserAdminCB.UseVisualStyleBackColor = True
        '
        'Users_UpdateUserAdminSubmit
        '
        Me.Users_UpdateUserAdminSubmit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_UpdateUserAdminSubmit.Location = New System.Drawing.Point(77, 289)
        Me.Users_UpdateUserAdminSubmit.Name = "Users_UpdateUserAdminSubmit"
        Me.Users_UpdateUserAdminSubmit.Size = New System.Drawing.Size(119, 23)
        Me.Users_UpdateUserAdminSubmit.TabIndex = 7
        Me.Users_UpdateUserAdminSubmit.Text = "Update Admin"
        Me.Users_UpdateUserAdminSubmit.UseVisualStyleBackColor = True
        '
        'UpdateUserPasswordErrorLabel
        '
        Me.UpdateUserPasswordErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserPasswordErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.UpdateUserPasswordErrorLabel.Location = New System.Drawing.Point(3, 163)
        Me.UpdateUserPasswordErrorLabel.Name = "UpdateUserPasswordErrorLabel"
        Me.UpdateUserPasswordErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.UpdateUserPasswordErrorLabel.TabIndex = 7
        Me.UpdateUserPasswordErrorLabel.Text = "<Default>"
        Me.UpdateUserPasswordErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdateUserNameErrorLabel
        '
        Me.UpdateUserNameErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserNameErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.UpdateUserNameErrorLabel.Location = New System.Drawing.Point(3, 68)
        Me.UpdateUserNameErrorLabel.Name = "UpdateUserNameErrorLabel"
        Me.UpdateUserNameErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.UpdateUserNameErrorLabel.TabIndex = 6
        Me.UpdateUserNameErrorLabel.Text = "<Default>"
        Me.UpdateUserNameErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdateUserPasswordTB1
        '
        Me.UpdateUserPasswordTB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserPasswordTB1.Location = New System.Drawing.Point(3, 140)
        Me.UpdateUserPasswordTB1.Name = "UpdateUserPasswordTB1"
        Me.UpdateUserPasswordTB1.Size = New System.Drawing.Size(272, 20)
        Me.UpdateUserPasswordTB1.TabIndex = 3
        '
        'UpdateUserPasswordTB2
        '
        Me.UpdateUserPasswordTB2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUserPasswordTB2.Location = New System.Drawing.Point(3, 189)
        Me.UpdateUserPasswordTB2.Name = "UpdateUserPasswordTB2"
        Me.UpdateUserPasswordTB2.Size = New System.Drawing.Size(272, 20)
        Me.UpdateUserPasswordTB2.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 123)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Password:"
        '
        'UpdateUsernameTB
        '
        Me.UpdateUsernameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateUsernameTB.Location = New System.Drawing.Point(3, 45)
        Me.UpdateUsernameTB.Name = "UpdateUsernameTB"
        Me.UpdateUsernameTB.Size = New System.Drawing.Size(272, 20)
        Me.UpdateUsernameTB.TabIndex = 1
        '
        'UpdateHeaderLabel
        '
        Me.UpdateHeaderLabel.AutoSize = True
        Me.UpdateHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateHeaderLabel.Location = New System.Drawing.Point(4, 4)
        Me.UpdateHeaderLabel.Name = "UpdateHeaderLabel"
        Me.UpdateHeaderLabel.Size = New System.Drawing.Size(180, 20)
        Me.UpdateHeaderLabel.TabIndex = 0
        Me.UpdateHeaderLabel.Text = "Update <Username>:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Username:"
        '
        'NewUserPanel
        '
        Me.NewUserPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NewUserPanel.Controls.Add(Me.Label8)
        Me.NewUserPanel.Controls.Add(Me.NewUserDescriptorTB)
        Me.NewUserPanel.Controls.Add(Me.NewUserAdminErrorLabel)
        Me.NewUserPanel.Controls.Add(Me.Users_NewUserAdminCB)
        Me.NewUserPanel.Controls.Add(Me.Users_NewUserCreateButton)
        Me.NewUserPanel.Controls.Add(Me.NewUserPasswordErrorLabel)
        Me.NewUserPanel.Controls.Add(Me.NewUsernameErrorLabel)
        Me.NewUserPanel.Controls.Add(Me.NewUserPasswordTB1)
        Me.NewUserPanel.Controls.Add(Me.NewUserPasswordTB2)
        Me.NewUserPanel.Controls.Add(Me.Label4)
        Me.NewUserPanel.Controls.Add(Me.Label3)
        Me.NewUserPanel.Controls.Add(Me.NewUserNameTB)
        Me.NewUserPanel.Controls.Add(Me.Label2)
        Me.NewUserPanel.Location = New System.Drawing.Point(294, 23)
        Me.NewUserPanel.Name = "NewUserPanel"
        Me.NewUserPanel.Size = New System.Drawing.Size(282, 438)
        Me.NewUserPanel.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 239)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Descriptor:"
        '
        'NewUserDescriptorTB
        '
        Me.NewUserDescriptorTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserDescriptorTB.Location = New System.Drawing.Point(3, 255)
        Me.NewUserDescriptorTB.Name = "NewUserDescriptorTB"
        Me.NewUserDescriptorTB.Size = New System.Drawing.Size(272, 20)
        Me.NewUserDescriptorTB.TabIndex = 5
        '
        'NewUserAdminErrorLabel
        '
        Me.NewUserAdminErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserAdminErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.NewUserAdminErrorLabel.Location = New System.Drawing.Point(3, 214)
        Me.NewUserAdminErrorLabel.Name = "NewUserAdminErrorLabel"
        Me.NewUserAdminErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.NewUserAdminErrorLabel.TabIndex = 10
        Me.NewUserAdminErrorLabel.Text = "<Default>"
        Me.NewUserAdminErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Users_NewUserAdminCB
        '
        Me.Users_NewUserAdminCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Users_NewUserAdminCB.AutoSize = True
        Me.Users_NewUserAdminCB.Location = New System.Drawing.Point(109, 194)
        Me.Users_NewUserAdminCB.Name = "Users_NewUserAdminCB"
        Me.Users_NewUserAdminCB.Size = New System.Drawing.Size(55, 17)
        Me.Users_NewUserAdminCB.TabIndex = 4
        Me.Users_NewUserAdminCB.Text = "Admin"
        Me.Users_NewUserAdminCB.UseVisualStyleBackColor = True
        '
        'Users_NewUserCreateButton
        '
        Me.Users_NewUserCreateButton.Location = New System.Drawing.Point(95, 312)
        Me.Users_NewUserCreateButton.Name = "Users_NewUserCreateButton"
        Me.Users_NewUserCreateButton.Size = New System.Drawing.Size(75, 23)
        Me.Users_NewUserCreateButton.TabIndex = 6
        Me.Users_NewUserCreateButton.Text = "Create"
        Me.Users_NewUserCreateButton.UseVisualStyleBackColor = True
        '
        'NewUserPasswordErrorLabel
        '
        Me.NewUserPasswordErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserPasswordErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.NewUserPasswordErrorLabel.Location = New System.Drawing.Point(3, 142)
        Me.NewUserPasswordErrorLabel.Name = "NewUserPasswordErrorLabel"
        Me.NewUserPasswordErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.NewUserPasswordErrorLabel.TabIndex = 7
        Me.NewUserPasswordErrorLabel.Text = "<Default>"
        Me.NewUserPasswordErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NewUsernameErrorLabel
        '
        Me.NewUsernameErrorLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUsernameErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.NewUsernameErrorLabel.Location = New System.Drawing.Point(3, 74)
        Me.NewUsernameErrorLabel.Name = "NewUsernameErrorLabel"
        Me.NewUsernameErrorLabel.Size = New System.Drawing.Size(272, 23)
        Me.NewUsernameErrorLabel.TabIndex = 6
        Me.NewUsernameErrorLabel.Text = "<Default>"
        Me.NewUsernameErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NewUserPasswordTB1
        '
        Me.NewUserPasswordTB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserPasswordTB1.Location = New System.Drawing.Point(3, 119)
        Me.NewUserPasswordTB1.Name = "NewUserPasswordTB1"
        Me.NewUserPasswordTB1.Size = New System.Drawing.Size(272, 20)
        Me.NewUserPasswordTB1.TabIndex = 2
        '
        'NewUserPasswordTB2
        '
        Me.NewUserPasswordTB2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserPasswordTB2.Location = New System.Drawing.Point(3, 168)
        Me.NewUserPasswordTB2.Name = "NewUserPasswordTB2"
        Me.NewUserPasswordTB2.Size = New System.Drawing.Size(272, 20)
        Me.NewUserPasswordTB2.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Password:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Username:"
        '
        'NewUserNameTB
        '
        Me.NewUserNameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewUserNameTB.Location = New System.Drawing.Point(3, 51)
        Me.NewUserNameTB.Name = "NewUserNameTB"
        Me.NewUserNameTB.Size = New System.Drawing.Size(272, 20)
        Me.NewUserNameTB.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "New User:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.AddUserToGroup)
        Me.TabPage2.Controls.Add(Me.DeleteGroupButton)
        Me.TabPage2.Controls.Add(Me.AddNewGroupButton)
        Me.TabPage2.Controls.Add(Me.NewGroupNameTB)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.RemoveGroupFromUserButton)
        Me.TabPage2.Controls.Add(Me.AllGroupsList)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.CurrentGroupsLabel)
        Me.TabPage2.Controls.Add(Me.SelectedUsersGroupsList)
        Me.TabPage2.Controls.Add(Me.Groups_UsersListView)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(647, 524)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Groups"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'AddUserToGroup
        '
        Me.AddUserToGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddUserToGroup.Location = New System.Drawing.Point(408, 239)
        Me.AddUserToGroup.Name = "AddUserToGroup"
        Me.AddUserToGroup.Size = New System.Drawing.Size(41, 23)
        Me.AddUserToGroup.TabIndex = 12
        Me.AddUserToGroup.Text = "<--"
        Me.AddUserToGroup.UseVisualStyleBackColor = True
        '
        'DeleteGroupButton
        '
        Me.DeleteGroupButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteGroupButton.Location = New System.Drawing.Point(543, 413)
        Me.DeleteGroupButton.Name = "DeleteGroupButton"
        Me.DeleteGroupButton.Size = New System.Drawing.Size(95, 23)
        Me.DeleteGroupButton.TabIndex = 11
        Me.DeleteGroupButton.TabStop = False
        Me.DeleteGroupButton.Text = "Delete Group"
        Me.DeleteGroupButton.UseVisualStyleBackColor = True
        '
        'AddNewGroupButton
        '
        Me.AddNewGroupButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddNewGroupButton.Location = New System.Drawing.Point(469, 497)
        Me.AddNewGroupButton.Name = "AddNewGroupButton"
        Me.AddNewGroupButton.Size = New System.Drawing.Size(75, 23)
        Me.AddNewGroupButton.TabIndex = 31
        Me.AddNewGroupButton.Text = "Add Group"
        Me.AddNewGroupButton.UseVisualStyleBackColor = True
        '
        'NewGroupNameTB
        '
        Me.NewGroupNameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewGroupNameTB.Location = New System.Drawing.Point(469, 470)
        Me.NewGroupNameTB.Name = "NewGroupNameTB"
        Me.NewGroupNameTB.Size = New System.Drawing.Size(169, 20)
        Me.NewGroupNameTB.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(466, 454)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "New Group:"
        '
        'RemoveGroupFromUserButton
        '
        Me.RemoveGroupFromUserButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveGroupFromUserButton.Location = New System.Drawing.Point(327, 495)
        Me.RemoveGroupFromUserButton.Name = "RemoveGroupFromUserButton"
        Me.RemoveGroupFromUserButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveGroupFromUserButton.TabIndex = 7
        Me.RemoveGroupFromUserButton.TabStop = False
        Me.RemoveGroupFromUserButton.Text = "Remove"
        Me.RemoveGroupFromUserButton.UseVisualStyleBackColor = True
        '
        'AllGroupsList
        '
        Me.AllGroupsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AllGroupsList.FormattingEnabled = True
        Me.AllGroupsList.Location = New System.Drawing.Point(455, 23)
        Me.AllGroupsList.Name = "AllGroupsList"
        Me.AllGroupsList.Size = New System.Drawing.Size(183, 381)
        Me.AllGroupsList.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(452, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Groups:"
        '
        'CurrentGroupsLabel
        '
        Me.CurrentGroupsLabel.AutoSize = True
        Me.CurrentGroupsLabel.Location = New System.Drawing.Point(247, 7)
        Me.CurrentGroupsLabel.Name = "CurrentGroupsLabel"
        Me.CurrentGroupsLabel.Size = New System.Drawing.Size(76, 13)
        Me.CurrentGroupsLabel.TabIndex = 4
        Me.CurrentGroupsLabel.Text = "User's Groups:"
        '
        'SelectedUsersGroupsList
        '
        Me.SelectedUsersGroupsList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectedUsersGroupsList.FormattingEnabled = True
        Me.SelectedUsersGroupsList.Location = New System.Drawing.Point(250, 23)
        Me.SelectedUsersGroupsList.Name = "SelectedUsersGroupsList"
        Me.SelectedUsersGroupsList.Size = New System.Drawing.Size(152, 459)
        Me.SelectedUsersGroupsList.TabIndex = 3
        '
        'Groups_UsersListView
        '
        Me.Groups_UsersListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Groups_UsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.Groups_UsersListView.FullRowSelect = True
        Me.Groups_UsersListView.HideSelection = False
        Me.Groups_UsersListView.Location = New System.Drawing.Point(9, 19)
        Me.Groups_UsersListView.MultiSelect = False
        Me.Groups_UsersListView.Name = "Groups_UsersListView"
        Me.Groups_UsersListView.Size = New System.Drawing.Size(237, 495)
        Me.Groups_UsersListView.TabIndex = 1
        Me.Groups_UsersListView.UseCompatibleStateImageBehavior = False
        Me.Groups_UsersListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Username"
        Me.ColumnHeader3.Width = 172
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Is Admin"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Users:"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GiveAllCheckBox)
        Me.TabPage3.Controls.Add(Me.Permissions_SaveButton)
        Me.TabPage3.Controls.Add(Me.PermissionsListView)
        Me.TabPage3.Controls.Add(Me.Permissions_PermissionsLabel)
        Me.TabPage3.Controls.Add(Me.GroupsListView)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.Permissions_UsersListView)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(647, 524)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Permissions"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GiveAllCheckBox
        '
        Me.GiveAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GiveAllCheckBox.AutoSize = True
        Me.GiveAllCheckBox.Location = New System.Drawing.Point(561, 2)
        Me.GiveAllCheckBox.Name = "GiveAllCheckBox"
        Me.GiveAllCheckBox.Size = New System.Drawing.Size(65, 17)
        Me.GiveAllCheckBox.TabIndex = 8
        Me.GiveAllCheckBox.Text = "Allow All"
        Me.GiveAllCheckBox.UseVisualStyleBackColor = True
        '
        'Permissions_SaveButton
        '
        Me.Permissions_SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Permissions_SaveButton.Location = New System.Drawing.Point(551, 495)
        Me.Permissions_SaveButton.Name = "Permissions_SaveButton"
        Me.Permissions_SaveButton.Size = New System.Drawing.Size(75, 23)
        Me.Permissions_SaveButton.TabIndex = 7
        Me.Permissions_SaveButton.Text = "Save"
        Me.Permissions_SaveButton.UseVisualStyleBackColor = True
        '
        'Permissions_PermissionsLabel
        '
        Me.Permissions_PermissionsLabel.AutoSize = True
        Me.Permissions_PermissionsLabel.Location = New System.Drawing.Point(253, 3)
        Me.Permissions_PermissionsLabel.Name = "Permissions_PermissionsLabel"
        Me.Permissions_PermissionsLabel.Size = New System.Drawing.Size(65, 13)
        Me.Permissions_PermissionsLabel.TabIndex = 5
        Me.Permissions_PermissionsLabel.Text = "Permissions:"
        '
        'GroupsListView
        '
        Me.GroupsListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.GroupsListView.FullRowSelect = True
        Me.GroupsListView.HideSelection = False
        Me.GroupsListView.Location = New System.Drawing.Point(9, 239)
        Me.GroupsListView.MultiSelect = False
        Me.GroupsListView.Name = "GroupsListView"
        Me.GroupsListView.Size = New System.Drawing.Size(237, 279)
        Me.GroupsListView.TabIndex = 4
        Me.GroupsListView.UseCompatibleStateImageBehavior = False
        Me.GroupsListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Groupname"
        Me.ColumnHeader7.Width = 232
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 223)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Groups:"
        '
        'Permissions_UsersListView
        '
        Me.Permissions_UsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6})
        Me.Permissions_UsersListView.FullRowSelect = True
        Me.Permissions_UsersListView.HideSelection = False
        Me.Permissions_UsersListView.Location = New System.Drawing.Point(9, 19)
        Me.Permissions_UsersListView.MultiSelect = False
        Me.Permissions_UsersListView.Name = "Permissions_UsersListView"
        Me.Permissions_UsersListView.Size = New System.Drawing.Size(237, 201)
        Me.Permissions_UsersListView.TabIndex = 2
        Me.Permissions_UsersListView.UseCompatibleStateImageBehavior = False
        Me.Permissions_UsersListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Username"
        Me.ColumnHeader5.Width = 172
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Is Admin"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Users:"
        '
        'PermissionsListView
        '
        Me.PermissionsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PermissionsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9, Me.ColumnHeader10})
        Me.PermissionsListView.FullRowSelect = True
        Me.PermissionsListView.HideSelection = False
        Me.PermissionsListView.Location = New System.Drawing.Point(256, 19)
        Me.PermissionsListView.MultiSelect = False
        Me.PermissionsListView.Name = "PermissionsListView"
        Me.PermissionsListView.Size = New System.Drawing.Size(371, 470)
        Me.PermissionsListView.TabIndex = 6
        Me.PermissionsListView.UseCompatibleStateImageBehavior = False
        Me.PermissionsListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Permission"
        Me.ColumnHeader9.Width = 294
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Allowed"
        Me.ColumnHeader10.Width = 73
        '
        'SecurityConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 575)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SecurityConfigForm"
        Me.Text = "Security Configuration"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.UpdateUserPanel.ResumeLayout(False)
        Me.UpdateUserPanel.PerformLayout()
        Me.NewUserPanel.ResumeLayout(False)
        Me.NewUserPanel.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Users_RemoveButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Users_UsersListView As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Users_UpdateButton As Button
    Friend WithEvents Users_AddNewButton As Button
    Friend WithEvents NewUserPanel As Panel
    Friend WithEvents NewUserAdminErrorLabel As Label
    Friend WithEvents Users_NewUserAdminCB As CheckBox
    Friend WithEvents Users_NewUserCreateButton As Button
    Friend WithEvents NewUserPasswordErrorLabel As Label
    Friend WithEvents NewUsernameErrorLabel As Label
    Friend WithEvents NewUserPasswordTB1 As TextBox
    Friend WithEvents NewUserPasswordTB2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents NewUserNameTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents UpdateUserPanel As Panel
    Friend WithEvents UpdateUserAdminErrorLabel As Label
    Friend WithEvents Users_UpdateUserAdminCB As CheckBox
    Friend WithEvents Users_UpdateUserAdminSubmit As Button
    Friend WithEvents UpdateUserPasswordErrorLabel As Label
    Friend WithEvents UpdateUserNameErrorLabel As Label
    Friend WithEvents UpdateUserPasswordTB1 As TextBox
    Friend WithEvents UpdateUserPasswordTB2 As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents UpdateUsernameTB As TextBox
    Friend WithEvents UpdateHeaderLabel As Label
    Friend WithEvents Users_UpdateUserNameSubmit As Button
    Friend WithEvents Users_UpdateUserPasswordSubmit As Button
    Friend WithEvents AddUserToGroup As Button
    Friend WithEvents DeleteGroupButton As Button
    Friend WithEvents AddNewGroupButton As Button
    Friend WithEvents NewGroupNameTB As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents RemoveGroupFromUserButton As Button
    Friend WithEvents AllGroupsList As ListBox
    Friend WithEvents Label9 As Label
    Friend WithEvents CurrentGroupsLabel As Label
    Friend WithEvents SelectedUsersGroupsList As ListBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Groups_UsersListView As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents PermissionsListView As AlveZa.AdvancedListView
    Friend WithEvents ColumnHeader9 As ColumnHeader
    Friend WithEvents ColumnHeader10 As ColumnHeader
    Friend WithEvents Permissions_PermissionsLabel As Label
    Friend WithEvents GroupsListView As ListView
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents Label14 As Label
    Friend WithEvents Permissions_UsersListView As ListView
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents Label13 As Label
    Friend WithEvents Users_ErrorLabel As Label
    Friend WithEvents Permissions_SaveButton As Button
    Friend WithEvents GiveAllCheckBox As CheckBox
    Friend WithEvents Users_UpdateDescriptorSubmit As Button
    Friend WithEvents UpdateDescriptorTB As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents NewUserDescriptorTB As TextBox
End Class
