Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The sniffer tests, the data capture with its replay, and the record screen, each opened from the HMI's menus
''' against the engine stand-in that StartPathTests starts (one main screen and one engine per process).
''' </summary>
Public Class SnifferCaptureTests

    ''' <summary>The engine's data folder, as the engine names it.</summary>
    Friend Shared Function EngineData() As String
        Return XDocument.Parse(Engine($"GetSpecialTag?SpecialTag=CONFIGURATIONDATAPATH")).Descendants("ObjectData").First().Value
    End Function

    <Fact>
    Public Sub CaptureOfTheEngine_IsReplayedOnTheMainScreen()
        Dim screen = MainScreen()
        ' A capture as the engine keeps it in its captures folder: every tag, then frames of the changed ones.
        Dim folder = Path.Combine(EngineData(), "captures")
        Directory.CreateDirectory(folder)
        Dim tags As New AlveZa.Components.Tags.TagList()
        tags.TagGroups.Add(New AlveZa.Components.Tags.TagGroup("Demo", "", 0, ""))
        tags.TagGroups("Demo").Tags.Add(New AlveZa.Components.Tags.Tag("Counter", "Demo", "", AlveZa.Components.Tags.Tag.Tag_Type.Real, 0, "", 77))
        Dim capture As New MeldeNor.Capture.Model.CaptureStream(Path.Combine(folder, "run.dscap"))
        capture.BeginCapture(tags)
        Threading.Thread.Sleep(1200)
        capture.EndCapture()

        Dim form As MeldeNor.Capture.DataCaptureForm = Nothing
        Using WhenShown(Of MeldeNor.Capture.DataCaptureForm)(Sub(f) form = f)
            Click("CaptureDataToolStripMenuItem")
            Assert.True(WaitFor(Function() form IsNot Nothing, 10))
        End Using
        Dim list = Member(Of ListView)(form, "CaptureView")
        Assert.True(WaitFor(Function() list.Items.Count = 1, 10))
        Assert.Equal("run.dscap", list.Items.Cast(Of ListViewItem).Single().Text)
        list.Items(0).Selected = True
        Member(Of ToolStripMenuItem)(form, "replayToolStripMenuItem").PerformClick()
        form.Close()

        Dim replay = screen.Controls.OfType(Of SeldaVex.Controls.Capture.CaptureReplay).Single()
        Member(Of Button)(replay, "PausePlayButton").PerformClick()
        Assert.True(WaitFor(Function() TextsIn(screen).Any(Function(t) t.StartsWith("Counter: 77 (")), 10))
        ' At its last frame the replay hands the tags back to the engine.
        Assert.True(WaitFor(Function() TextsIn(screen).Any(Function(t) t.StartsWith("Counter: ") AndAlso Not t.StartsWith("Counter: 77 (")), 10))
        Member(Of Button)(replay, "CloseButton").PerformClick()
        Assert.Empty(screen.Controls.OfType(Of SeldaVex.Controls.Capture.CaptureReplay))
    End Sub

    <Fact>
    Public Sub CaptureWithoutFrames_OpensTheReplay_WithItsHours()
        ' A capture whose header was written but that holds no frame, lasting 1 h 2 min 3 s.
        Dim bytes As New MemoryStream()
        MeldeNor.Capture.CaptureHeader.WriteHeader(New BinaryWriter(bytes), 0, 3723000)
        Dim replay As New SeldaVex.Controls.Capture.CaptureReplay(bytes.ToArray())
        Assert.Equal("1:02:03", Member(Of Label)(replay, "MaxTimeLabel").Text)
    End Sub

    <Fact>
    Public Sub SnifferTestsSwitchedOn_LoadTheEnginesTests_AndTheirScreensStopAtWpf()
        Dim screen = MainScreen()
        ' The tests as the editor saves them to the engine.
        Dim saved As New MeldeNor.SnifferTests.Data.SnifferTestDiskRepo(Path.Combine(EngineData(), "SnifferTests.xml"))
        saved.Add(New MeldeNor.SnifferTests.SnifferTest With {.Id = 4, .Name = "Door"})
        saved.Save()
        Dim editor = Member(Of ToolStripMenuItem)(screen, "mnuSnifferTestEditor")
        Dim history = Member(Of ToolStripMenuItem)(screen, "SnifferHistoryToolStripMenuItem")
        Assert.True(WaitFor(Function() Not editor.Available AndAlso Not history.Available, 10), "The sniffer menus show while the switch is off.")
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Beltador Environment Items::TAG::SnifferTestEnabled=True")
        Assert.True(WaitFor(Function() editor.Available AndAlso history.Available, 10), "The sniffer menus stay hidden once the switch is on.")
        Dim repo = SeldaVex.DSEConnectionHandler.getInstance("localhost", Port).SnifferTestsRepo
        Assert.True(WaitFor(Function() repo.ContainsKey(4), 10), "The engine's sniffer tests were not loaded.")
        Assert.Equal("Door", repo(4).Name)

        ' The editor and the history are WPF windows, which Mono does not load: the history's handler stops there.
        Assert.Contains("PresentationFramework", Record.Exception(Sub() Click("SnifferHistoryToolStripMenuItem")).ToString())
    End Sub

End Class

''' <summary>The record screen, opened from the HMI's menu against the engine stand-in, in a process of its own.</summary>
Public Class RecordScreenTests

    <Fact>
    Public Sub RecordScreen_ReadsTheEnginesVideoFile_ThenRecordsOnTheEngine()
        MainScreen()
        Dim video = Path.Combine(SnifferCaptureTests.EngineData(), "Video.xml")
        File.WriteAllText(video, "<Triggers><Trigger><Tag>TAGGROUP::Demo::TAG::Mode</Tag><Val>3</Val></Trigger></Triggers>")
        Dim viewer As MeldeNor.Video.RecordingViewer = Nothing
        Using WhenShown(Of MeldeNor.Video.RecordingViewer)(Sub(f) viewer = f)
            Click("RecordScreenToolStripMenuItem")
            Assert.True(WaitFor(Function() viewer IsNot Nothing, 10))
        End Using
        Assert.Equal({"TAGGROUP::Demo::TAG::Mode", "3"}, Member(Of ListView)(viewer, "TriggerView").Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(i) i.Text))
        Member(Of Button)(viewer, "button1").PerformClick()
        Assert.True(EngineGot("STARTRECORDING -> 1 Recording Started"))
        ' The viewer shows the recording (red, with its notice) once the engine's answer is back.
        Assert.True(WaitFor(Function() Member(Of Label)(viewer, "label1").ForeColor = Color.Red, 10))
        Member(Of Button)(viewer, "button2").PerformClick()
        Assert.True(EngineGot("STOPRECORDING -> 1 Recording Stopped"))
        viewer.Close()
    End Sub

End Class
