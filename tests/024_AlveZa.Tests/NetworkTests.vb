' Checks the network helpers on this machine and against a local engine: loopback ping, the
' network report header, process lookup, connection string splitting, and the diagnostics form's
' PLC ping list and QR code.
Imports System.Net.NetworkInformation
Imports AlveZa.Global
Imports Xunit

Public Class NetworkTests

    <Fact>
    Public Sub PingAndNetworkInfo_DescribeThisMachine()
        Assert.Equal(IPStatus.Success, Functions.PingAddress("127.0.0.1").Status)
        Assert.StartsWith($"Network Configuration for '{Environment.MachineName}'", Functions.GetNetworkInfo())
        ' The test's own process is running, so its name is found.
        Assert.True(Functions.IsProcessOpen(Process.GetCurrentProcess().ProcessName))
    End Sub

    <Fact>
    Public Sub SplitSQLConnectionString_KeepsTheFirstOfARepeatedKey()
        Dim parts As Dictionary(Of String, String) = Functions.SplitSQLConnectionString("Server=a;Database=b;Server=c;Integrated Security")
        ' Keys are upper-cased, the repeated Server keeps its first value, and a key with no =
        ' maps to True.
        Assert.Equal("a", parts("SERVER"))
        Assert.Equal("b", parts("DATABASE"))
        Assert.Equal("True", parts("INTEGRATED SECURITY"))
    End Sub

    <Fact>
    Public Sub Diagnostics_ListsAndPingsThePLCsAndShowsTheMobileQr()
        Dim dsPLC As New DataSet
        dsPLC.ReadXmlSchema(New IO.StringReader(Files.GetSchema(Files.PLC)))
        dsPLC.Tables("PLC").Rows.Add("Line1", 1, 2, "127.0.0.1")
        ' The engine stand-in on its sample data.
        Dim port As Integer = New EngineStandIn.Engine(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData")).Listen(0)
        Dim frm As New GlobalDiagnostics
        frm.DisplayForm(dsPLC, port.ToString, "127.0.0.1")
        Dim lvPLC As ListView = CType(frm.Controls.Find("lvPLC", True)(0), ListView)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Pings finish asynchronously, so messages are pumped for up to 10 seconds until the
        ' single row's third column reads Success.
        While sw.ElapsedMilliseconds < 10000 AndAlso Not (lvPLC.Items.Count = 1 AndAlso lvPLC.Items(0).SubItems.Count > 2 AndAlso lvPLC.Items(0).SubItems(2).Text = "Success")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The QR holds the engine's network status, which names the engine's address.
        Dim payload As String = CStr(GetType(GlobalDiagnostics).GetMethod("FetchNetworkStatusPayload", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing))
        Assert.Contains($"127.0.0.1:{port}", payload)
        Assert.NotNull(CType(frm.Controls.Find("MobileQrBox", True)(0), PictureBox).Image)
        Assert.Equal("Line1", lvPLC.Items(0).Text)
        Assert.Equal("Success", lvPLC.Items(0).SubItems(2).Text)
        frm.Close()
    End Sub
End Class
