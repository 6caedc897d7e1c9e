''' <summary>
''' A Windows Forms window for administering users, groups and permissions through the shared
''' SecurityManager instance. When first shown it fills three user list views from one user list and
''' two group lists, then enters add-user mode. Each tab's handlers await HasPermissions before
''' writing through SecurityManager, then reload the affected lists. Fields carry selection state
''' between handlers: the user picked on the users and groups tabs, whether the permissions tab
''' shows a user or a group, and the PermissionLevels loaded for it, which Save compares against. A
''' single floating checkbox is created over the selected permission row and disposed on scroll,
''' wheel or reselection.
''' </summary>
Public Class SecurityConfigForm

    ''' <summary>
    ''' Set once in the constructor from SecurityManager.getInstance, and used by nearly every read
    ''' and write on this form.
    ''' </summary>
    Private mySecurityManager As SecurityManager
    Private Permissions_UsersMostRecent As Boolean = True
    ''' <summary>
    ''' Captured from the selected row's Tag when the users tab enters update mode; the username,
    ''' password, admin and descriptor submit handlers act on this user's Username and IsAdmin.
    ''' </summary>
    Private Users_updateselecteduser As BeltadorUser
    ''' <summary>
    ''' Set from the groups tab's user list; stays Nothing until a user is picked, which the group
    ''' add and remove handlers check before acting.
    ''' </summary>
    Private Groups_selecteduser As BeltadorUser
    ''' <summary>
    ''' True when the permissions tab currently shows a user, False for a group; Save uses it to
    ''' choose between ChangeUserPermission and ChangeGroupPermission.
    ''' </summary>
    Private Permissions_UserSelected As Boolean = False
    ''' <summary>
    ''' The permission level loaded for the current user or group; Save compares each row's
    ''' displayed value against it to decide what changed.
    ''' </summary>
    Private Permissions_SelectedPermissionLevel As PermissionLevels = Nothing
    ''' <summary>
    ''' The one floating edit checkbox over the permissions list, or Nothing when none is shown; its
    ''' CheckedChanged handler is attached and detached by hand.
    ''' </summary>
    Private WithEvents PermissionChangeCheckBox As CheckBox = Nothing
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mySecurityManager = SecurityManager.getInstance

    End Sub

    ''' <summary>
    ''' When SecurityManager reports a cached database, the user is asked first, and answering No
    ''' returns without showing the form. Otherwise the form is shown as owned by the given form and
    ''' offset from it: an owner at (100, 200) puts this form at (110, 210).
    ''' </summary>
    Public Sub DisplayForm(form As Form)

        If mySecurityManager.GetIsUsingCached Then
            If MsgBox("The current instance of Security is using a cached security database, any changes will not persist once the proper security database connection can be established." & vbNewLine & "Would you like to conintue loading the security form?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

        End If

        Me.Show(form)
        Me.Location = form.Location + New Point(10, 10)

    End Sub

    ''' <summary>
    ''' Runs on the Shown event. The lists are filled before add mode is set so the form opens with
    ''' populated lists and a blank new-user panel.
    ''' </summary>
    Public Sub HandlesAfterShow() Handles Me.Shown
        ' Deal with Users
        Call PopulateUserListviews()
        Call Groups_PopulateGroupsList()
        Call Permissions_PopulateGroupsList()
        Call ClearErrors()
        Call Users_SetModeAdd()

    End Sub
    ''' <summary>
    ''' Each row shows the username and IsAdmin text and carries the BeltadorUser in Tag, which the
    ''' selection handlers read back. Separate clones go to each list view because a ListViewItem
    ''' can belong to only one ListView at a time.
    ''' </summary>
    Private Sub PopulateUserListviews()
        Call ClearUserListViews()
        For Each user As BeltadorUser In mySecurityManager.GetUserList
            Dim item As ListViewItem = New ListViewItem(user.Username)
            item.SubItems.Add(user.IsAdmin.ToString)
            item.Tag = user
            Users_UsersListView.Items.Add(item.Clone)
            Groups_UsersListView.Items.Add(item.Clone)
            Permissions_UsersListView.Items.Add(item.Clone)
        Next

    End Sub

    Private Sub ClearUserListViews()
        Users_UsersListView.Items.Clear()
        Groups_UsersListView.Items.Clear()
        Permissions_UsersListView.Items.Clear()

    End Sub

    ''' <summary>
    ''' Replaces the groups tab's membership list with the groups SecurityManager returns for the
    ''' given username.
    ''' </summary>
    Private Sub Groups_PopulateUsersGroupList(username As String)
        SelectedUsersGroupsList.Items.Clear()
        For Each group As String In mySecurityManager.GetUsersGroups(username)
            SelectedUsersGroupsList.Items.Add(group)
        Next

    End Sub

    ''' <summary>
    ''' Group names are loaded into two controls, AllGroupsList here and GroupsListView on the
    ''' permissions tab, so group create and delete reload both.
    ''' </summary>
    Private Sub Groups_PopulateGroupsList()
        AllGroupsList.Items.Clear()
        For Each group As String In mySecurityManager.GetGroupList()
            AllGroupsList.Items.Add(group)
        Next

    End Sub

    Private Sub Permissions_PopulateGroupsList()
        GroupsListView.Items.Clear()
        For Each group As String In mySecurityManager.GetGroupList()
            GroupsListView.Items.Add(group)
        Next

    End Sub

    ''' <summary>
    ''' Sorts the permissions by name and, for an admin level, shows True in every row regardless of
    ''' the stored value. Unlike Permissions_LoadPermissions, it neither clears the list first nor
    ''' hides any entries.
    ''' </summary>
    Private Sub Permissions_PopulatePermissions(pl As PermissionLevels)
        Dim permissionsList As Dictionary(Of String, Boolean) = pl.Permissions
        Dim permissionsSorted As Dictionary(Of String, Boolean) = permissionsList.OrderBy(Function(pair) pair.Key).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        For Each pair As KeyValuePair(Of String, Boolean) In permissionsSorted
            Dim newlvi As ListViewItem = New ListViewItem(pair.Key)
            If pl.IsAdmin Then
                newlvi.SubItems.Add("True")
            Else
                newlvi.SubItems.Add(pair.Value.ToString)
            End If
            PermissionsListView.Items.Add(newlvi)
        Next

    End Sub

    ''' <summary>
    ''' Closing is cancelled and the form hidden instead, so the same instance and its state survive
    ''' for the next DisplayForm call. The TypeOf check is needed because the parameter is declared
    ''' as plain EventArgs.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles Me.FormClosing
        Me.Hide()
        If TypeOf (e) Is FormClosingEventArgs Then
            CType(e, FormClosingEventArgs).Cancel = True
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Clearing the selection first matters: deselecting can raise SelectedIndexChanged, which
    ''' switches to update mode, and the lines below then restore add mode. The button for the
    ''' current mode is disabled and the other enabled, so the two buttons act as a mode toggle.
    ''' </summary>
    Private Sub Users_SetModeAdd()
        'clear stuff
        Users_UsersListView.SelectedItems.Clear()
        NewUserNameTB.Text = ""
        NewUserPasswordTB1.Text = ""
        NewUserPasswordTB2.Text = ""
        Users_NewUserAdminCB.Checked = False
        Users_AddNewButton.Enabled = False
        Users_UpdateButton.Enabled = True
        UpdateUserPanel.Visible = False
        NewUserPanel.Visible = True
        NewUserDescriptorTB.Text = ""
    End Sub

    ''' <summary>
    ''' Fields are blanked first, then filled from the selected row if there is one; the nonzero
    ''' Count is treated as True. Selecting a row "ops" gives the header "Update ops:". With no
    ''' selection the update panel still shows, and Users_updateselecteduser keeps its previous
    ''' value.
    ''' </summary>
    Private Sub Users_SetModeUpdate()
        'clears stuff
        UpdateUsernameTB.Text = ""
        UpdateUserPasswordTB1.Text = ""
        UpdateUserPasswordTB2.Text = ""
        UpdateDescriptorTB.Text = ""
        Users_UpdateUserAdminCB.Checked = False
        Users_AddNewButton.Enabled = True
        Users_UpdateButton.Enabled = False
        UpdateUserPanel.Visible = True
        NewUserPanel.Visible = False
        If Users_UsersListView.SelectedItems.Count Then
            UpdateHeaderLabel.Text = "Update " & Users_UsersListView.SelectedItems(0).SubItems(0).Text & ":"
            Users_updateselecteduser = Users_UsersListView.SelectedItems(0).Tag
            Users_UpdateUserAdminCB.Checked = Users_updateselecteduser.IsAdmin
            UpdateDescriptorTB.Text = Users_updateselecteduser.Descriptor
        End If

    End Sub

    ''' <summary>
    ''' Resets all seven error labels; the create and update handlers call it first so only messages
    ''' from the current attempt remain.
    ''' </summary>
    Private Sub ClearErrors()
        Users_ErrorLabel.Text = ""
        NewUsernameErrorLabel.Text = ""
        NewUserPasswordErrorLabel.Text = ""
        NewUserAdminErrorLabel.Text = ""
        UpdateUserNameErrorLabel.Text = ""
        UpdateUserPasswordErrorLabel.Text = ""
        UpdateUserAdminErrorLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Username and password are checked independently, so both error labels can be filled in one
    ''' pass, and the function returns False if either check failed. Whitespace-only input counts as
    ''' blank, but the match test compares the untrimmed text, so "abc" and "abc " are reported as
    ''' not matching.
    ''' </summary>
    Private Function CheckNewUserConstraints() As Boolean
        Dim canCreate As Boolean = True

        'Get our credentials to check
        Dim proposedUsername As String = NewUserNameTB.Text
        Dim proposedPassword1 As String = NewUserPasswordTB1.Text
        Dim proposedPassword2 As String = NewUserPasswordTB2.Text

        ' Check for a uniq username
        If mySecurityManager.UserNameExists(proposedUsername) Then
            NewUsernameErrorLabel.Text = "A User with that Username already exists."
            canCreate = False
        ElseIf proposedUsername.Trim = "" Then
            NewUsernameErrorLabel.Text = "Username needs to be set."
            canCreate = False
        End If

        ' Check for one or both empty Password
        If proposedPassword1.Trim = "" OrElse proposedPassword2.Trim = "" Then
            NewUserPasswordErrorLabel.Text = "Password cannot be blank."
            canCreate = False
        ElseIf proposedPassword1 <> proposedPassword2 Then
            NewUserPasswordErrorLabel.Text = "Passwords must match."
            canCreate = False

        End If

        Return canCreate

    End Function

    ''' <summary>
    ''' Clearing Controls also removes any floating checkbox from the list view. Rows are sorted by
    ''' permission name, and an admin level shows True in every row. JustLogin and
    ''' CanStartRemoteSecuritySession are left out, in any letter case, so they cannot be edited
    ''' here and Save never sends them.
    ''' </summary>
    Private Sub Permissions_LoadPermissions(permissionlevel As PermissionLevels)
        PermissionsListView.Items.Clear()
        PermissionsListView.Controls.Clear()
        Dim permissionsList As Dictionary(Of String, Boolean) = permissionlevel.Permissions
        Dim permissionsSorted As Dictionary(Of String, Boolean) = permissionsList.OrderBy(Function(pair) pair.Key).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        For Each pair As KeyValuePair(Of String, Boolean) In permissionsSorted
            Dim newlvi As ListViewItem = New ListViewItem(pair.Key)
            If permissionlevel.IsAdmin Then
                newlvi.SubItems.Add("True")
            Else
                newlvi.SubItems.Add(pair.Value.ToString)
            End If
            If Not (pair.Key.Equals("JustLogin", StringComparison.CurrentCultureIgnoreCase)) AndAlso Not (pair.Key.Equals("CanStartRemoteSecuritySession", StringComparison.CurrentCultureIgnoreCase)) Then
                PermissionsListView.Items.Add(newlvi)
            End If
        Next

    End Sub

    Private Sub Users_AddNewButton_Click(sender As Object, e As EventArgs) Handles Users_AddNewButton.Click
        Call Users_SetModeAdd()

    End Sub

    ''' <summary>
    ''' Update mode needs a row to edit, so an empty selection only sets an error message.
    ''' </summary>
    Private Sub Users_UpdateButton_Click(sender As Object, e As EventArgs) Handles Users_UpdateButton.Click
        If Users_UsersListView.SelectedItems.Count = 0 Then
            Users_ErrorLabel.Text = "Must have a user selected."
            Exit Sub

        End If
        Call Users_SetModeUpdate()

    End Sub

    ''' <summary>
    ''' Any selection change, including the deselection done by Users_SetModeAdd, switches to update
    ''' mode.
    ''' </summary>
    Private Sub Users_UsersListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Users_UsersListView.SelectedIndexChanged
        Call Users_SetModeUpdate()

    End Sub

    ''' <summary>
    ''' Deselection is ignored, so the last chosen user and their group list remain in place until
    ''' another user is picked.
    ''' </summary>
    Private Sub Groups_UsersListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Groups_UsersListView.SelectedIndexChanged
        If Groups_UsersListView.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Groups_selecteduser = Groups_UsersListView.SelectedItems(0).Tag
        Call Groups_PopulateUsersGroupList(Groups_selecteduser.Username)
        CurrentGroupsLabel.Text = Groups_selecteduser.Username & "'s Current Groups:"

    End Sub

    ''' <summary>
    ''' The checkbox is positioned at the row's bounds when the row was selected and does not move
    ''' with the rows, so any scroll removes it.
    ''' </summary>
    Private Sub PermissionsListView_Scrolled(sender As Object, e As ScrollEventArgs) Handles PermissionsListView.Scroll
        Call ClearCheckBox()

    End Sub

    Private Sub PermissionsListView_MouseWheel(sender As Object, e As MouseEventArgs) Handles PermissionsListView.MouseWheel
        Call ClearCheckBox()

    End Sub

    ''' <summary>
    ''' The handler is detached before disposing so no late CheckedChanged can write into a row.
    ''' Calling this with no checkbox shown does nothing.
    ''' </summary>
    Private Sub ClearCheckBox()
        If PermissionChangeCheckBox IsNot Nothing Then
            RemoveHandler PermissionChangeCheckBox.CheckedChanged, AddressOf PermissionCheckBox_Changed
            PermissionChangeCheckBox.Dispose()
            PermissionChangeCheckBox = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Writes the checkbox state into the selected row's second column as "True" or "False" text.
    ''' Only the display changes; nothing is stored until Save reads the rows.
    ''' </summary>
    Private Sub PermissionCheckBox_Changed(sender As Object, e As EventArgs)
        If PermissionsListView.SelectedItems.Count = 1 Then
            PermissionsListView.SelectedItems(0).SubItems(1).Text = PermissionChangeCheckBox.Checked
        End If

    End Sub

    ''' <summary>
    ''' Sets every visible row to the GiveAll state, so unchecking it marks every row False. Syncing
    ''' the floating checkbox raises its Changed handler, which writes the same value into the
    ''' selected row.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles GiveAllCheckBox.CheckedChanged
        For Each item As ListViewItem In PermissionsListView.Items
            item.SubItems(1).Text = GiveAllCheckBox.Checked
        Next
        If PermissionChangeCheckBox IsNot Nothing Then
            PermissionChangeCheckBox.Checked = GiveAllCheckBox.Checked
        End If

    End Sub

    ''' <summary>
    ''' Gated on the RemoveUserAdmin permission. Only the first selected user is removed, and all
    ''' three user lists are reloaded afterwards; with no selection nothing happens.
    ''' </summary>
    Private Async Sub Users_RemoveButton_Click(sender As Object, e As EventArgs) Handles Users_RemoveButton.Click
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("RemoveUserAdmin", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to remove a user."
            Exit Sub

        End If

        If Users_UsersListView.SelectedItems.Count > 0 Then
            SecurityManager.getInstance.RemoveUser(CType(Users_UsersListView.SelectedItems(0).Tag, BeltadorUser).Username)
            PopulateUserListviews()

        End If

    End Sub

    ''' <summary>
    ''' Order is validation, then the CreateNewUser permission, then MakeUserAdmin. Admin box
    ''' checked with that permission creates an admin; checked without it shows an error and creates
    ''' nothing; unchecked always creates a non-admin. The lists are reloaded only after a creation.
    ''' </summary>
    Private Async Sub Users_NewUserCreateButton_Click(sender As Object, e As EventArgs) Handles Users_NewUserCreateButton.Click
        ClearErrors()
        If CheckNewUserConstraints() Then

            Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("CreateNewUser", Me)
            If Not (hasPermission) Then
                Users_ErrorLabel.Text = "You do not have permission to make a new user."
                Exit Sub

            End If

            Dim hasAdminPermission As Boolean = Await mySecurityManager.HasPermissions("MakeUserAdmin", Me)

            If Users_NewUserAdminCB.Checked AndAlso hasAdminPermission Then
                mySecurityManager.CreateNewUser(NewUserNameTB.Text, NewUserPasswordTB1.Text, Users_NewUserAdminCB.Checked, NewUserDescriptorTB.Text)
            ElseIf Users_NewUserAdminCB.Checked AndAlso Not (hasAdminPermission) Then
                Users_ErrorLabel.Text = "You do not have permission to make a user admin."
                Exit Sub

            Else
                mySecurityManager.CreateNewUser(NewUserNameTB.Text, NewUserPasswordTB1.Text, False, NewUserDescriptorTB.Text)

            End If

            PopulateUserListviews()

        End If

    End Sub

    ''' <summary>
    ''' The permission is awaited first, but blank and duplicate-name messages take precedence over
    ''' the permission message. The duplicate test uses the untrimmed text. The user lists reload
    ''' whether or not the rename ran.
    ''' </summary>
    Private Async Sub Users_UpdateUserNameSubmit_Click(sender As Object, e As EventArgs) Handles Users_UpdateUserNameSubmit.Click
        ClearErrors()
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("ChangeUserUsername", Me)

        If UpdateUsernameTB.Text.Trim = "" Then
            UpdateUserNameErrorLabel.Text = "The new username cannot be blank."
        ElseIf mySecurityManager.UserNameExists(UpdateUsernameTB.Text) Then
            UpdateUserNameErrorLabel.Text = "A user already exists with the new username."
        ElseIf Not (hasPermission) Then
            UpdateUserNameErrorLabel.Text = "You do not have permission to update a user's username."
        Else
            'Run the update
            mySecurityManager.UpdateUsername(Users_updateselecteduser.Username, UpdateUsernameTB.Text)
        End If
        PopulateUserListviews()

    End Sub

    ''' <summary>
    ''' Checks run in order blank, permission, then match, so a user without permission still sees
    ''' the blank-field message first. The lists reload in every case.
    ''' </summary>
    Private Async Sub Users_UpdateUserPasswordSubmit_Click(sender As Object, e As EventArgs) Handles Users_UpdateUserPasswordSubmit.Click
        ClearErrors()
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("ChangeUserPassword", Me)

        If UpdateUserPasswordTB1.Text.Trim = "" OrElse UpdateUserPasswordTB2.Text.Trim = "" Then
            UpdateUserPasswordErrorLabel.Text = "Password field cannot be blank."
        ElseIf Not (hasPermission) Then
            UpdateUserPasswordErrorLabel.Text = "You do not have permission to update a user's password."
        ElseIf UpdateUserPasswordTB1.Text <> UpdateUserPasswordTB2.Text Then
            UpdateUserPasswordErrorLabel.Text = "Password fields do not match."

        Else
            'run the update
            mySecurityManager.UpdateUserPassword(Users_updateselecteduser.Username, UpdateUserPasswordTB1.Text)

        End If
        PopulateUserListviews()

    End Sub

    ''' <summary>
    ''' Both permission results are awaited before any branching. Worked cases: a non-admin target
    ''' with the box checked and MakeUserAdmin granted is promoted; an admin target with the box
    ''' unchecked and RemoveUserAdmin granted is demoted; an admin target with the box checked gets
    ''' "already an Admin". A non-admin target with the box checked and without MakeUserAdmin falls
    ''' through to the permission message. IsAdmin comes from the user captured on entering update
    ''' mode.
    ''' </summary>
    Private Async Sub Users_UpdateUserAdminSubmit_Click(sender As Object, e As EventArgs) Handles Users_UpdateUserAdminSubmit.Click
        ClearErrors()
        Dim hasAdminPermissionGive As Boolean = Await mySecurityManager.HasPermissions("MakeUserAdmin", Me)
        Dim hasAdminPermissionRemove As Boolean = Await mySecurityManager.HasPermissions("RemoveUserAdmin", Me)

        If hasAdminPermissionGive AndAlso Users_UpdateUserAdminCB.Checked AndAlso
                Not (Users_updateselecteduser.IsAdmin) Then
            ' Give admin permission
            mySecurityManager.UpdateUserAdmin(Users_updateselecteduser.Username, Users_UpdateUserAdminCB.Checked)

        ElseIf hasAdminPermissionRemove AndAlso Not (Users_UpdateUserAdminCB.Checked) AndAlso
                Users_updateselecteduser.IsAdmin Then
            ' Can remove admin permission
            mySecurityManager.UpdateUserAdmin(Users_updateselecteduser.Username, Users_UpdateUserAdminCB.Checked)

        ElseIf Users_updateselecteduser.IsAdmin AndAlso Users_UpdateUserAdminCB.Checked Then
            'Already admin
            UpdateUserAdminErrorLabel.Text = "User is already an Admin."

        ElseIf Not (Users_updateselecteduser.IsAdmin) AndAlso Not (Users_UpdateUserAdminCB.Checked) Then
            'Already not admin
            UpdateUserAdminErrorLabel.Text = "User is already not an Admin."
        Else
            'No permission of other type
            UpdateUserAdminErrorLabel.Text = "You do not have permission to do that."

        End If
        PopulateUserListviews()

    End Sub

    ''' <summary>
    ''' Writes the descriptor text for the user captured in update mode, then reloads the user
    ''' lists.
    ''' </summary>
    Private Async Sub Users_UpdateDescriptorSubmit_Click(sender As Object, e As EventArgs) Handles Users_UpdateDescriptorSubmit.Click
        ClearErrors()
        mySecurityManager.UpdateUserDescriptor(Users_updateselecteduser.Username, UpdateDescriptorTB.Text)
        PopulateUserListviews()

    End Sub

    ''' <summary>
    ''' After the permission check, a groups-tab user and a selected membership row are both
    ''' required. Only that user's group list is reloaded.
    ''' </summary>
    Private Async Sub RemoveGroupFromUserButton_Click(sender As Object, e As EventArgs) Handles RemoveGroupFromUserButton.Click
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("RemoveUserFromGroup", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to remove a user from a group."
            Exit Sub

        End If

        If Groups_selecteduser IsNot Nothing AndAlso SelectedUsersGroupsList.SelectedItems.Count Then
            mySecurityManager.RemoveUserFromGroup(Groups_selecteduser.Username, CStr(SelectedUsersGroupsList.SelectedItems(0)))
            Call Groups_PopulateUsersGroupList(Groups_selecteduser.Username)

        End If

    End Sub

    ''' <summary>
    ''' Adds the user to the first group selected in the full group list, then reloads that user's
    ''' memberships.
    ''' </summary>
    Private Async Sub AddUserToGroup_Click(sender As Object, e As EventArgs) Handles AddUserToGroup.Click
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("AddUserToGroup", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to add a user to a group."
            Exit Sub

        End If

        If Groups_selecteduser IsNot Nothing AndAlso AllGroupsList.SelectedItems.Count Then
            mySecurityManager.AddUserToGroup(Groups_selecteduser.Username, CStr(AllGroupsList.SelectedItems(0)))
            Call Groups_PopulateUsersGroupList(Groups_selecteduser.Username)

        End If

    End Sub

    ''' <summary>
    ''' The name is trimmed, and blank or already-listed names are skipped silently. Items.Contains
    ''' compares exactly, so "Ops" is not treated as a duplicate when "ops" is listed. On success
    ''' the text box clears and both group lists reload.
    ''' </summary>
    Private Async Sub AddNewGroupButton_Click(sender As Object, e As EventArgs) Handles AddNewGroupButton.Click
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("CreateNewGroup", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to create a new group."
            Exit Sub

        ElseIf NewGroupNameTB.Text.Trim <> "" AndAlso Not (AllGroupsList.Items.Contains(NewGroupNameTB.Text.Trim)) Then
            mySecurityManager.CreateNewGroup(NewGroupNameTB.Text.Trim)
            NewGroupNameTB.Text = ""
            Groups_PopulateGroupsList()
            Permissions_PopulateGroupsList()

        End If

    End Sub

    ''' <summary>
    ''' Deletes the first selected group, then reloads both group lists and the selected user's
    ''' memberships, since the deleted group may have appeared there.
    ''' </summary>
    Private Async Sub DeleteGroupButton_Click(sender As Object, e As EventArgs) Handles DeleteGroupButton.Click
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("RemoveGroup", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to remove a group."
            Exit Sub

        End If

        If AllGroupsList.SelectedItems.Count Then
            mySecurityManager.RemoveGroup(AllGroupsList.SelectedItems(0).trim)
            Call Groups_PopulateGroupsList()
            Call Permissions_PopulateGroupsList()
            If Groups_selecteduser IsNot Nothing Then
                Groups_PopulateUsersGroupList(Groups_selecteduser.Username)

            End If
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Also runs on GotFocus, so refocusing the list reloads from SecurityManager and discards
    ''' unsaved row edits. Unchecking GiveAll first can set the old rows False, but they are
    ''' replaced on reload. Clearing the group selection keeps a single source active; that raises
    ''' the group handler, which does nothing when no group is selected.
    ''' </summary>
    Private Async Sub Permissions_UsersListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Permissions_UsersListView.SelectedIndexChanged, Permissions_UsersListView.GotFocus
        GiveAllCheckBox.Checked = False
        If Permissions_UsersListView.SelectedItems.Count Then
            GroupsListView.SelectedItems.Clear()
            Permissions_UserSelected = True
            Permissions_SelectedPermissionLevel = Await mySecurityManager.GetUserPermissions(Permissions_UsersListView.SelectedItems(0).SubItems(0).Text)
            Call Permissions_LoadPermissions(Permissions_SelectedPermissionLevel)
            Permissions_PermissionsLabel.Text = "Permissions for User: " & Permissions_UsersListView.SelectedItems(0).SubItems(0).Text
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the user handler: clears the user selection, marks the source as a group and loads
    ''' that group's permissions by the row's text.
    ''' </summary>
    Private Async Sub GroupsListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GroupsListView.SelectedIndexChanged, GroupsListView.GotFocus
        GiveAllCheckBox.Checked = False
        If GroupsListView.SelectedItems.Count Then
            Permissions_UsersListView.SelectedItems.Clear()
            Permissions_UserSelected = False
            Permissions_SelectedPermissionLevel = Await mySecurityManager.GetGroupPermissions(GroupsListView.SelectedItems(0).SubItems(0).Text)
            Call Permissions_LoadPermissions(Permissions_SelectedPermissionLevel)
            Permissions_PermissionsLabel.Text = "Permissions for Group: " & GroupsListView.SelectedItems(0).SubItems(0).Text

        End If

    End Sub

    ''' <summary>
    ''' Each row is written only while its source user or group is still selected. The baseline for
    ''' a row is True on an admin level, otherwise the stored value. Example: non-admin user,
    ''' permission stored False, row showing True leads to ChangeUserPermission with True. On an
    ''' admin level only rows set to False are sent.
    ''' </summary>
    Private Async Sub Permissions_SaveButton_Click(sender As Object, e As EventArgs) Handles Permissions_SaveButton.Click
        'see if they have permission to change permissions
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("ChangePermissions", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to change permissions for a user or group."
            Exit Sub

        End If
        'Go through all of our listview items to see if changed
        For Each item As ListViewItem In PermissionsListView.Items
            If item.SubItems.Count > 0 Then
                'need to check the permissions stuff
                If Permissions_UserSelected Then
                    If Permissions_UsersListView.SelectedItems.Count > 0 Then
                        If Not (Permissions_UsersListView.SelectedItems(0).SubItems.Count > 0) Then
                            'invalid selection, skip
                            Continue For

                        End If
                    Else
                        'invalid selection, skip
                        Continue For

                    End If
                ElseIf GroupsListView.SelectedItems.Count > 0 AndAlso GroupsListView.SelectedItems(0).SubItems.Count > 0 Then
                    'need to change permission
                Else
                    'invalid selection, skip
                    Continue For

                End If

                ' Make our changes
                Dim permName As String = item.SubItems(0).Text
                ' Row text is always "True" or "False", written by the loader, the floating
                ' checkbox or GiveAll, so CBool can convert it.
                Dim permValue As Boolean = CBool(item.SubItems(1).Text)
                If permValue <> (Permissions_SelectedPermissionLevel.IsAdmin OrElse CBool(Permissions_SelectedPermissionLevel.Permissions(permName).ToString)) Then
                    ' Change needed
                    If Permissions_UserSelected Then
                        mySecurityManager.ChangeUserPermission(Permissions_UsersListView.SelectedItems(0).SubItems(0).Text, permName, permValue)
                    Else
                        mySecurityManager.ChangeGroupPermission(GroupsListView.SelectedItems(0).SubItems(0).Text, permName, permValue)
                    End If

                Else
                    'No Change Needed, Skip
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Marshals to the UI thread when needed, and only a single selected row gets a checkbox.
    ''' </summary>
    Private Async Sub Permissions_PermissionSelectedIndexChanged(sender As Object, e As EventArgs) Handles PermissionsListView.SelectedIndexChanged
        If PermissionsListView.InvokeRequired Then
            PermissionsListView.Invoke(Sub() Permissions_PermissionSelectedIndexChanged(sender, e))
            Exit Sub

        End If
        If PermissionsListView.SelectedItems.Count <> 1 Then
            Exit Sub

        End If

        'See if we can change permissions
        ClearCheckBox()
        Dim hasPermission As Boolean = Await mySecurityManager.HasPermissions("ChangePermissions", Me)
        If Not (hasPermission) Then
            Users_ErrorLabel.Text = "You do not have permission to change permissions for a user or group."
            Exit Sub

        End If

        'Add permision change box
        Dim cb As New CheckBox
        cb.Tag = PermissionsListView.SelectedItems(0).SubItems(0).Text
        cb.Size = New Size(15, 15)
        Dim pointA As Point = PermissionsListView.SelectedItems(0).SubItems(1).Bounds.Location
        ' Offsets the checkbox 15 plus 20 pixels right of the value column's left edge: column
        ' bounds at (120, 40) put it at (155, 40).
        pointA += New Size(cb.Width, 0) + New Size(20, 0)
        cb.Location = pointA
        PermissionsListView.Controls.Add(cb)
        ' The initial state is set before the handler is attached, so loading the row's value does
        ' not trigger a write back into the row.
        If PermissionsListView.SelectedItems(0).SubItems(1).Text = "True" Then
            cb.Checked = True
        End If
        PermissionChangeCheckBox = cb
        AddHandler PermissionChangeCheckBox.CheckedChanged, AddressOf PermissionCheckBox_Changed

    End Sub
End Class
