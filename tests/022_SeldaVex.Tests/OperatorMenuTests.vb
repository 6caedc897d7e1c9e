Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The operator menus of the main screen, each clicked as the operator clicks it, against the engine stand-in that
''' StartPathTests starts (one engine and one main screen per process).
''' </summary>
Public Class OperatorMenuTests

    ''' <summary>The HMI's remote security against the stand-in for the body; the local administrator after it.</summary>
    Private Shared Sub WithRemoteSecurity(body As Action(Of TormeMex.SecurityManager))
        MainScreen()
        Dim sm = TormeMex.SecurityManager.getInstance()
        sm.Mode = TormeMex.SecurityManager.Location_Mode.Remote
        sm.RemoteHost = "localhost"
        sm.RemotePort = Port
        Try
            body(sm)
        Finally
            sm.Mode = TormeMex.SecurityManager.Location_Mode.Local
            sm.SetLoggedInUser(sm.GetUser("cyretor"))
        End Try
    End Sub

    <Fact>
    Public Sub Logout_IsLoggedByTheEngine()
        ' Logging in starts a session with the engine (SecurityStartSession), which needs the entry assembly's version:
        ' the test runner's domain has none, so the login itself is run in the program only (see the README).
        WithRemoteSecurity(Sub(sm)
                               sm.SetLoggedInUser(New TormeMex.BeltadorUser("operator", "", "", False, Nothing))
                               Dim logout = Member(Of ToolStripItem)(MainScreen(), "LogoutToolStripMenuItem")
                               Assert.True(WaitFor(Function() logout.Text = "Logout operator", 10))
                               Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.Yes)
                                   Click("LogoutToolStripMenuItem")
                               End Using
                               Assert.Null(sm.CurrentUser)
                               Assert.True(EngineGot("LOG [163] The user has logged out."))
                           End Sub)
    End Sub

    <Fact>
    Public Sub ViewRecipes_ReadsTheRecipes()
        MainScreen()
        ' The recipe form hosts WPF, which Mono does not load: the HMI says so once the recipes are read.
        Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.OK)
            Click("ViewRecipesToolStripMenuItem")
            Assert.True(EngineGot("GETRECIPES -> 1 LanvoVo.RecipeCollection"))
        End Using
    End Sub

    <Fact>
    Public Sub Diagnostics_ReadsThePlcsOfTheEngine()
        MainScreen()
        Dim shown As AlveZa.GlobalDiagnostics = Nothing
        Using WhenShown(Of AlveZa.GlobalDiagnostics)(Sub(f) shown = f)
            Click("mnuDiagnostics")
            Assert.True(EngineGot("PLC.xml -> file"))
            Assert.True(WaitFor(Function() shown IsNot Nothing, 10))
        End Using
        shown.Close()
    End Sub

    <Fact>
    Public Sub TagViewer_WritesATag()
        MainScreen()
        Dim viewer As SeldaVex.frmTagViewer = Nothing
        Using WhenShown(Of SeldaVex.frmTagViewer)(Sub(f) viewer = f)
            Click("TagViewerToolStripMenuItem1")
            Assert.True(WaitFor(Function() viewer IsNot Nothing, 10))
        End Using
        Dim list = Member(Of ListView)(viewer, "_lvTagList")
        Assert.True(WaitFor(Function() list.Items.Cast(Of ListViewItem).Any(Function(i) CStr(i.Tag) = "TAGGROUP::Demo::TAG::Counter"), 10))
        list.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = "TAGGROUP::Demo::TAG::Counter").Selected = True
        Using WhenShown(Of CytaLio.WriteSingleTag)(Sub(w)
                                                       w.Controls.OfType(Of TextBox).First().Text = "55"
                                                       w.Controls.OfType(Of Button).First().PerformClick()
                                                   End Sub)
            GetType(SeldaVex.frmTagViewer).GetMethod("lvTagList_SelectedIndexChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(viewer, {list, EventArgs.Empty})
            Assert.True(EngineGot("Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Counter=55"))
        End Using
        viewer.Close()
    End Sub

    <Fact>
    Public Sub RestartEngineJumpListCommand_AsksTheEngineToRestart()
        MainScreen().ReceiveJumpListCommand("RestartEngine")
        Assert.True(EngineGot("Restart -> 1"))
    End Sub

    <Fact>
    Public Sub Reprints_ReadTheOutputMappingsOfTheEngine()
        MainScreen()
        ' The sample engine has no output mappings: the reprint window says so and closes.
        Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.OK)
            Click("mnuReprints")
            Assert.True(EngineGot("OutputMapping.xml -> not found"))
        End Using
    End Sub

    <Fact>
    Public Sub TagMonitor_ShowsATagAddedAgainAfterItsRemoval()
        Dim monitor As New SeldaVex.frmTagViewer
        monitor.ShowAsMonitor(MainScreen())
        Try
            monitor.AddToMonitorList("TAGGROUP::Demo::TAG::Counter")
            Dim list = Member(Of ListView)(monitor, "_lvTagList")
            Assert.True(WaitFor(Function() list.Items.Count = 1, 10))
            list.Items(0).Selected = True
            Member(Of ToolStripItem)(monitor, "RemoveFromMonitorToolStripMenuItem").PerformClick()
            Assert.Equal(0, list.Items.Count)
            monitor.AddToMonitorList("TAGGROUP::Demo::TAG::Counter")
            Assert.True(WaitFor(Function() list.Items.Count = 1, 5), "The tag added again was not shown.")
        Finally
            monitor.Close()
        End Try
    End Sub

End Class
