' Exercises the BeltadorMailManager singleton and single DataservMail servers against an SmtpSink
' on loopback, inside the work folder that UseWorkFolder sets for each test. Each test calls Reset
' before getInstance, so no server, group or queued mail carries over. The first test goes
' configure, send, Save, Kill, Reset, Load, then pumps until the queue has drained into the sink.
Imports System.Net.Mail

''' <summary>
''' The mail manager: servers, default server and address groups saved and loaded, unsent mail kept on disk
''' and sent after a reload, and the SMTP probe.
''' </summary>
Public Class MailTests

    Public Sub New()
        UseWorkFolder()
    End Sub

    <Fact>
    Public Sub SavedSettingsAndUnsentMail_AreLoadedAndSent()
        Using smtp As New SmtpSink
            BeltadorMailManager.Reset()
            Dim manager As BeltadorMailManager = BeltadorMailManager.getInstance()
            manager.AddMailServer(New DataservMail("Plant", True) With {.Host = "127.0.0.1", .Port = CStr(smtp.Port), .SendAddress = New MailAddress("dramelix@localhost")})
            manager.AddAddressGroup("Ops")
            manager.AddAddressToGroup("Ops", "shift@localhost")
            ' Ops holds a single address, and the send is expected to return 1.
            Assert.Equal(1, manager.SendMailThroughDefault("Ops", "Press stopped", "Line 2"))
            Dim saved As DataSet = manager.Save()
            ' After Kill the mail is expected to still be on disk, as one file in the Server_Plant
            ' folder.
            manager.Kill()
            Assert.Single(Directory.GetFiles(Path.Combine("MailFailures", "Server_Plant")))

            BeltadorMailManager.Reset()
            BeltadorMailManager.getInstance().Load(saved)
            ' The reload must both deliver the queued mail and delete its file, so pumping waits
            ' for both conditions.
            PumpUntil(Function() smtp.Messages.Count > 0 AndAlso Directory.GetFiles(Path.Combine("MailFailures", "Server_Plant")).Length = 0)
            BeltadorMailManager.getInstance().Kill()

            Assert.Equal("Plant", BeltadorMailManager.getInstance().DefaultMailServer)
            Assert.Equal({"shift@localhost"}, BeltadorMailManager.getInstance().GetAddressesFromGroup("Ops"))
            Assert.Contains("Press stopped", smtp.Messages.Single())
            Assert.Contains("shift@localhost", smtp.Messages.Single())
            Assert.Empty(Directory.GetFiles(Path.Combine("MailFailures", "Server_Plant")))

            Assert.True(DataservMail.TestConnection("127.0.0.1", smtp.Port))
        End Using
        ' TestConnection is true while the sink listens, and false on port 1 once the sink is
        ' disposed.
        Assert.False(DataservMail.TestConnection("127.0.0.1", 1))
    End Sub

    <Fact>
    Public Sub MailQueuedWhileTheServerIsDown_IsSentOnceItIsUp()
        ' Binding to port 0 lets the OS pick a free port, and stopping at once leaves a port where
        ' nothing listens, so the first send fails.
        Dim down As New TcpListener(Net.IPAddress.Loopback, 0)
        down.Start()
        Dim downPort As Integer = CType(down.LocalEndpoint, Net.IPEndPoint).Port
        down.Stop()
        Using smtp As New SmtpSink
            BeltadorMailManager.Reset()
            Dim server As New DataservMail("Down") With {.Host = "127.0.0.1", .Port = CStr(downPort), .SendAddress = New MailAddress("dramelix@localhost")}
            server.SendMessage("ops@localhost", "Press stopped", "Line 2")
            ' The failed attempt has time to happen before the port is switched, and the mail must
            ' then arrive with no second SendMessage call.
            Thread.Sleep(4500)
            server.Port = CStr(smtp.Port)
            PumpUntil(Function() smtp.Messages.Count > 0)
            server.Close()
            Assert.Contains("Press stopped", smtp.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub RemovingANameThatMatchesNoServer_LeavesTheServersAsTheyAre()
        BeltadorMailManager.Reset()
        Dim manager As BeltadorMailManager = BeltadorMailManager.getInstance()
        manager.AddMailServer(New DataservMail("Plant", True))
        ' Office names no server, so the one entry stays. The repeated Default call finds no
        ' server left and must not fail.
        manager.RemoveMailServer("Office")
        Assert.Single(manager.MailServers)
        manager.RemoveMailServer("Default")
        manager.RemoveMailServer("Default")
        Assert.Empty(manager.MailServers)
    End Sub
End Class
