Imports System.IO
Imports Xunit

''' <summary>
''' The HMI against the engine stand-in, started here on a free port: its tag store, the main screen and the
''' menu commands. The connection, the security manager and the main screen are one instance per process.
''' </summary>
Public Class StartPathTests

    Friend Shared ReadOnly EngineLog As New Tee(Console.Out)
    Friend Shared ReadOnly Port As Integer = StartEngine()
    Private Shared main As SeldaVex.frmMainScreen

    Private Shared Function StartEngine() As Integer
        Dim data As String = Path.Combine(Path.GetTempPath(), "SeldaVexTests_" & Guid.NewGuid().ToString("N"))
        Dim sample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData")
        For Each f As String In Directory.GetFiles(sample, "*", SearchOption.AllDirectories)
            Dim copy As String = Path.Combine(data, f.Substring(sample.Length).TrimStart("/"c, "\"c))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(f, copy)
        Next
        ' The stand-in runs as its own process, as the engine does, so that the HMI's blocked pool threads cannot
        ' starve it; each command it answers comes back on its console and is kept here.
        Console.SetOut(TextWriter.Synchronized(EngineLog))
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim p As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EngineStandIn.exe")
        Dim engine As New Process With {.StartInfo = New ProcessStartInfo("mono", $"""{exe}"" --port {p} --data ""{data}""") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .RedirectStandardInput = True}}
        AddHandler engine.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then Console.WriteLine(e.Data)
        engine.Start()
        engine.BeginOutputReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() engine.Kill()
        Dim started As Date = Now
        Do
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", p)
                End Using
                Exit Do
            Catch ex As Net.Sockets.SocketException When Now < started.AddSeconds(20)
                Threading.Thread.Sleep(100)
            End Try
        Loop
        Return p
    End Function

    ''' <summary>The main screen, started once as the program starts it, with an administrator logged in.</summary>
    Friend Shared Function MainScreen() As SeldaVex.frmMainScreen
        ' The program's UI thread runs under WinForms' context: the HMI's async handlers come back to it.
        If TypeOf Threading.SynchronizationContext.Current IsNot WindowsFormsSynchronizationContext Then Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        If main Is Nothing Then
            Dim folder As String = Path.Combine(Path.GetTempPath(), "SeldaVexTests_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Environment.CurrentDirectory = folder
            ' As Program.Main does under Mono: the UI thread's synchronous web requests need free pool threads, and
            ' only the UI thread takes WinForms' context.
            Threading.ThreadPool.SetMinThreads(100, 100)
            Net.ServicePointManager.DefaultConnectionLimit = Integer.MaxValue
            WindowsFormsSynchronizationContext.AutoInstall = False
            ' A local security store (its default accounts) stands in for the engine's security service.
            Dim sm = TormeMex.SecurityManager.getInstance()
            sm.Mode = TormeMex.SecurityManager.Location_Mode.Local
            sm.LogoutTime = 60 * 60 * 1000
            sm.SetLoggedInUser(sm.GetUser("cyretor"))
            SeldaVex.DSEConnectionHandler.getInstance("localhost", Port)
            main = SeldaVex.frmMainScreen.getInstance()
            ' The runner's command line has no /PORT: the engine's port is given as the switch would give it.
            GetType(SeldaVex.frmMainScreen).GetField("port", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(main, CStr(Port))
            main.Show()
            Assert.True(WaitFor(Function() TextsIn(main).Any(Function(t) t.StartsWith("Counter:")), 30), "The sample screen was not loaded.")
        End If
        Return main
    End Function

    Friend Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Friend Shared Function TextsIn(c As Control) As IEnumerable(Of String)
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf TextsIn))
    End Function

    Friend Shared Sub Click(menuItem As String)
        Member(Of ToolStripItem)(MainScreen(), menuItem).PerformClick()
    End Sub

    ''' <summary>Once a form of type T shows, answer runs on it.</summary>
    Friend Shared Function WhenShown(Of T As Form)(answer As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(o) o.Visible)
                                If f IsNot Nothing Then
                                    tm.Stop()
                                    answer(f)
                                End If
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>
    ''' The engine's answer to a command, asked off the UI thread while it keeps pumping: the HMI's refresh handlers wait
    ''' on the UI thread, and a request made on it could find no pool thread left to complete it.
    ''' </summary>
    Friend Shared Function Engine(command As String) As String
        Dim answer = Task.Run(Function() New Net.WebClient().DownloadString($"http://127.0.0.1:{Port}/{command}"))
        WaitFor(Function() answer.IsCompleted, 30)
        Return answer.Result
    End Function

    ''' <summary>Writes the engine's tag TAGGROUP::name and waits until the HMI's tag store holds the value.</summary>
    Friend Shared Sub WriteEngineTag(name As String, value As String)
        Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::{name}={Uri.EscapeDataString(value)}")
        Assert.True(WaitFor(Function() CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::" & name)) = value, 10))
    End Sub

    ''' <summary>The visible form of type T, once it shows (Nothing if it doesn't within the seconds).</summary>
    Friend Shared Function Shown(Of T As Form)(Optional seconds As Integer = 15) As T
        Dim f As T = Nothing
        WaitFor(Function()
                    f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(o) o.Visible)
                    Return f IsNot Nothing
                End Function, seconds)
        Return f
    End Function

    Friend Shared Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>A property or field of the object by name, public or not.</summary>
    Friend Shared Function Member(Of T)(owner As Object, name As String) As T
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim p = owner.GetType().GetProperty(name, flags)
        Return CType(If(p IsNot Nothing, p.GetValue(owner), owner.GetType().GetField(name, flags).GetValue(owner)), T)
    End Function

    ''' <summary>Raises a control's event through its protected On... method, as a window message would.</summary>
    Friend Shared Sub Raise(target As Control, onEvent As String, e As EventArgs)
        GetType(Control).GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Friend Shared Function EngineGot(command As String) As Boolean
        Return WaitFor(Function() EngineLog.ToString().Contains(command), 10)
    End Function

    <Fact>
    Public Sub EngineTagValue_ReachesTheHmiTagStore()
        ' As the main screen starts: the connection, then the tag reads of the refresh timer.
        Dim dse = SeldaVex.DSEConnectionHandler.getInstance("localhost", Port)
        dse.Write("GET /Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Message=Seven")
        dse.Write("GET /Read?TagScope=Taglist")

        WaitFor(Function() CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Demo::TAG::Message")) = "Seven", 10)
        Assert.Equal("Seven", CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Demo::TAG::Message")))
    End Sub

    <Fact>
    Public Sub WrittenValue_ShowsOnTheMainScreen()
        Dim screen = MainScreen()
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Counter=42")
        Assert.True(WaitFor(Function() TextsIn(screen).Any(Function(t) t.StartsWith("Counter: 42 (")), 20))
    End Sub

    <Fact>
    Public Sub ProgressBar_FillsFromItsMinimum()
        MainScreen()
        ' Minimum 50, maximum 150 and value 100: the bar, rising from the bottom, is half full.
        Dim table = SeldaVex.BeltadorProgressBar.CreationFields()
        Dim name As String = "bar_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        table.Rows(0)("name") = name : table.Rows(0)("parent") = "doMainScreen"
        table.Rows(0)("tagfor_TagMinValue") = "LITERAL::50"
        table.Rows(0)("tagfor_TagMaxValue") = "LITERAL::150"
        table.Rows(0)("tagfor_TagCurrentValue") = "LITERAL::100"
        Dim ds As New DataSet
        ds.Tables.Add(table)
        ScreenEditingTests.Handler.LoadScreenFromDataSet(ds, False, False, False)
        Dim bar = CType(ScreenEditingTests.Handler.GetDisplayObject(name), SeldaVex.BeltadorProgressBar)
        Assert.True(WaitFor(Function()
                                bar.ForceUpdateDisplay()
                                Return Member(Of Single)(bar, "PreviousMinValue") = 50 AndAlso Member(Of Single)(bar, "PreviousCurrentValue") = 100
                            End Function, 5), "The bar was not drawn with its tags' values.")
        Dim image = CType(bar.GetDisplayPanel.BackgroundImage, Bitmap)
        Assert.Equal(bar.ForegroundColor.ToArgb, image.GetPixel(image.Width \ 2, image.Height * 3 \ 4).ToArgb)
        Assert.NotEqual(bar.ForegroundColor.ToArgb, image.GetPixel(image.Width \ 2, image.Height \ 4).ToArgb)
    End Sub

    ''' <summary>Puts a progress circle with the given fields on the main screen and returns its picture once drawn as the tags say.</summary>
    Private Shared Function DrawnCircle(values As Action(Of DataRow), drawn As Func(Of SeldaVex.BeltadorProgressCircle, Boolean)) As Bitmap
        MainScreen()
        Dim circle = PanelDesignerTests.Loaded(Of SeldaVex.BeltadorProgressCircle)(values, False)
        Assert.True(WaitFor(Function()
                                circle.ForceUpdateDisplay()
                                Return circle.GetDisplayPanel.BackgroundImage IsNot Nothing AndAlso drawn(circle)
                            End Function, 5), "The circle was not drawn with its tags' values.")
        Threading.Thread.Sleep(600)
        circle.ForceUpdateDisplay()
        Return CType(circle.GetDisplayPanel.BackgroundImage, Bitmap)
    End Function

    <Fact>
    Public Sub ProgressCircle_FillsFromItsMinimum()
        ' Minimum 50, maximum 150 and value 100: the arc, drawn clockwise from the top, covers the right half only.
        Dim image = DrawnCircle(Sub(row)
                                    row("ArcColor") = Color.Red.ToArgb
                                    row("tagfor_TagMinValue") = "LITERAL::50"
                                    row("tagfor_TagMaxValue") = "LITERAL::150"
                                    row("tagfor_TagCurrentValue") = "LITERAL::100"
                                End Sub,
                                Function(circle) CInt(Member(Of Object)(circle, "min")) = 50 AndAlso CInt(Member(Of Object)(circle, "val")) = 100)
        Dim arcIn = Function(fromX As Integer, toX As Integer) Enumerable.Range(fromX, toX - fromX + 1).Any(Function(x) Enumerable.Range(0, image.Height).Any(Function(y) image.GetPixel(x, y).ToArgb = Color.Red.ToArgb))
        Assert.True(arcIn(image.Width \ 2 + 10, image.Width - 1))
        Assert.False(arcIn(0, image.Width \ 2 - 10))
    End Sub

    <Fact>
    Public Sub ProgressCircle_WritesThePercentageInPercentMode()
        Dim image = DrawnCircle(Sub(row)
                                    row("DisplayMode") = CInt(SeldaVex.ProgressCircleDisplayMode.Percent)
                                    row("TextColor") = Color.Lime.ToArgb
                                    row("tagfor_TagCurrentValue") = "LITERAL::50"
                                    row("tagfor_TagMaxValue") = "LITERAL::100"
                                End Sub,
                                Function(circle) CInt(Member(Of Object)(circle, "val")) = 50)
        ' "50%" is written in the text colour.
        Assert.True(Enumerable.Range(0, image.Width).Any(Function(x) Enumerable.Range(0, image.Height).Any(Function(y)
                                                                                                         Dim c = image.GetPixel(x, y)
                                                                                                         Return c.G > 200 AndAlso c.R < 60 AndAlso c.B < 60
                                                                                                     End Function)))
    End Sub

    <Fact>
    Public Sub ModeTag_SwitchesTheScreens_AndServiceModeMenuWritesTheServiceTag()
        Dim screen = MainScreen()
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Mode=3")
        Assert.True(WaitFor(Function() TextsIn(screen).Any(Function(t) t.StartsWith("Service Screen")), 20))
        wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Mode=1")
        Assert.True(WaitFor(Function() TextsIn(screen).Any(Function(t) t.StartsWith("Counter:")), 20))

        Click("ServiceModeToolStripMenuItem")
        Assert.True(EngineGot("Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::InServiceMode=1"))
    End Sub

    <Fact>
    Public Sub MultistateButton_WritesTheStateItNowShows_WhenTwoStatesLookAlike()
        MainScreen()
        Dim table = SeldaVex.BeltadorMultistateButton.CreationFields()
        Dim state = Function(stateName As String, watch As Integer) $"[STATENAME={stateName},WATCHTAG=,WATCHVALUE={watch},DISPLAYTEXT=Pump," &
                                                                    $"WRITETAG=TAGGROUP::Demo::TAG::Message,WRITEVALUE={stateName},BACKGROUNDTAG={Color.Gray.ToArgb},FOREGROUNDTAG={Color.Black.ToArgb}]"
        table.Rows(0)("name") = "msbPump"
        table.Rows(0)("parent") = "doMainScreen"
        table.Rows(0)("tagfor_WatchTag") = "TAGGROUP::Demo::TAG::Counter"
        table.Rows(0)("displaystates") = state("Fill", 71) & state("Drain", 72)
        ' Made as a screen load makes it, and out of edit mode, as the operator uses it: it takes its clicks.
        Dim button = CType(SeldaVex.BeltadorMultistateButton.Create(table), SeldaVex.BeltadorMultistateButton)
        button.Editing = False
        ' Both states read "Pump" in the same colours; each writes its own name.
        For Each value In {"71", "72"}
            WriteEngineTag("Demo::TAG::Counter", value)
            button.ForceUpdateDisplay()
        Next
        Raise(Member(Of Button)(button, "btnDisplayButton"), "OnClick", EventArgs.Empty)
        Assert.True(EngineGot("Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Message=Drain"))
    End Sub

    <Fact>
    Public Sub MultistateLabelText_FollowsTheTag_WhileItsStateStaysTheSame()
        MainScreen()
        Dim label = SeldaVex.BeltadorMultistateLabel.CreationFields()
        Dim shape = SeldaVex.BeltadorShapedStateDisplay.CreationFields()
        For Each table In {label, shape}
            table.Rows(0)("parent") = "doMainScreen"
            table.Rows(0)("tagfor_WatchTag") = "TAGGROUP::Demo::TAG::Counter"
        Next
        For Each d As SeldaVex.BeltadorMultistateLabel In {SeldaVex.BeltadorMultistateLabel.Create(label), SeldaVex.BeltadorShapedStateDisplay.Create(shape)}
            ' One state, the default, for any count; its text shows the count.
            Dim states As New SeldaVex.DisplayStateCollection
            states.Add(New SeldaVex.DisplayState("Default", "", "999", "Count %%TAGGROUP::Demo::TAG::Counter%%", "", "", Color.Gray.ToArgb.ToString, Color.Black.ToArgb.ToString, False))
            d.DisplayStates = states
            For Each value In {"81", "82"}
                WriteEngineTag("Demo::TAG::Counter", value)
                d.ForceUpdateDisplay()
                Assert.Equal("Count " & value, Member(Of Control)(d, "DisplayLabel").Text)
            Next
        Next
    End Sub

    <Fact>
    Public Sub StartACycle_SendsTheScanItemsAndTheOperator()
        MainScreen()
        WaitFor(Function() SeldaVex.FileHandler.getInstance.GetFile("ScannerConfig.xml") IsNot Nothing, 10)
        Using WhenShown(Of SeldaVex.StartACycleForm)(Sub(f)
                                                         For Each box In f.Controls.OfType(Of TextBox)
                                                             box.Text = "7"
                                                         Next
                                                         CType(f.AcceptButton, Button).PerformClick()
                                                     End Sub)
            Click("StartACycleToolStripMenuItem")
        End Using
        Assert.True(EngineGot("StartCycle?Serial=7&OPID=7&Name="))
    End Sub

    <Fact>
    Public Sub WipeAllCycles_IsConfirmedFirst()
        MainScreen()
        ' Each message is answered as it shows: No to the first warning, Yes to the second, then the notice.
        Dim answers As New Queue(Of DialogResult)({DialogResult.No, DialogResult.Yes, DialogResult.OK})
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    Dim m = Application.OpenForms.OfType(Of BeltadorMessaging.MessageDisplay)().FirstOrDefault(Function(o) o.Visible AndAlso o.DialogResult = DialogResult.None)
                                    If m IsNot Nothing AndAlso answers.Count > 0 Then m.DialogResult = answers.Dequeue()
                                End Sub
            tm.Start()
            Click("mnuWipeAllCycles")
            Assert.DoesNotContain("ResetAllCycles", EngineLog.ToString())
            Click("mnuWipeAllCycles")
            Assert.True(EngineGot("ResetAllCycles"))
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreCurrentUpdate_SendsTheVersionOfTheUpdateSource()
        MainScreen()
        Dim source As String = Path.Combine(Path.GetTempPath(), "SeldaVexTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "version.txt"), "3.0.7" & vbCrLf)
        Dim settings = CType(GetType(SeldaVex.frmMainScreen).Assembly.GetType("SeldaVex.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("UpdateSource") = New Uri(source & "/").AbsoluteUri
        ' As the program does at start: the update menu shows once the source names a newer version.
        GetType(SeldaVex.frmMainScreen).GetMethod("CheckForUpdate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MainScreen(), Nothing)
        Assert.True(WaitFor(Function() Member(Of ToolStripItem)(MainScreen(), "mnuUpdateAvailable").Visible, 10))
        Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.OK)
            Click("mnuIgnoreCurrentUpdate")
            Assert.True(EngineGot("IgnoreDSVersionUpdate?Version=3.0.7 -> 1 Current Version Update Ignored"))
        End Using
    End Sub


    Friend Class Tee
        Inherits StringWriter
        Private ReadOnly out As TextWriter
        Public Sub New(out As TextWriter)
            Me.out = out
        End Sub
        ' The engine writes from its own threads while a test reads the text: both take the lock.
        Public Overrides Sub Write(value As Char)
            SyncLock Me
                MyBase.Write(value)
            End SyncLock
            out.Write(value)
        End Sub
        Public Overrides Sub Write(value As String)
            SyncLock Me
                MyBase.Write(value)
            End SyncLock
            out.Write(value)
        End Sub
        Public Overrides Function ToString() As String
            SyncLock Me
                Return MyBase.ToString()
            End SyncLock
        End Function
    End Class

End Class
