' Drives the flowmeter statistics window against the in-process Engine that EngineFixture starts,
' which every test of the class shares through IClassFixture. The test builds a one-row SYSTEM
' table that points at the engine's port and wraps it as an online station. It then opens
' FlowmeterStats on it and pumps messages until the window's timer has filled the list and the
' total. After that it breaks one meter's tag prefix to force a failing tick, unchecks a meter,
' and resets the checked meters. Tag reads the resulting reset tags back from the engine.
Imports BelvaZa
Imports DorsaTia
Imports Xunit

''' <summary>Flowmeter statistics of a station on the engine stand-in (flowmeter.xml, modbus.xml and the meters' tags in Data).</summary>
Public Class FlowmeterTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    ''' <summary>
    ''' Reads one tag from the engine by its full name; sMessage receives any error text, which is
    ''' ignored here.
    ''' </summary>
    Private Function Tag(sName As String) As String
        Dim sMessage As String = ""
        Return AlveZa.Global.Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", engine.Port.ToString, sName, sMessage)
    End Function

    <Fact>
    Public Sub Stats_ListEveryMeterWithItsInventory_TotalTheChecked_AndResetTheChecked()
        Dim dt As New DataTable("SYSTEM")
        ' The column order must match the value order of the Rows.Add call below.
        For Each c As String In {"Display", "SIQSerial", "HostName", "IP", "ListenPort", "SystemType", "GUID", "Line"}
            dt.Columns.Add(c)
        Next
        dt.Rows.Add("Filler", "S1", "127.0.0.1", "127.0.0.1", engine.Port.ToString, "Engine", Guid.NewGuid.ToString, "Line 1")
        ' Online, as the dashboard's status poll leaves a station that answers (a test has no entry assembly for the poll to report).
        Dim station As New DataservSystem(dt.Rows(0), False)
        ' Sets the private bOnline field by reflection, because without it the window would treat
        ' the station as offline.
        GetType(DataservSystem).GetField("bOnline", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(station, True)
        Dim stations As New NotifiableCollection(Of DataservSystem)
        stations.Add(station)

        Using frm As New FlowmeterStats(stations)
            frm.Show()
            Dim lv As ListView = Find(Of ListView)(frm, "ListView1")
            Dim total As Label = Find(Of Label)(frm, "TotalLabel")
            ' Polls for at most 100 x 100 ms, about 10 s, until the first tick replaces the
            ' initial "Total: 0".
            For i As Integer = 1 To 100
                If total.Text <> "Total: 0" Then Exit For
                Pump(100)
            Next
            ' Each row is the station's display name, the meter and its inventory; all three start
            ' checked, so the total is 12.5 + 7.25 + 3 = 22.75.
            Assert.Equal({"Filler|Fill Line A|12.5", "Filler|Fill Line B|7.25", "Filler|Rinse Meter|3"},
                         lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray())
            Assert.Equal("Total: 22.75", total.Text)

            ' A tick that fails (a meter's tag is missing) shows its error, and the next ticks update again.
            Dim meter As DataRow = Find(Of DataSet)(lv.Items(0).Tag, "SystemData").Tables("FLOWMETER").Rows(0)
            ' Meter tags named with the FMX_ prefix do not exist on the engine, so the next tick
            ' fails and shows a message.
            meter("TagPrefix") = "FMX_"
            Dim iErrors As Integer = 0
            ' A Windows Forms timer ticks on this thread while Pump runs DoEvents, so it can
            ' dismiss the modal error message. It also restores FMA_ at that moment, which lets
            ' later ticks succeed, so exactly one error is expected.
            Using answer As New Timer With {.Interval = 100}
                AddHandler answer.Tick, Sub()
                                            For Each dlg In Application.OpenForms.OfType(Of BeltadorMessaging.MessageDisplay).Where(Function(f) f.Visible).ToList()
                                                iErrors += 1
                                                meter("TagPrefix") = "FMA_"
                                                dlg.DialogResult = DialogResult.OK
                                            Next
                                        End Sub
                answer.Start()
                Pump(4000)
            End Using
            Assert.Equal(1, iErrors)
            ' Unchecking Fill Line B removes 7.25 from the total, leaving 12.5 + 3 = 15.5 once the
            ' next tick runs.
            lv.Items(1).Checked = False
            For i As Integer = 1 To 50
                If total.Text <> "Total: 22.75" Then Exit For
                Pump(100)
            Next
            Assert.Equal("Total: 15.5", total.Text)
            ' Calls the reset menu handler directly; it acts on the checked meters, Fill Line A
            ' and Rinse Meter.
            Invoke(frm, "ResetSelectedToolStripMenuItem_Click", frm, EventArgs.Empty)
            ' Stops the form's System.Timers.Timer before the form is disposed, so no further tick
            ' runs.
            Find(Of Timers.Timer)(frm, "tmr").Stop()
        End Using
        ' Only the checked meters' reset tags read True; the unchecked Fill Line B reads False.
        Assert.Equal({"True", "False", "True"}, {Tag("TAGGROUP::Fill Line A::TAG::FMA_Reset Inventories"), Tag("TAGGROUP::Fill Line B::TAG::FMB_Reset Inventories"), Tag("TAGGROUP::Rinse Meter::TAG::RM_Reset Inventories")})
    End Sub
End Class
