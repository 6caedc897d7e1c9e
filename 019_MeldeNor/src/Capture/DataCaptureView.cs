/*
 * Builds a dialog that lists a capture's contents. A top label shows the header's frame count and
 * length, and the list shows one row per value of each frame. The constructor reads the bytes
 * once, the header first and then frames until ReadFrame returns null, so the header must come
 * before the frames.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MeldeNor.Capture.Model;

namespace MeldeNor.Capture
{
    /// <summary>
    /// The details of one capture file: its header, then every value written, frame by frame.
    /// </summary>
    public class DataCaptureView : Form
    {
        private readonly ListView valuesView;
        private readonly Label headerLabel;

        public DataCaptureView(byte[] data)
        {
            Text = "Capture Details";
            Size = new Size(720, 520);
            StartPosition = FormStartPosition.CenterParent;

            headerLabel = new Label { Dock = DockStyle.Top, Height = 28, TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(6, 0, 0, 0) };
            valuesView = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, GridLines = true };
            valuesView.Columns.Add("Frame", 60);
            valuesView.Columns.Add("Time", 150);
            valuesView.Columns.Add("Tag", 320);
            valuesView.Columns.Add("Value", 160);
            // The filling list is added before the docked label; WinForms docks the last-added
            // control first, so the label takes the top and the list fills the rest.
            Controls.Add(valuesView);
            Controls.Add(headerLabel);

            using (var reader = new BinaryReader(new MemoryStream(data)))
            {
                HeaderData header = CaptureHeader.ReadHeader(reader);
                // ElapsedTime is taken as milliseconds; for example 3723000 shows as 1h 2m 3s.
                headerLabel.Text = $"Frames: {header.FrameCount}    Length: {TimeSpan.FromMilliseconds(header.ElapsedTime):h'h 'm'm 's's'}";

                // BeginUpdate holds off repainting until EndUpdate, so all rows are added in one
                // batch.
                valuesView.BeginUpdate();
                CaptureFrame frame;
                while ((frame = CaptureFrame.ReadFrame(reader)) != null)
                {
                    foreach (CaptureValue value in frame.Values)
                        valuesView.Items.Add(new ListViewItem(new[]
                            { frame.FrameNumber.ToString(), frame.Time.ToString("HH:mm:ss.fff"), value.Name, value.Value }));
                }
                valuesView.EndUpdate();
            }
        }
    }
}
