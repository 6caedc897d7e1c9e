' Drives SecurityConfigForm through its named controls with the shared Store helpers, after a
' static admin login on the local security store. A click takes effect only later, so each step
' pumps the message loop until SecurityManager or SQLiteSecurityConnector shows the change, then
' asserts it. Users and groups are made under T_ names and removed again by the same test.
Imports Xunit

''' <summary>Users, groups and permissions set through SecurityConfigForm as the admin, on the test store.</summary>
Public Class ConfigFormTests

    ''' <summary>
    ''' Logs in as the admin without a prompt and opens the form over owner. Waits until the users
    ''' list has filled before any control is used.
    ''' </summary>
    Private Shared Function OpenAsAdmin(owner As Form) As SecurityConfigForm
        Store.Local().BlockingAttemptStaticLogin("cyretor", "dataserv")
        Dim f As New SecurityConfigForm
        f.DisplayForm(owner)
        Store.PumpUntil(Function() Store.Ctl(Of ListView)(f, "Users_UsersListView").Items.Count > 0)
        Return f
    End Function

    <Fact>
    Public Sub Users_AreAddedChangedAndRemoved()
        Dim sm As SecurityManager = SecurityManager.getInstance()
        Using owner As New Form
            ' The owner is shown first, so the config form has a visible parent window.
            owner.Show()
            Using f As SecurityConfigForm = OpenAsAdmin(owner)
                Store.Ctl(Of TextBox)(f, "NewUserNameTB").Text = "T_alice"
                Store.Ctl(Of TextBox)(f, "NewUserPasswordTB1").Text = "pw1"
                Store.Ctl(Of TextBox)(f, "NewUserPasswordTB2").Text = "pw1"
                Store.Click(f, "Users_NewUserCreateButton")
                Store.PumpUntil(Function() sm.UserNameExists("T_alice"))
                ' Checks that the new account accepts the password typed twice into the create
                ' fields.
                Assert.True(sm.GetUser("T_alice").IsValidLogin("T_alice", "pw1"))

                ' Picking the user in the list chooses the account the password update fields
                ' apply to.
                Store.Pick(f, "Users_UsersListView", "T_alice")
                Store.Ctl(Of TextBox)(f, "UpdateUserPasswordTB1").Text = "pw2"
                Store.Ctl(Of TextBox)(f, "UpdateUserPasswordTB2").Text = "pw2"
                Store.Click(f, "Users_UpdateUserPasswordSubmit")
                Store.PumpUntil(Function() sm.GetUser("T_alice").IsValidLogin("T_alice", "pw2"))
                Assert.True(sm.GetUser("T_alice").IsValidLogin("T_alice", "pw2"))

                ' Picked again before removing, so the Remove button acts on this account.
                Store.Pick(f, "Users_UsersListView", "T_alice")
                Store.Click(f, "Users_RemoveButton")
                Store.PumpUntil(Function() Not sm.UserNameExists("T_alice"))
                Assert.False(sm.UserNameExists("T_alice"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Groups_AreCreatedJoinedAndDeleted()
        Dim sm As SecurityManager = SecurityManager.getInstance()
        Using owner As New Form
            owner.Show()
            Using f As SecurityConfigForm = OpenAsAdmin(owner)
                Store.Ctl(Of TextBox)(f, "NewGroupNameTB").Text = "T_testers"
                Store.Click(f, "AddNewGroupButton")
                Dim groups As ListBox = Store.Ctl(Of ListBox)(f, "AllGroupsList")
                Store.PumpUntil(Function() groups.Items.Contains("T_testers"))

                ' On the Groups page, operator is picked in its own user list and the new group in
                ' AllGroupsList, then AddUserToGroup joins them.
                Store.Pick(f, "Groups_UsersListView", "operator")
                groups.SelectedItem = "T_testers"
                Store.Click(f, "AddUserToGroup")
                Store.PumpUntil(Function() sm.GetUsersGroups("operator").Contains("T_testers"))
                Assert.Contains("T_testers", sm.GetUsersGroups("operator"))

                Store.Click(f, "DeleteGroupButton")
                Store.PumpUntil(Function() Not sm.GetGroupList().Contains("T_testers"))
                Assert.DoesNotContain("T_testers", sm.GetGroupList())
                ' Deleting the group also drops it from operator's groups.
                Assert.DoesNotContain("T_testers", sm.GetUsersGroups("operator"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GroupPermission_GivenInTheForm_PassesHasPermissionsForItsMember()
        Dim sm As SecurityManager = SecurityManager.getInstance()
        Using owner As New Form
            owner.Show()
            Using f As SecurityConfigForm = OpenAsAdmin(owner)
                Store.Pick(f, "GroupsListView", "operators")
                Store.Pick(f, "PermissionsListView", "AdministerCycle")
                Dim list As ListView = Store.Ctl(Of ListView)(f, "PermissionsListView")
                ' The checkbox appears on the permissions list only after a group and a permission
                ' are picked. The test waits for it, then ticks the first one.
                Store.PumpUntil(Function() list.Controls.OfType(Of CheckBox).Any())
                list.Controls.OfType(Of CheckBox).First().Checked = True
                Store.Click(f, "Permissions_SaveButton")
                ' Polls the connector's stored group permissions, not the form, so the save is
                ' seen in the store itself.
                Store.PumpUntil(Function() SQLiteSecurityConnector.getInstance().GetGroupPermissions("operators").Permissions("AdministerCycle"))
                Assert.True(SQLiteSecurityConnector.getInstance().GetGroupPermissions("operators").Permissions("AdministerCycle"))
            End Using

            ' After the form closes, operator is made the current user with a logout time set. The
            ' permission just given to the operators group must then pass for this member.
            sm.LogoutTime = 60000
            sm.SetLoggedInUser(sm.GetUser("operator"))
            ' HasPermissions takes the owner form, and its result is waited on with Store.Wait.
            Assert.True(Store.Wait(sm.HasPermissions("AdministerCycle", owner)))
        End Using
    End Sub

End Class
