' Checks SecurityManager's local store, login and logout prompts, timeout, sessions, remote
' logging, licence reading and encrypted XML. Store.Local gives the manager on the SQLite store in
' the working folder. Each prompt is answered by a handler registered with Store.WhenShown before
' the call that opens it. The remote log test redirects Console output and starts an engine on a
' free port to see the entry arrive, then restores the console and Local mode in Finally.
Imports System.IO
Imports AlveZa
Imports BeltadorMessaging
Imports Xunit

Public Class SecurityTests

    <Fact>
    Public Sub LocalStore_IsMadeInTheWorkingFolderWithTheDefaultAccounts()
        Dim sm As SecurityManager = Store.Local()

        ' The store file is made in the current directory, not next to the test assembly.
        Assert.Equal(Path.Combine(Environment.CurrentDirectory, "DSE_DB.db3"), SQLiteSecurityConnector.getInstance().DatabasePath)
        Assert.True(sm.GetUser("cyretor").IsAdmin)
        Assert.True(sm.GetUser("operator").IsValidLogin("operator", "dataserv"))
        ' By default operator is only in the operators group and lacks EditRecipe.
        Assert.Equal({"operators"}, sm.GetUsersGroups("operator"))
        Assert.False(SQLiteSecurityConnector.getInstance().GetUserPermissions("operator").Permissions("EditRecipe"))
    End Sub

    <Fact>
    Public Sub LocalUser_IsRenamedToAFreeName()
        Dim sm As SecurityManager = Store.Local()
        sm.CreateNewUser("T_bob", "pw", False, "")

        ' UpdateUsername reports success with the text "Success.", and the password stays with the
        ' renamed account.
        Assert.Equal("Success.", sm.UpdateUsername("T_bob", "T_robert"))
        Assert.True(sm.GetUser("T_robert").IsValidLogin("T_robert", "pw"))
        Assert.False(sm.UserNameExists("T_bob"))
        ' Removed again, because every test in the assembly uses the same store.
        sm.RemoveUser("T_robert")
    End Sub

    <Fact>
    Public Sub UnknownPermission_IsRegisteredWhenChallenged()
        Dim sm As SecurityManager = Store.Local()

        ' A permission not yet in the store fails the challenge but is added to operator's
        ' permissions as a result.
        Assert.False(sm.GetUser("operator").ChallengePermissions("T_NewlyAsked"))
        Assert.True(SQLiteSecurityConnector.getInstance().GetUserPermissions("operator").Permissions.ContainsKey("T_NewlyAsked"))
    End Sub

    <Fact>
    Public Sub LoginPrompt_LogsInTheUser_AndLogoutLogsOut()
        Dim sm As SecurityManager = Store.Local()
        Using owner As New Form
            owner.Show()
            ' Registered before Login, which shows frmLoginLocal and waits. The handler fills in
            ' the default operator account and clicks LoginButton.
            Store.WhenShown(Of frmLoginLocal)(Sub(f)
                                                  Store.Ctl(Of TextBox)(f, "UsernameTB").Text = "operator"
                                                  Store.Ctl(Of TextBox)(f, "PasswordTB").Text = "dataserv"
                                                  Store.Click(f, "LoginButton")
                                              End Sub)
            Assert.True(Store.Wait(sm.Login(owner)))
            Assert.Equal("operator", sm.LoggedInUserName)
            ' The change of user is also written to the Log singleton.
            Assert.Contains(Log.GetInstance().LogItems, Function(i) i.Message = "Security - Logged in user changed to 'operator'")

            ' Logout shows a MessageDisplay, and accepting it lets the logout go ahead.
            Store.WhenShown(Of MessageDisplay)(Sub(m) CType(m.AcceptButton, Button).PerformClick())
            Assert.True(sm.Logout(owner))
            Assert.Null(sm.CurrentUser)
        End Using
    End Sub

    <Fact>
    Public Sub TimedOutUser_IsLoggedOutAndPromptedAgain()
        Dim sm As SecurityManager = Store.Local()
        sm.SetLoggedInUser(sm.GetUser("cyretor"))
        ' A 1 ms logout time and a 20 ms sleep leave the session expired before the permission
        ' check.
        sm.LogoutTime = 1
        Threading.Thread.Sleep(20)

        ' The expired session brings up the login prompt again. Cancelling it makes the check fail
        ' and leaves no current user.
        Store.WhenShown(Of frmLoginLocal)(Sub(f) Store.Click(f, "CancelLoginButton"))
        Assert.False(sm.HasPermissionsBlocking("JustLogin", Nothing))
        Assert.Null(sm.CurrentUser)
    End Sub

    <Fact>
    Public Sub StaticLogin_BypassesTheTimeout_UntilATimeoutIsSet()
        Dim sm As SecurityManager = Store.Local()
        ' A static login leaves LogoutTime at 0 and bypasses the timeout. Setting a timeout
        ' afterwards turns the bypass off.
        sm.BlockingAttemptStaticLogin("cyretor", "dataserv")
        Assert.Equal("cyretor", sm.LoggedInUserName)
        Assert.Equal(0, sm.LogoutTime)

        sm.LogoutTime = 60000
        Assert.False(sm.BypassTimeout)
    End Sub

    <Fact>
    Public Sub SessionRemove_ByAnUnknownKey_LeavesTheSessions()
        Dim sessions As New SecuritySessionCollection()
        sessions.Add(New SecuritySession("operator", "127.0.0.1"))
        ' Removing a key that is not in the collection leaves the one session in place.
        sessions.Remove("T unknown key")
        Assert.Equal(1, sessions.Count)
    End Sub

    <Fact>
    Public Sub RemoteSecurityLog_GoesToTheEngine()
        Dim sm As SecurityManager = Store.Local()
        Dim data As String = Path.Combine(Path.GetDirectoryName(GetType(SecurityTests).Assembly.Location), "SampleData")
        Dim console As New StringWriter
        Dim out As TextWriter = System.Console.Out
        ' Synchronized, because the engine can write to the console from another thread.
        System.Console.SetOut(TextWriter.Synchronized(console))
        Try
            sm.Mode = SecurityManager.Location_Mode.Remote
            sm.RemoteHost = "127.0.0.1"
            ' Listen(0) takes a free port and returns it, and in Remote mode the manager sends its
            ' log entry there.
            sm.RemotePort = New EngineStandIn.Engine(data).Listen(0)
            sm.SecurityLog("T remote entry", LogItem.BeltadorEvents.Security)
            Store.PumpUntil(Function() console.ToString().Contains("LOG [164] T remote entry"))
        Finally
            System.Console.SetOut(out)
            ' Mode goes back to Local even on failure, as the manager is shared with the other
            ' tests.
            sm.Mode = SecurityManager.Location_Mode.Local
        End Try
        Assert.Contains("LOG [164] T remote entry", console.ToString())
    End Sub

    <Fact>
    Public Sub UnencryptedFile_IsNoLicence()
        Dim file As String = Path.GetTempFileName()
        ' A plain licence XML, not encrypted, is read as FailureAccessing instead of as an empty
        ' licence.
        IO.File.WriteAllText(file, "<BeltaDorLicenses />")
        Try
            Assert.Equal(SecurityManager.LicenseTypes.FailureAccessing, SecurityManager.GetLicenseInfo(file).Type)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptedXml_ReadsBackWhatWasSaved()
        Dim dir As String = Path.GetTempPath()
        Dim ds As New DataSet("Settings")
        ds.Tables.Add("Setting").Columns.Add("Value")
        ds.Tables(0).Rows.Add("T value")
        ' The saved file's name gets .encrypted appended, and that name is what ReadEncryptedXML
        ' is given below.
        Assert.True(SecurityManager.SaveEncryptedXML(ds, "TormeMexTests.xml", dir))
        Try
            Dim back As New DataSet
            Assert.True(SecurityManager.ReadEncryptedXML(back, "TormeMexTests.xml.encrypted", dir))
            Assert.Equal("T value", back.Tables("Setting").Rows(0)("Value"))
        Finally
            ' The encrypted file is deleted from the temp folder whether or not the read
            ' succeeded.
            File.Delete(Path.Combine(dir, "TormeMexTests.xml.encrypted"))
        End Try
    End Sub

End Class
