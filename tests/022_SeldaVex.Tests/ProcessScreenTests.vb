' Tests the running HMI's process screens, prompts and customizations against the engine that
' StartPathTests starts. Each test reaches the shared main screen through MainScreen() and changes
' engine data with Engine requests or DeliverFile. It then clicks menus or writes trigger tags,
' and checks the resulting forms, the HMI's tag values and the engine's log through EngineGot.
' Several tests that change shared files or tags put them back in a Finally block or from a prompt
' callback so later tests see the usual data. Waits go through WaitFor and Shown with their time
' limits.
Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The HMI's process screens, prompts and customizations, run from its menus and triggers against the
''' engine stand-in. The main screen and the engine connection are one per process: these tests use the
''' ones StartPathTests starts.
''' </summary>
Public Class ProcessScreenTests

    Private Shared Function MenuItem(name As String) As ToolStripMenuItem
        ' The menu item is looked up on the main screen by its member name, not by its display
        ' text.
        Return Member(Of ToolStripMenuItem)(MainScreen(), name)
    End Function

    Private Shared Function EngineTag(name As String) As String
        ' With ValueOnly the engine answers with XML whose first ObjectData element holds the
        ' tag's value.
        Dim answer = Engine($"Read?TagScope=Tag&ValueOnly=True&TagName=TAGGROUP::{name}")
        Return XDocument.Parse(answer).Descendants("ObjectData").First().Value
    End Function

    ''' <summary>Puts a file into the stand-in's data folder and has the HMI fetch it, as it does on a change.</summary>
    Friend Shared Sub DeliverFile(name As String, content As String)
        Dim data As String = SnifferCaptureTests.EngineData()
        File.WriteAllText(Path.Combine(data, name), content)
        ' Requesting the named file makes the HMI fetch the new content now, without waiting for a
        ' change to be noticed.
        SeldaVex.FileHandler.getInstance.RequestSpecificFile(name)
    End Sub

    ' The range 100-900 to 0-150, by operator op7, written with the form's Calibrate button.
    Private Shared Sub Calibrate(form As SeldaVex.frmRunAnalogCalibration)
        Member(Of TextBox)(form, "_RawMinTB").Text = "100"
        Member(Of TextBox)(form, "_RawMaxTB").Text = "900"
        Member(Of TextBox)(form, "_ScaledMinTB").Text = "0"
        Member(Of TextBox)(form, "_ScaledMaxTB").Text = "150"
        Member(Of TextBox)(form, "_CommentNameTB").Text = "op7"
        Member(Of Button)(form, "_btnCalibrate").PerformClick()
    End Sub

    ''' <summary>The sample's calibration, Pressure Transducer, opened from the Analog Calibrations menu once it is listed.</summary>
    Private Shared Function OpenCalibration() As SeldaVex.frmRunAnalogCalibration
        Dim item As ToolStripItem = Nothing
        Dim menu = MenuItem("AnalogCalibrationsToolStripMenuItem")
        MainScreen()
        ' The Pressure Transducer item appears only after the calibration file is processed. The
        ' lambda keeps the found item, so the click below uses it.
        Assert.True(WaitFor(Function()
                                item = menu.DropDownItems.Cast(Of ToolStripItem).FirstOrDefault(Function(i) i.Text = "Pressure Transducer")
                                Return item IsNot Nothing
                            End Function, 10))
        item.PerformClick()
        ' Shown waits up to 10 for the calibration form to appear and returns it.
        Return Shown(Of SeldaVex.frmRunAnalogCalibration)(10)
    End Function

    <Fact>
    Public Sub AnalogCalibration_ShowsTheLiveValues_AndWritesTheNewRange()
        Dim form = OpenCalibration()
        Try
            Assert.True(MenuItem("AnalogCalibrationsToolStripMenuItem").Available)
            ' The form must show the engine's current raw and scaled readings before any new range
            ' is written.
            Assert.True(WaitFor(Function() Member(Of Label)(form, "_RawValueLabel").Text = "512" AndAlso Member(Of Label)(form, "_ScaledValueLabel").Text = "50", 10))
            Calibrate(form)
            ' The engine log must show one key-pair write of five tags, beginning with the
            ' calibration number and the raw range.
            Assert.True(EngineGot("KEYPAIR&TAGGROUP::Analog::TAG::Number=3&TAGGROUP::Analog::TAG::RawMin=100&TAGGROUP::Analog::TAG::RawMax... -> 1 Wrote 5 Tag(s)."))
            ' Reading back from the engine confirms the new maxima, 900 raw and 150 scaled.
            Assert.Equal({"900", "150"}, {EngineTag("Analog::TAG::RawMax"), EngineTag("Analog::TAG::ScaledMax")})
            ' The record of the calibration is kept once the PLC has had its time (5 s).
            Assert.True(EngineGot("SetData?Table=AnalogCalibrationRecord&Insert=True&AnalogName_NEW=Inlet"))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnalogCalibration_ReportsTheExecuteWritesOwnAnswer()
        Dim menu = MenuItem("AnalogCalibrationsToolStripMenuItem")
        MainScreen()
        Dim data As String = SnifferCaptureTests.EngineData()
        Dim good As String = File.ReadAllText(Path.Combine(data, "AnalogCalibration.xml"))
        Dim local As String = Path.Combine(SeldaVex.FileHandler.getInstance.ACTIVE_FILE_PATH, "AnalogCalibration.xml")
        ' An execute tag the engine does not have: the range writes, the execute write is refused.
        DeliverFile("AnalogCalibration.xml", good.Replace("<ExecuteTag />", "<ExecuteTag>TAGGROUP::Analog::TAG::Go</ExecuteTag>"))
        Dim form As SeldaVex.frmRunAnalogCalibration = Nothing
        Try
            ' The wait ends only when the local copy holds the new tag and the menu has been
            ' rebuilt with its one calibration.
            Assert.True(WaitFor(Function() File.ReadAllText(local).Contains("TAG::Go") AndAlso menu.DropDownItems.Count = 1, 10))
            menu.DropDownItems(0).PerformClick()
            form = Shown(Of SeldaVex.frmRunAnalogCalibration)(10)
            Calibrate(form)
            ' The engine logs that it refused the write to the missing execute tag.
            Assert.True(EngineGot("Tag 'TAGGROUP::Analog::TAG::Go' not found."))
            Dim result = Member(Of Label)(form, "_ResultLabel")
            ' The form's result label must report Failed within 4 of the refusal.
            Assert.True(WaitFor(Function() result.Text.StartsWith("Failed"), 4), result.Text)
            ' The calibration record is still inserted even though the execute write failed.
            Assert.True(EngineGot("SetData?Table=AnalogCalibrationRecord&Insert=True&AnalogName_NEW=Inlet"))
        Finally
            form?.Close()
            ' The original file is delivered again, and the wait below holds the test until the
            ' local copy no longer names TAG::Go.
            DeliverFile("AnalogCalibration.xml", good)
            WaitFor(Function() Not File.ReadAllText(local).Contains("TAG::Go"), 10)
        End Try
    End Sub

    <Fact>
    Public Sub AnalogCalibration_ReportsARecordTheEngineCannotTake_AndStaysUsable()
        Dim form = OpenCalibration()
        Dim message As String = Nothing
        Try
            ' The engine is gone: the writes and then the record of the calibration find no one.
            Dim closed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            closed.Start()
            ' The form's non-public EnginePort field is pointed at the closed port, so its writes
            ' and record insert find no engine.
            form.GetType().GetField("EnginePort", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, CType(closed.LocalEndpoint, Net.IPEndPoint).Port)
            closed.Stop()
            Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m)
                                                                     message = String.Join(" ", TextsIn(m))
                                                                     m.DialogResult = DialogResult.OK
                                                                 End Sub)
                Calibrate(form)
                ' The form counts as usable again once the message has been shown and the
                ' Calibrate button is enabled again.
                Assert.True(WaitFor(Function() message IsNot Nothing AndAlso Member(Of Button)(form, "_btnCalibrate").Enabled, 15))
            End Using
            Assert.Contains("Failed to Write Data", message)
        Finally
            form.Close()
        End Try
    End Sub

    Private Shared Function Customizations(ParamArray switches As String()) As String
        ' Each switch is "Name|CustomData". For example, "Galveza_LeakTest|11" gives the name
        ' Galveza_LeakTest and custom data 11. A switch with no "|", such as "OptionCodes", uses
        ' the whole string for both.
        Return "<Beltador_Customization>" & String.Concat(switches.Select(Function(s) $"<Customization><Name>{s.Split("|"c)(0)}</Name><Enabled>true</Enabled><Location>0</Location><Type>0</Type><Description /><CustomData>{s.Split("|"c).Last()}</CustomData><License>_</License></Customization>")) & "</Beltador_Customization>"
    End Function

    Private Shared Function TopMenu(text As String) As ToolStripMenuItem
        Dim item As ToolStripMenuItem = Nothing
        ' The HMI adds the customization items from its file refresh thread: a pass that meets a change is tried again.
        WaitFor(Function()
                    Try
                        ' InvalidOperationException comes from the menu's items changing while
                        ' they are enumerated; the pass is then retried.
                        item = MainScreen().Controls.OfType(Of MenuStrip).First().Items.OfType(Of ToolStripMenuItem).LastOrDefault(Function(i) i.Text = text)
                    Catch ex As InvalidOperationException
                    End Try
                    Return item IsNot Nothing
                End Function, 10)
        Return item
    End Function

    <Fact>
    Public Sub CustomizationMenus_SwitchOptionCodeBypass_TankFixture_PilotMode_AndRunTheBottleUtility()
        MainScreen()
        Dim marker As String = Path.Combine(Path.GetTempPath(), "SeldaVexTests_" & Guid.NewGuid().ToString("N"))
        Dim utility As String = marker & ".sh"
        ' The script only touches the marker file, so the marker existing proves the utility was
        ' run; chmod makes the script executable.
        File.WriteAllText(utility, "#!/bin/sh" & vbLf & $"touch {marker}" & vbLf)
        Process.Start("chmod", $"+x {utility}").WaitForExit()
        DeliverFile("Customizations.xml", Customizations("OptionCodes", "GalneLia", "QUANOTO - DLL Interface", "BrineNex_RunBottleUtility_MenuItem|" & utility))

        ' The three states are taken before the clicks, and the wait passes only when every one of
        ' them differs from its starting value.
        Dim before = {SeldaVex.OptionCodeHandler.getInstance().GetByPassCurrentStatus(), SeldaVex.SolleRixHandler.getInstance().IsTankFixture(), SeldaVex.QUANOTOSpecialtySystems.getInstance().GetPilotMode()}
        TopMenu("Manual Option Code Entry").PerformClick()
        TopMenu("Northwind Fixture Creator").PerformClick()
        TopMenu("QUANOTO").DropDownItems(0).PerformClick()
        Assert.True(WaitFor(Function() SeldaVex.OptionCodeHandler.getInstance().GetByPassCurrentStatus() <> before(0) AndAlso
                                      SeldaVex.SolleRixHandler.getInstance().IsTankFixture() <> before(1) AndAlso
                                      SeldaVex.QUANOTOSpecialtySystems.getInstance().GetPilotMode() <> before(2), 15))

        TopMenu("Run Bottle Shot Utility").PerformClick()
        Assert.True(WaitFor(Function() File.Exists(marker), 15))
    End Sub

    <Fact>
    Public Sub CoilScanCustomization_OpensTheCoilScanWhenTheLeakStepIsReached()
        MainScreen()
        DeliverFile("Customizations.xml", Customizations("Galveza_LeakTest|11"))
        ' Writing 11 to the leak stream step matches the customization's data of 11, which opens
        ' the coil scan form.
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::LeakStreams::TAG::DSLeakTest1.STREAM[1]=11")
        Dim form = Shown(Of SeldaVex.Customizations.CoilScanForm)(10)
        Assert.NotNull(form)
        ' The coil scan form must carry the engine's port.
        Assert.Equal(Port.ToString(), form.Port)
        form.Close()
    End Sub

    <Fact>
    Public Sub CoilScanDetails_KeepEachDefectOnItsOwnLine_WhenDoneIsScanned()
        Using form As New SeldaVex.Customizations.CoilScanForm()
            Dim details = Member(Of TextBox)(form, "txtDetails1")
            details.Text = "DENT" & vbCrLf & "SCRATCH" & vbCrLf & "BURR" & vbCrLf & "CRACK" & vbCrLf & "DONE"
            ' Raising Enter with DONE as the last line removes DONE and leaves the four defects,
            ' each on its own line.
            Raise(details, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            ' The lines are sent joined at their CR LF breaks.
            Assert.Equal({"DENT", "SCRATCH", "BURR", "CRACK"}, details.Text.Split({vbCrLf}, StringSplitOptions.None).Select(Function(l) l.Trim()))
        End Using
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth first, each control followed by all of its descendants,
        ' so buttons inside nested panels are found.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub RequestHmiFiles_AsksForHostAndPort_ThenFetchesTheFiles()
        MainScreen()
        Dim asked As String = Nothing
        Using WhenShown(Of SeldaVex.RequestHostAndPortForm)(Sub(f)
                                                                ' The host and port that the form offers are
                                                                ' recorded before it is accepted.
                                                                asked = f.Host & ":" & f.Port
                                                                f.DialogResult = DialogResult.OK
                                                            End Sub)
            ' Only the log written after this point is searched, so an earlier fetch of the file
            ' cannot satisfy the check.
            Dim since As Integer = EngineLog.ToString().Length
            MenuItem("RequestHMIFilesToolStripMenuItem").PerformClick()
            Assert.Equal("localhost:" & Port, asked)
            Assert.True(WaitFor(Function() EngineLog.ToString().Substring(since).Contains("ScannerConfig.xml -> 1"), 10))
        End Using
    End Sub

    <Fact>
    Public Sub UnreadableFile_PromptsToPullTheEngineVersionAgain()
        Dim menu = MenuItem("AnalogCalibrationsToolStripMenuItem")
        MainScreen()
        Dim data As String = SnifferCaptureTests.EngineData()
        Dim good As String = File.ReadAllText(Path.Combine(data, "AnalogCalibration.xml"))
        Dim message As String = Nothing
        Using WhenShown(Of SeldaVex.PromptForm)(Sub(p)
                                                    message = String.Join(" ", TextsIn(p))
                                                    ' The readable file is put back before Yes is
                                                    ' clicked, so pulling the file again gets good
                                                    ' content.
                                                    File.WriteAllText(Path.Combine(data, "AnalogCalibration.xml"), good)
                                                    AllControls(p).OfType(Of Button).First(Function(b) b.Text = "Yes").PerformClick()
                                                End Sub)
            ' The mismatched closing tag makes the delivered XML unreadable, which brings up the
            ' prompt.
            DeliverFile("AnalogCalibration.xml", good.Replace("</Calibration_ID>", "</Calibration>"))
            Assert.True(WaitFor(Function() message IsNot Nothing AndAlso menu.DropDownItems.Count = 1, 10))
        End Using
        Assert.Contains("Failed to Process File 'AnalogCalibration.xml'", message)
        ' After the pull the menu is built from the good file again.
        Assert.Equal("Pressure Transducer", menu.DropDownItems(0).Text)
    End Sub

    <Fact>
    Public Sub UnreadableScreenFile_LeavesTheDisplayShown()
        Dim main = MainScreen()
        Dim display = Member(Of Control)(main, "doMainScreen")
        Dim shownAt As Point = display.Location
        ' A file with no screen data makes the screen switch fail, and the prompt is answered No.
        File.WriteAllText(Path.Combine(SeldaVex.FileHandler.getInstance.ACTIVE_FILE_PATH, "BROKEN.xml"), "not a screen")
        Using WhenShown(Of SeldaVex.PromptForm)(Sub(p) AllControls(p).OfType(Of Button).First(Function(b) b.Text = "No").PerformClick())
            main.CurrentScreen = "BROKEN.xml"
        End Using
        ' The display must stay where it was when the screen could not be loaded.
        Assert.Equal(shownAt, display.Location)
    End Sub

    <Fact>
    Public Sub OperatorIdCheck_ByTheEnginesRegex()
        MainScreen()
        ' Validation is switched on in the engine and switched off again in Finally for the other
        ' tests.
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Beltador Environment Items::TAG::EnableOPIDValidation=True")
        Try
            ' The HMI must have received the new tag value before the check is meaningful.
            Assert.True(WaitFor(Function() CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::EnableOPIDValidation")) = "True", 10))
            ' With validation on, the engine's pattern accepts 12345 and rejects 12a45.
            Assert.True(SeldaVex.BeltadorOperatorBox.CheckValidation("12345"))
            Assert.False(SeldaVex.BeltadorOperatorBox.CheckValidation("12a45"))
        Finally
            wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Beltador Environment Items::TAG::EnableOPIDValidation=False")
        End Try
    End Sub

    <Fact>
    Public Sub FluidCalibration_ShowsEachToolWithItsLatestKFactor()
        MainScreen()
        Dim menu = MenuItem("mnuFluidCalibration")
        ' The menu item becomes available only after the fluid calibration data has been loaded.
        Assert.True(WaitFor(Function() menu.Available, 10))
        Dim texts As String() = Nothing
        Using WhenShown(Of MeldeNor.HMI.Calibration.FluidCalibration)(Sub(f)
                                                                           texts = TextsIn(f).ToArray()
                                                                           f.Close()
                                                                       End Sub)
            menu.PerformClick()
        End Using
        Assert.Contains("Oil Fill Tool", texts)
        Assert.Contains("Coolant Fill Tool", texts)
        ' Some text on the form must show the K factor 1.02.
        Assert.Contains(texts, Function(t) t.Contains("1.02"))
        ' A tool that has no records shows this text in place of a K factor.
        Assert.Contains("No Calibration Records Yet!", texts)
    End Sub

End Class
