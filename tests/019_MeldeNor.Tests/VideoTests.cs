/*
 * Drives RecordingViewer forms on the test thread against an in-process engine: button1 starts
 * remote recording and button2 stops it, and the tests confirm this through toast notifications,
 * the colour of label1 and the engine's console output. ViewerOf builds a viewer with a one-table
 * trigger DataSet, and RecordingOn also shows it and starts recording. The forms, timers and
 * toasts only advance while Support.PumpUntil pumps messages, so each step waits on a visible
 * result before the next one runs.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MeldeNor.Toasts;
using MeldeNor.Video;
using Xunit;

/// <summary>The recording viewer of an engine: remote recording and the trigger list it keeps in Video.xml.</summary>
public class VideoTests
{
    // A viewer of the engine, shown, with its recording started and the recording toast up.
    private static RecordingViewer RecordingOn(EngineRun engine)
    {
        var viewer = ViewerOf(engine.Address);
        viewer.Show();

        Support.Field<Button>(viewer, "button1").PerformClick();
        // PerformClick only starts work that the form carries out on this thread. The wait ends
        // once a toast with this message is open, or after 20 s, so a start that never happens
        // shows up in the caller's assertions rather than here.
        Support.PumpUntil(() => Application.OpenForms.OfType<ToastNotification>().Any(t => t.Message == "Recording Screen"));
        return viewer;
    }

    // A viewer of the engine at address, not yet shown, with an empty trigger list.
    private static RecordingViewer ViewerOf(string address)
    {
        // The table name Trigger and the Tag column are the names the closing test reads back from
        // Video.xml; Tag and Val are the only columns.
        var triggers = new DataSet("Triggers");
        triggers.Tables.Add("Trigger").Columns.AddRange(new[] { new DataColumn("Tag"), new DataColumn("Val") });
        return new RecordingViewer(address + "/%%SPECIAL::CONFIGURATIONDATAPATH%%", triggers) { Address = address };
    }

    [Fact]
    public void RemoteRecording_OnAnEngineThatCannotBeReached_ShowsWhyAndDoesNotStart()
    {
        // Nothing is expected to listen on loopback port 1, so the start request cannot reach an
        // engine.
        var viewer = ViewerOf("HTTP://127.0.0.1:1");
        viewer.Show();
        BeltadorMessaging.MessageDisplay shown = null;
        // The timer closes the message box as soon as it becomes visible, so the click never
        // blocks the test. Disposing the timer at the end of the using stops it even if no box
        // appeared.
        using (Support.WhenShown<BeltadorMessaging.MessageDisplay>(f => { shown = f; f.Close(); }))
        {
            Support.Field<Button>(viewer, "button1").PerformClick();
            Support.PumpUntil(() => shown != null, 5000);
        }
        Assert.Equal("Could not start Recording.", shown?.Text);
        // A red label1 marks a running recording, as the next test asserts, so here it must stay
        // some other colour.
        Assert.NotEqual(System.Drawing.Color.Red, Support.Field<Label>(viewer, "label1").ForeColor);
        viewer.Dispose();
    }

    [Fact]
    public void RemoteRecording_StartsAndStopsOnTheEngine_AndClosingSavesTheTriggers()
    {
        using (var engine = new EngineRun())
        {
            var viewer = RecordingOn(engine);
            // Red label1 is the viewer's own sign that the engine accepted the start.
            Assert.Equal(System.Drawing.Color.Red, Support.Field<Label>(viewer, "label1").ForeColor);
            Support.Field<Button>(viewer, "button2").PerformClick();
            Support.PumpUntil(() => Application.OpenForms.OfType<ToastNotification>().Any(t => t.Message == "Recording Stopped"));

            Support.Field<ToolStripMenuItem>(viewer, "addToolStripMenuItem").PerformClick();
            var list = Support.Field<ListView>(viewer, "TriggerView");
            list.Items[0].Selected = true;
            Support.Field<TextBox>(viewer, "textBox1").Text = "TAGGROUP::Demo::TAG::Record";
            // Closing the viewer, with a trigger added, selected and given a tag name, is what
            // writes Video.xml into the engine's data folder. The wait below gives that write time
            // to finish before the file is read.
            viewer.Close();

            Support.PumpUntil(() => File.Exists(engine.Data + "Video.xml"));
            var saved = new DataSet();
            saved.ReadXml(engine.Data + "Video.xml");
            Assert.Equal("TAGGROUP::Demo::TAG::Record", saved.Tables["Trigger"].Rows[0]["Tag"]);
        }
    }

    [Fact]
    public void RemoteRecording_StopsOnTheEngine_AfterTheRecordingToastWasClosed()
    {
        var log = new StringWriter();
        var console = Console.Out;
        // The output is captured through a synchronized writer because it may be written from
        // threads other than this one. The original writer is restored in finally even when a step
        // throws.
        Console.SetOut(TextWriter.Synchronized(log));
        try
        {
            using (var engine = new EngineRun())
            {
                var viewer = RecordingOn(engine);
                // The recording toast is removed first to show that stopping does not depend on
                // that toast still being open. STOPRECORDING in the captured output shows that the
                // stop request reached the engine.
                ToastManager.RemoveToast(Application.OpenForms.OfType<ToastNotification>().First(t => t.Message == "Recording Screen"));
                Support.Field<Button>(viewer, "button2").PerformClick();
                Support.PumpUntil(() => log.ToString().Contains("STOPRECORDING"), 5000);
                viewer.Dispose();
            }
        }
        finally { Console.SetOut(console); }
        Assert.Contains("STOPRECORDING", log.ToString());
    }
}
