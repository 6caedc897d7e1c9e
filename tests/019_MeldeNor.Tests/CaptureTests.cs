/*
 * WriteCapture records a tag list for about 1.4 seconds and changes one tag halfway through. The
 * tests read the file back with CaptureHeader and CaptureFrame. They check that the first frame
 * holds every tag and later frames hold only changed values, and that writing over a longer file
 * leaves no bytes behind the last frame. The last test checks that DataCaptureForm lists the
 * captures in an engine's captures folder, toggles capturing with a notification, replays a
 * capture's bytes and deletes it.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using AlveZa.Components.Tags;
using MeldeNor.Capture;
using MeldeNor.Capture.Model;
using MeldeNor.Toasts;
using Xunit;

/// <summary>Capture files written and read back, and the capture list kept through the engine.</summary>
public class CaptureTests
{
    /// <summary>
    /// The two 700 ms sleeps put the change after the first frame and leave time for it to be
    /// captured before EndCapture.
    /// </summary>
    static void WriteCapture(string file, TagList tags)
    {
        var capture = new CaptureStream(file);
        capture.BeginCapture(tags);
        Thread.Sleep(700);
        tags.Tag("TAGGROUP::Demo::TAG::Pressure").Value = 2.5;
        Thread.Sleep(700);
        capture.EndCapture();
    }

    [Fact]
    public void ACapture_HoldsEveryTagFirst_ThenOnlyTheChangedOnes()
    {
        string file = Support.NewFolder() + "run.dscap";
        WriteCapture(file, Support.Tags("Demo", ("Pressure", 1.0), ("Flow", 3.0)));

        using (var reader = new BinaryReader(File.OpenRead(file)))
        {
            HeaderData header = CaptureHeader.ReadHeader(reader);
            // Exactly FrameCount frames are read, one after another, right after the header.
            var frames = Enumerable.Range(0, (int)header.FrameCount).Select(_ => CaptureFrame.ReadFrame(reader)).ToList();
            // Each frame accounts for 500 of ElapsedTime, so three frames give 1500.
            Assert.Equal(header.FrameCount * 500, header.ElapsedTime);
            Assert.Equal(new[] { "TAGGROUP::Demo::TAG::Pressure", "TAGGROUP::Demo::TAG::Flow" }, frames[0].Values.Select(v => v.Name));
            // Single over all frames after the first proves that only the one changed value was
            // recorded.
            CaptureValue changed = frames.Skip(1).SelectMany(f => f.Values).Single();
            // Values come back as strings, so 2.5 reads as "2.5".
            Assert.Equal(("TAGGROUP::Demo::TAG::Pressure", "2.5"), (changed.Name, changed.Value));
        }
        using (var view = new DataCaptureView(File.ReadAllBytes(file)))
            Assert.Equal(3, Support.Field<ListView>(view, "valuesView").Items.Count);
    }

    [Fact]
    public void ACapture_OverALongerEarlierFile_LeavesNoTrailingBytes()
    {
        string file = Support.NewFolder() + "run.dscap";
        // Pre-filling the file with 100000 zero bytes makes it longer than any capture written
        // here.
        File.WriteAllBytes(file, new byte[100000]);
        WriteCapture(file, Support.Tags("Demo", ("Pressure", 1.0)));

        using (var reader = new BinaryReader(File.OpenRead(file)))
        {
            HeaderData header = CaptureHeader.ReadHeader(reader);
            for (uint i = 0; i < header.FrameCount; i++)
                Assert.NotNull(CaptureFrame.ReadFrame(reader));
            // Ending exactly at the stream's length after the last frame shows that the old bytes
            // were cut off.
            Assert.Equal(reader.BaseStream.Length, reader.BaseStream.Position);
        }
    }

    [Fact]
    public void CaptureForm_ListsTheEngineCaptures_TogglesCapturing_AndDeletesThem()
    {
        using (var engine = new EngineRun())
        using (var form = new DataCaptureForm { Address = engine.Address })
        {
            // The form lists the .dscap files found in this captures folder of the engine's data.
            Directory.CreateDirectory(engine.Data + "captures");
            WriteCapture(engine.Data + "captures/run.dscap", Support.Tags("Demo", ("Pressure", 1.0)));
            byte[] replayed = null;
            // The callback receives the bytes of whichever capture is replayed.
            form.LoadDesigner(bytes => replayed = bytes);
            form.Show();
            var list = Support.Field<ListView>(form, "CaptureView");
            Assert.Equal("run.dscap", list.Items.Cast<ListViewItem>().Single().Text);

            var toggle = Support.Field<Button>(form, "CaptureToggleButton");
            toggle.PerformClick();
            Assert.Equal("Stop Capturing", toggle.Text);
            // While capturing, the form keeps a visible notification.
            Assert.True(form.CachedNotification.Visible);
            toggle.PerformClick();
            Assert.Equal("Start Capturing", toggle.Text);
            // Stopping disposes that notification.
            Assert.True(form.CachedNotification.IsDisposed);

            // The replay and delete menu items act on the selected item, so it must be selected
            // first.
            list.Items[0].Selected = true;
            Support.Field<ToolStripMenuItem>(form, "replayToolStripMenuItem").PerformClick();
            Assert.Equal(File.ReadAllBytes(engine.Data + "captures/run.dscap"), replayed);
            Support.Field<ToolStripMenuItem>(form, "deleteToolStripMenuItem").PerformClick();
            Assert.Empty(list.Items);
            Assert.False(File.Exists(engine.Data + "captures/run.dscap"));
        }
    }
}
