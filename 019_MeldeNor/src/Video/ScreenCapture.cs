using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace MeldeNor.Video
{
    /// <summary>
    /// Records one screen to an mp4 in the local videos folder: frames are copied from the screen and piped
    /// to ffmpeg. Recording ends at Stop or when the time given to Start runs out, which raises
    /// TimeOverrunEventHandler.
    /// </summary>
    public class ScreenCapture
    {
        public static string FfmpegPath { get; set; } = @"C:\rensanor\ffmpeg.exe";
        public static string VideoFolder { get; set; } = @"C:\rensanor\DSE 3.0\videos\";
        public const int FramesPerSecond = 5;

        public event EventHandler TimeOverrunEventHandler;

        private readonly Rectangle bounds;
        private Process ffmpeg;
        private Thread thread;
        private volatile bool stopping;
        private readonly ManualResetEvent finished = new ManualResetEvent(true);

        public ScreenCapture(Screen screen)
        {
            // Even sizes: the encoder needs them.
            bounds = new Rectangle(screen.Bounds.X, screen.Bounds.Y, screen.Bounds.Width & ~1, screen.Bounds.Height & ~1);
        }

        public string OutputFile { get; private set; }

        /// <summary>Starts recording for at most <paramref name="maxMinutes"/> minutes.</summary>
        public void Start(int maxMinutes)
        {
            if (!finished.WaitOne(0)) throw new InvalidOperationException("Already recording.");
            Directory.CreateDirectory(VideoFolder);
            OutputFile = Path.Combine(VideoFolder, DateTime.Now.ToString("yyyy-MM-dd HH.mm.ss") + ".mp4");
            ffmpeg = Process.Start(new ProcessStartInfo
            {
                FileName = FfmpegPath,
                Arguments = $"-y -f image2pipe -framerate {FramesPerSecond} -i - -c:v libx264 -pix_fmt yuv420p \"{OutputFile}\"",
                UseShellExecute = false,
                RedirectStandardInput = true,
                CreateNoWindow = true
            });
            stopping = false;
            finished.Reset();
            thread = new Thread(() => Record(TimeSpan.FromMinutes(maxMinutes))) { IsBackground = true, Name = "ScreenCapture" };
            thread.Start();
        }

        private void Record(TimeSpan maxTime)
        {
            var watch = Stopwatch.StartNew();
            bool overrun = false;
            try
            {
                using (var frame = new Bitmap(bounds.Width, bounds.Height))
                using (var g = Graphics.FromImage(frame))
                {
                    Stream input = ffmpeg.StandardInput.BaseStream;
                    long next = 0;
                    while (!stopping)
                    {
                        if (watch.Elapsed > maxTime) { overrun = true; break; }
                        g.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size);
                        frame.Save(input, ImageFormat.Png);
                        next += 1000 / FramesPerSecond;
                        int wait = (int)(next - watch.ElapsedMilliseconds);
                        if (wait > 0) Thread.Sleep(wait);
                    }
                }
            }
            catch (Exception)
            {
                // ffmpeg ended early: the recording stops here.
            }
            finally
            {
                try
                {
                    ffmpeg.StandardInput.Close();
                    ffmpeg.WaitForExit(30000);
                }
                catch (Exception) { }
                finished.Set();
            }
            if (overrun) TimeOverrunEventHandler?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Ends the recording and waits for the video to be written. A non-empty <paramref name="name"/>
        /// renames the video (".mp4" is added when missing).
        /// </summary>
        public void Stop(string name)
        {
            stopping = true;
            finished.WaitOne();
            if (string.IsNullOrEmpty(name) || OutputFile == null || !File.Exists(OutputFile)) return;
            if (!name.EndsWith(".mp4")) name += ".mp4";
            var file = new FileInfo(OutputFile);
            file.Rename(name);
            OutputFile = file.FullName;
        }
    }
}
