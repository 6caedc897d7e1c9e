using AlveZa.Components.Tags;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace MeldeNor.Capture.Model
{
    /// <summary>
    /// Subscribes to the static Tag.ValueChanged event on construction and only unsubscribes in
    /// EndCapture, so every instance must be ended to stop collecting changes.
    /// </summary>
    public class CaptureStream
    {
        public CaptureStream(string outputPath)
        {
            // The check is case-sensitive, so ".DSCAP" is rejected.
            if (!outputPath.EndsWith(".dscap"))
                throw new ArgumentException("Output path must end with '.dscap'");

            OutputPath = outputPath;

            Tag.ValueChanged += OnTagChanged;
        }

        private string OutputPath { get; set; }
        public BinaryWriter Writer { get; set; } = null;
        private FileStream FileStream { get; set; } = null;
        private CaptureFrame CurrentFrame { get; set; } = new CaptureFrame();
        private int Interval { get; set; } = 500; // Default interval in milliseconds
        private uint FrameCount { get; set; } = 0;
        private CancellationTokenSource Token { get; set; }
        private Task CaptureTask { get; set; }
        private readonly object _frameLock = new object();


        /// <summary>
        /// Begins the capture process by initializing the capture frame with the tags from the provided tag list.
        /// </summary>
        /// <remarks>This method initializes the capture process by mapping the tags in the specified 
        /// <paramref name="tagList"/> to a collection of capture values and assigning them to the current capture
        /// frame. It opens the output file, writes a provisional header and starts a background task that writes
        /// the current frame at the configured interval until the capture process is explicitly stopped.</remarks>
        /// <param name="tagList">The <see cref="TagList"/> containing the tags to be captured. Cannot be null.</param>
        public void BeginCapture(TagList tagList)
        {
            var tags = tagList.TagGroups.Cast<TagGroup>()
                .SelectMany(group => group.Tags.Values.Cast<Tag>())
                .Select(tag => new CaptureValue(tag.FullName, tag.Value.ToString(), CurrentFrame));
            CurrentFrame.Values = new List<CaptureValue>(tags);
            Token = new CancellationTokenSource();
            // Create truncates any earlier file at this path, so no trailing bytes remain
            // after a shorter capture.
            FileStream = new FileStream(OutputPath, System.IO.FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite);
            Writer = new BinaryWriter(FileStream, Encoding.Default, true);
            // Both header fields are uint.MaxValue until EndCapture rewrites the header with the
            // real frame count and duration.
            CaptureHeader.WriteHeader(Writer, uint.MaxValue, uint.MaxValue);
            CaptureTask = Task.Run(async () => await CaptureDataAsync(Interval, Token.Token), Token.Token);
        }

        /// <summary>
        /// Ends the Capture process...
        /// </summary>
        public void EndCapture() 
        {
            try
            {
                // Unsubscribe, cancel the Task, and write the final capture header...
                AlveZa.Components.Tags.Tag.ValueChanged -= OnTagChanged;
                Token?.Cancel();
                try { CaptureTask?.Wait(); } catch (AggregateException) { }
                Token?.Dispose();
                // Duration is frame count times interval, e.g. 20 frames at 500 ms gives 10000.
                // The long multiply avoids int overflow before the cast to uint.
                if (Writer != null) CaptureHeader.WriteHeader(Writer, FrameCount, (uint)((long)FrameCount * Interval));
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error writing final header: " + ex.Message);
            }
            finally
            {
                // Dispose of the writer and file stream to release resources...
                Writer?.Dispose();
                FileStream?.Dispose();
                Writer = null;
                FileStream = null;
                Token = null;
            }
        }

        /// <summary>
        /// Captures the Data Async Waiting the specified interval.
        /// </summary>
        /// <param name="intervalMs">The interval ms.</param>
        /// <param name="cancellationToken">The cancellation token.</param>
        private async Task CaptureDataAsync(int intervalMs, CancellationToken cancellationToken)
        {
            try
            {
                while (!cancellationToken.IsCancellationRequested)
                {
                    // Writing clears the frame's values, so the next frame holds only tags changed
                    // after this point.
                    lock (_frameLock) CurrentFrame.WriteFrame(this);
                    // FrameNumber is set after the write, so the first frame is written as 0 and
                    // the second also as 0; later frames carry the count before increment.
                    CurrentFrame.FrameNumber = FrameCount++;
                    await Task.Delay(intervalMs, cancellationToken);
                }
            }
            catch (TaskCanceledException)
            {
                // Task was cancelled, exit the loop...
            } 
        }


        /// <summary>
        /// Called when [tag changed].
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void OnTagChanged(object sender, EventArgs e)
        {
            if (e is TagEventArgs tagEventArgs)
            {
                // Tags in these two groups are never recorded as changes, although the initial
                // snapshot still includes them.
                if (tagEventArgs.Tag.GroupName != "SeldaVex" && tagEventArgs.Tag.GroupName != "SpecialStreams")
                {
                    lock (_frameLock) CurrentFrame.Values.Add(new CaptureValue(tagEventArgs.Tag.FullName, tagEventArgs.Tag.Value.ToString(), CurrentFrame));
                }
            }
            else 
            {
                return;
            }
        }
    }
} 
