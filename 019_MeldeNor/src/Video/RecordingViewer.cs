/*
 * Shows a window that starts and stops screen recordings, lists the recorded videos as thumbnails
 * and edits a table of tag/value triggers. When Address begins with "HTTP" (for the video list,
 * when DataPath does), actions become URL commands to a remote service whose XML replies are read
 * against DSEResponseSchema, and remote videos are downloaded into a local cache folder; otherwise
 * recording goes through ScreenCapture and videos come from a fixed local folder. StartButton
 * starts a Stopwatch and timer, and HaltRecording later checks whether that Stopwatch is running
 * to decide whether anything must be stopped. VideoDesigner_Load rebuilds the video list on load
 * and after stop, delete and rename. Trigger items carry their DataRow, so edits change the shared
 * DataSet directly, and closing the form stops recording and saves that DataSet before the window
 * closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows.Forms;

using AlveZa;

using BeltadorMessaging;

using Microsoft.VisualBasic;

using ExtensionMethods = AlveZa.Extensions;

namespace MeldeNor.Video
{
    public class RecordingViewer : Form
    {
        /// <summary>
        /// Schema loaded into each reply DataSet before ReadXml, so replies parse into a Response
        /// table with typed columns such as ResponseStatus (int) and ObjectData (string, base64
        /// payload for most commands here).
        /// </summary>
        private const string DSEResponseSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        /// <summary>
        /// Used only in local mode; created anew on each local start.
        /// </summary>
        private ScreenCapture screenCapture;
        /// <summary>
        /// Its IsRunning state serves as the "a recording is active" flag that HaltRecording reads
        /// before stopping anything.
        /// </summary>
        private Stopwatch watch;
        private DataSet dataSet;
        /// <summary>
        /// Joined to "Video.xml" by plain concatenation in SaveXML, so it needs a trailing
        /// separator.
        /// </summary>
        private string DataPath;
        /// <summary>
        /// Kept so HaltRecording can turn the same toast into a "Recording Stopped" notice.
        /// </summary>
        private MeldeNor.Toasts.ToastNotification recordingToast;
        /// <summary>
        /// CloseRan and ClosePending let the FormClosing handler run its stop-and-save work only on
        /// the first close request.
        /// </summary>
        private bool CloseRan;
        private bool ClosePending;

        private IContainer components;
        private Button button1;
        private GroupBox groupBox1;
        private Label label1;
        private Button button2;
        private Timer timer1;
        private ListView listView1;
        private GroupBox groupBox2;
        private ListView TriggerView;
        private GroupBox groupBox3;
        private Label stats;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem deleteVideoToolStripMenuItem;
        private ContextMenuStrip contextMenuStrip2;
        private ToolStripMenuItem addToolStripMenuItem;
        private ToolStripMenuItem removeToolStripMenuItem;
        private TextBox textBox2;
        private TextBox textBox1;
        private ToolStripMenuItem renameVideoToolStripMenuItem;
        private ToolStripMenuItem openFolderToolStripMenuItem;

        /// <summary>
        /// "LOCAL" by default; any value starting with "HTTP" switches to remote mode and is used
        /// as the base URL for every command.
        /// </summary>
        public string Address { get; set; } = "LOCAL";
        public RecordingViewer(string dataPath, DataSet set)
        {
            this.DataPath = dataPath;
            this.dataSet = set;
            InitializeComponent();

            // Each trigger row becomes a two-column item whose Tag is the row itself, which the
            // edit, add and remove handlers rely on.
            for (int i = 0; i < dataSet.Tables["Trigger"].Rows.Count; i++)
            {
                DataRow dr = dataSet.Tables["Trigger"].Rows[i];
                string tag = dr["Tag"] as string;
                string val = dr["Val"] as string;

                ListViewItem itm = new ListViewItem(new string[]{tag,val}) { Tag = dr};
                TriggerView.Items.Add(itm);
            }
        }

        /// <summary>
        /// Runs the external ffmpeg executable, hidden, to grab one frame as a 256x192 MJPEG image,
        /// matching the ImageList size used in the list. It waits at most 5000 ms and then tries to
        /// load whatever file exists; null comes back if loading fails.
        /// </summary>
        public static Bitmap GetThumbnail(string video, string thumbnail)
        {
            string arguments = @"-i " + "\"" + video + "\"" +
                " -vcodec mjpeg -vframes 1 -an -f rawvideo -s 256x192 " + "\"" + thumbnail + "\"";
            ProcessStartInfo proc = new ProcessStartInfo()
            {
                WindowStyle = ProcessWindowStyle.Hidden,
                FileName = @"C:\rensanor\ffmpeg.exe",
                Arguments = arguments,
                CreateNoWindow = true,
                UseShellExecute = false
            };

            Process p = new Process() { StartInfo = proc };
            p.Start();
            p.WaitForExit(5000);

            return LoadImage(thumbnail);
        }

        /// <summary>
        /// Any load error, including a thumbnail ffmpeg did not finish writing, yields null so
        /// callers can skip the video.
        /// </summary>
        private static Bitmap LoadImage(string path)
        {
            try
            {
                return (Bitmap)Bitmap.FromFile(path);
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Remote mode asks the service to start and shows a message if it did not; local mode
        /// starts a ScreenCapture. Only when either path succeeds does the code below start the
        /// clock, turn the label red and show the recording toast.
        /// </summary>
        private async void StartButton(object sender, EventArgs e)
        {
            if (this.Address.StartsWith("HTTP"))
            {
                bool startedRecording = false;
                string failure = null;
                // A reply with ResponseStatus 0 counts as a refusal, and its ObjectData text
                // becomes the failure message; exceptions thrown inside the task surface at the
                // await and replace that message.
                Task t = new Task(
                    () =>
                    {
                        string sRetrievalCommand = Address + "/STARTRECORDING";
                        DataSet dsGetStarted = new DataSet();
                        dsGetStarted.ReadXmlSchema(new StringReader(DSEResponseSchema));
                        dsGetStarted.ReadXml(sRetrievalCommand);

                        if (dsGetStarted == null || ((int)dsGetStarted.Tables["Response"].Rows[0]["ResponseStatus"] == 0))
                        {
                            failure = (string)dsGetStarted.Tables["Response"].Rows[0]["ObjectData"];
                            return;
                        }

                        startedRecording = true;
                    });

                t.Start();
                try
                {
                    await t;
                }
                catch (Exception ex)
                {
                    failure = ex.Message;
                }

                // Returning here leaves the timer and Stopwatch untouched, so a later
                // HaltRecording sees no active recording.
                if (!startedRecording)
                {
                    new MessageDisplay("Could not start Recording.", 
                        failure,
                        Theme.Themes.Error,
                        ButtonType.Okay);

                    return;
                }
            }
            else
            {
                // Screen.FromControl picks the monitor that currently shows this form.
                screenCapture = new Video.ScreenCapture(Screen.FromControl(this));

                screenCapture.TimeOverrunEventHandler += (s, a) =>
                {
                    // Work is marshalled to the UI thread with Invoke; if the handle is gone
                    // nothing happens.
                    this.Invoke(new MethodInvoker(() =>
                    {
                        if (!IsHandleCreated)
                        {
                            return;
                        }

                        HaltRecording();
                        MeldeNor.Toasts.ToastManager.AddToast(new MeldeNor.Toasts.ToastNotification(this, "Max recoring time reached") { IconType = Toasts.NotificationType.Warning });
                    }));
                };

                try
                {
                    screenCapture.Start(10);
                }
                catch (Exception ex)
                {
                    new MessageDisplay("Could not start recording.", ex.Message, Theme.Themes.Error);
                    return;
                }
            }

            timer1.Start();
            watch = new Stopwatch();
            watch.Start();
            label1.ForeColor = Color.Red;

            recordingToast = new MeldeNor.Toasts.ToastNotification(this, "Recording Screen") { IconType = MeldeNor.Toasts.NotificationType.Video };
            MeldeNor.Toasts.ToastManager.AddToast(recordingToast);
        }

        /// <summary>
        /// Local reloads happen here because the local branch of HaltRecording has no await and so
        /// finishes before this line runs; remote reloads are done by HaltRecording itself after
        /// STOPRECORDING replies. Any exception is swallowed.
        /// </summary>
        private void Stop(bool reload = true)
        {
            try
            {
                HaltRecording();
                label1.ForeColor = Color.Black;

                if (reload && !Address.StartsWith("HTTP"))
                {
                    VideoDesigner_Load(null, null);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Re-enters itself on the UI thread when called from elsewhere, then stops the timer and
        /// Stopwatch, updates the toast, and only if a recording was running sends STOPRECORDING
        /// (remote) or stops the capture (local).
        /// </summary>
        private async void HaltRecording()
        {
            try
            {
                if (IsDisposed)
                {
                    return;
                }

                if (this.InvokeRequired)
                {
                    this.Invoke(new MethodInvoker(() =>
                    {
                        if (IsDisposed)
                        {
                            return;
                        }

                        HaltRecording();
                    }));
                    return;
                }

                // Read before the Stopwatch is stopped below, since afterwards IsRunning is always
                // false.
                bool recording = watch != null && watch.IsRunning;
                timer1?.Stop();
                watch?.Stop();

                if (recordingToast != null && recordingToast.IsHandleCreated && IsHandleCreated)
                {
                    recordingToast.IconType = MeldeNor.Toasts.NotificationType.Informative;
                    recordingToast.Message = "Recording Stopped";
                }

                if (recording)
                {
                    if (Address.StartsWith("HTTP"))
                    {
                        await Task.Run(() =>
                        {
                            string sRetrievalCommand = Address + "/STOPRECORDING";
                            DataSet dsGetStopped = new DataSet();
                            dsGetStopped.ReadXmlSchema(new StringReader(DSEResponseSchema));
                            dsGetStopped.ReadXml(sRetrievalCommand);

                            // Called from the background task; VideoDesigner_Load marshals itself
                            // back to the UI thread.
                            VideoDesigner_Load(null, null);
                        });
                    }
                    else
                    {
                        screenCapture?.Stop("");
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Fires every 1000 ms while recording, e.g. 3725 s elapsed shows "01:02:05".
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            label1.Text = watch.Elapsed.ToString(@"hh\:mm\:ss");
        }

        /// <summary>
        /// Rebuilds the thumbnail list from scratch. Remote: downloads any file not yet cached,
        /// fetches a serialized thumbnail per file and points each item at its cached copy. Local:
        /// reuses or generates thumbnails, removes thumbnails whose video is gone and shows count
        /// and folder size. Errors are logged.
        /// </summary>
        private void VideoDesigner_Load(object sender, EventArgs e)
        {
            try
            {
                if (InvokeRequired)
                {
                    this.Invoke(new MethodInvoker(() =>
                    {
                        if (!IsHandleCreated)
                        {
                            return;
                        }

                        VideoDesigner_Load(null, null);
                    }));
                    return;
                }

                listView1.Items.Clear();
                // A fresh ImageList each time; item ImageIndex values below count from 0 in the
                // order images are added.
                ImageList il = new ImageList() { ImageSize = new System.Drawing.Size(256, 192), ColorDepth = ColorDepth.Depth32Bit };
                int i = 0;

                // The remote branch is chosen by DataPath, while the commands inside it use
                // Address.
                if (this.DataPath.StartsWith("HTTP"))
                {
                    string sRetrievalHTTPCommand = Address + "/GETDIRECTORYINFO?PATH=C:\\rensanor\\DSE 3.0\\videos\\&TYPE=System";
                    DataSet dsGetDirInfo = new DataSet();
                    dsGetDirInfo.ReadXmlSchema(new StringReader(DSEResponseSchema));
                    dsGetDirInfo.ReadXml(sRetrievalHTTPCommand);

                    List<FileInfo> files = AlveZa.Global.Functions.DeserializeFromBase64(dsGetDirInfo.Tables[0].Rows[0]["OBJECTDATA"].ToString()) as List<FileInfo>;
                    string systemName = Address.Replace("HTTP://", "").Replace(":", "_");
                    files.ForEach(fileInfo =>
                    {
                        string localSave = AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\Video\\" + fileInfo.Name;
                        new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\Video\\").Create();
                        // Files already cached are not downloaded again, so a changed remote file
                        // keeps its older local copy.
                        if (File.Exists(localSave))
                        {
                            return;
                        }

                        byte[] data = FetchFile(Address + "/GETFILE?PATH=" + fileInfo.FullName + "&TYPE=byte", null);
                        File.WriteAllBytes(localSave, data);
                    });

                    // Listed newest first; Tag holds the local cache path, so open, delete and
                    // rename act on the cached copy.
                    foreach (var file in files.OrderByDescending(p => p.CreationTime))
                    {
                        string localSave = AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\Video\\" + file.Name;

                        DataSet dsGetFile = new DataSet();
                        dsGetFile.ReadXmlSchema(new StringReader(DSEResponseSchema));
                        dsGetFile.ReadXml(Address + "/GetThumbnail?File=" + file.FullName);

                        Image img = AlveZa.Global.Functions.DeserializeFromBase64(dsGetFile.Tables[0].Rows[0]["OBJECTDATA"].ToString()) as Image;
                        il.Images.Add(img);

                        ListViewItem lvi = listView1.Items.Add(Path.GetFileNameWithoutExtension(file.FullName));

                        lvi.ImageIndex = i++;
                        lvi.Tag = localSave;
                    }

                    stats.Text = string.Format("Videos: {0}", files.Count);
                }
                else
                {
                    // Directory of a path ending in a backslash is the thumb folder itself, so
                    // this creates that folder.
                    new FileInfo(@"C:\rensanor\DSE 3.0\videos\thumb\").Directory.Create();
                    List<string> found = new List<string>();
                    long Size = 0;

                    DirectoryInfo d = new DirectoryInfo(@"C:\rensanor\DSE 3.0\videos\");
                    // Newest first. Size sums only the top-level video files; the thumb subfolder
                    // is not included.
                    foreach (FileInfo f in d.GetFiles().OrderByDescending(p => p.CreationTime))
                    {
                        Size += f.Length;
                        string thumbFile = Path.GetFileNameWithoutExtension(f.FullName);
                        thumbFile = Path.Combine(@"C:\rensanor\DSE 3.0\videos\thumb\", thumbFile + ".jpg");

                        // An existing thumbnail is reused; otherwise ffmpeg makes one. Its path is
                        // recorded even when no image results, so it is kept by the cleanup below.
                        Image img = (File.Exists(thumbFile)) ? Bitmap.FromFile(thumbFile) : GetThumbnail(f.FullName, thumbFile);
                        found.Add(thumbFile);

                        // Videos without a thumbnail are left out of the list, and i only advances
                        // for added images, keeping indexes aligned.
                        if (img != null)
                        {
                            il.Images.Add(img);

                            ListViewItem lvi = listView1.Items.Add(Path.GetFileNameWithoutExtension(f.FullName));

                            lvi.ImageIndex = i++;
                            lvi.Tag = f.FullName;
                        }
                    }

                    // Threshold is 10,000,000,000 bytes of top-level videos.
                    if (Size > 10000000000)
                    {
                        Toasts.ToastManager.AddToast(new Toasts.ToastNotification(this, "Video storage is nearly full"));
                    }

                    DirectoryInfo thumbFolder = new DirectoryInfo(@"C:\rensanor\DSE 3.0\videos\thumb\");
                    // Deletes thumbnails that no longer match a video in the folder.
                    foreach (FileInfo f in thumbFolder.GetFiles())
                    {
                        if (!found.Contains(f.FullName))
                        {
                            f.Delete();
                        }
                    }

                    // The size shown uses DirSize, which unlike the check above also counts the
                    // thumbnails.
                    stats.Text = string.Format("Videos: {0}  Size: {1}", d.GetFiles().Length, SizeSuffix(DirSize(d)));
                }

                listView1.LargeImageList = il;
                listView1.Invalidate();
            }
            catch (Exception ex)
            {
                Log.GetInstance().AddLogItem(ex.Message, LogItem.BeltadorEvents.InternalError, 50, LogLevel.BeltadorDebug_SevereError);
            }
        }

        /// <summary>
        /// Sends a GET with a 120 s timeout, parses the XML reply into dsGetFile (built with the
        /// schema when none is passed) and decodes the first row's OBJECTDATA from base64 into a
        /// byte array.
        /// </summary>
        public byte[] FetchFile(string sRetrievalCommand, DataSet dsGetFile = null)
        {
            if (dsGetFile == null)
            {
                dsGetFile = new DataSet();
                dsGetFile.ReadXmlSchema(new StringReader(DSEResponseSchema));
            }

            WebRequest reqFP = WebRequest.Create(sRetrievalCommand);
            reqFP.Timeout = 120000; //timeout 120s

            dsGetFile.ReadXml(System.Xml.XmlReader.Create(reqFP.GetResponse().GetResponseStream()));
            return AlveZa.Global.Functions.DeserializeFromBase64(dsGetFile.Tables[0].Rows[0]["OBJECTDATA"] as string) as byte[];
        }

        /// <summary>
        /// Asks the remote service for a special tag and returns the reply's OBJECTDATA text as is.
        /// </summary>
        public static string GetConfigurationDataPath(string address)
        {
            string sRetrievalCommand = address + "/GETSPECIALTAG?SPECIALTAG=CONFIGURATIONDATAPATH";
            DataSet dsGetFile = new DataSet();
            dsGetFile.ReadXmlSchema(new StringReader(DSEResponseSchema));

            Extensions.ReadBeltadorEngineXML(dsGetFile, sRetrievalCommand);
            return dsGetFile.Tables[0].Rows[0]["OBJECTDATA"] as string;
        }

        private void listView1_DoubleClick(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                // Passes the item's stored path, the local or cached video file, to Process.Start.
                Process.Start(listView1.SelectedItems[0].Tag as string);
            }
        }

        static readonly string[] SizeSuffixes = { "bytes", "KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB" };
        /// <summary>
        /// Recursive: bytes of this folder's files plus the totals of all subfolders.
        /// </summary>
        static long DirSize(DirectoryInfo d)
        {
            long Size = d.GetFiles().Sum(fi => fi.Length);
            return Size + d.GetDirectories().Sum(di => DirSize(di));
        }

        /// <summary>
        /// Divides by 1024 until the value rounded to decimalPlaces drops below 1000. E.g. 1536000
        /// becomes 1500, then 1.46484375 with i = 2, giving "1.5 MB"; 999.96 rounds to 1000.0, so
        /// it is shown as "1.0 KB" rather than "1000.0 bytes". Negative values get a minus sign and
        /// one decimal place.
        /// </summary>
        static string SizeSuffix(long value, int decimalPlaces = 1)
        {
            if (value < 0) { return "-" + SizeSuffix(-value, 1); }

            int i = 0;
            decimal dValue = (decimal)value;
            while (Math.Round(dValue, decimalPlaces) >= 1000)
            {
                dValue /= 1024;
                i++;
            }

            return string.Format("{0:n" + decimalPlaces + "} {1}", dValue, SizeSuffixes[i]);
        }

        private void deleteVideoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Only a file that exists locally is deleted; in remote mode that is the cached copy,
            // after which a REMOVEFILE command for the same file name in the remote videos folder
            // is sent in the background, with failures ignored.
            if (listView1.SelectedItems.Count > 0)
            {
                string file = listView1.SelectedItems[0].Tag as string;

                if (file != null && File.Exists(file))
                {
                    File.Delete(file);

                    if (Address.StartsWith("HTTP"))
                    {
                        Task.Run(() =>
                        {
                            try
                            {
                                file = @"C:\rensanor\DSE 3.0\videos\" + Path.GetFileName(file);

                                string sRetrievalCommand = Address + "/REMOVEFILE?PATH=" + file + "&PERMANENT=TRUE";
                                DataSet dsFile = new DataSet();
                                dsFile.ReadXmlSchema(new StringReader(DSEResponseSchema));
                                ExtensionMethods.ReadBeltadorEngineXML(dsFile, sRetrievalCommand);
                            }
                            catch { }
                        });
                    }
                    // Runs right away without waiting for the remote removal.
                    VideoDesigner_Load(null, null);
                }
            }
        }

        /// <summary>
        /// Writes the shared DataSet, triggers included: locally to DataPath + "Video.xml",
        /// remotely by sending a temp-file copy, serialized to base64, in a PutFile URL in the
        /// background. Errors are ignored.
        /// </summary>
        private void SaveXML()
        {
            try
            {
                string xmlPath = DataPath + "Video.xml";
                if (Address.StartsWith("HTTP"))
                {
                    Task.Run(() =>
                    {
                        string tempFile = Path.GetTempFileName();
                        dataSet.WriteXml(tempFile);

                        BeltaDorFile xmlFile = new BeltaDorFile(tempFile);
                        xmlFile.Name = "Video.xml";

                        string sRetrievalCommand = Address + "/PutFile?File=" + AlveZa.Global.Functions.SerializeToBase64(xmlFile);
                        DataSet dsFile = new DataSet();
                        dsFile.ReadXmlSchema(new StringReader(DSEResponseSchema));
                        Extensions.ReadBeltadorEngineXML(dsFile, sRetrievalCommand);

                        File.Delete(tempFile);
                    });
                }
                else
                {
                    dataSet.WriteXml(xmlPath);
                }
            }
            catch (Exception)
            {
            }
        }

        private void removeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (TriggerView.SelectedItems.Count == 0)
            {
                return;
            }

            // The row is removed from the table first, so the DataSet being saved no longer holds
            // it.
            DataRow dr = TriggerView.SelectedItems[0].Tag as DataRow;
            if (dr != null)
            {
                dataSet.Tables["Trigger"].Rows.Remove(dr);
            }

            TriggerView.Items.Remove(TriggerView.SelectedItems[0]);
        }

        private void addToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // New rows start with the placeholder values "tag" and "val".
            DataRow dr = dataSet.Tables["Trigger"].NewRow();
            dr["Tag"] = "tag";
            dr["Val"] = "val";
            dataSet.Tables["Trigger"].Rows.Add(dr);

            ListViewItem lvi = new ListViewItem(new string[] { "tag", "val" }) { Tag = dr };
            TriggerView.Items.Add(lvi);
        }

        private void TriggerView_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (TriggerView.SelectedItems.Count == 0)
            {
                return;
            }

            // Assigning the text boxes fires their TextChanged handlers, which write the same
            // values back to the selected row.
            textBox1.Text = ((DataRow)TriggerView.SelectedItems[0].Tag)["Tag"] as string;
            textBox2.Text = ((DataRow)TriggerView.SelectedItems[0].Tag)["Val"] as string;
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            if (TriggerView.SelectedItems.Count == 0)
            {
                return;
            }

            ((DataRow)TriggerView.SelectedItems[0].Tag)["Tag"] = textBox1.Text;
            // Keeps the Tag column of the list in step with the row just edited.
            TriggerView.SelectedItems[0].SubItems[0].Text = textBox1.Text;
        }

        private void textBox2_TextChanged(object sender, EventArgs e)
        {
            if (TriggerView.SelectedItems.Count == 0)
            {
                return;
            }

            ((DataRow)TriggerView.SelectedItems[0].Tag)["Val"] = textBox2.Text;
            // Keeps the Value column of the list in step with the row just edited.
            TriggerView.SelectedItems[0].SubItems[1].Text = textBox2.Text;
        }

        private void renameVideoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                string file = listView1.SelectedItems[0].Tag as string;

                if (file != null)
                {
                    FileInfo info = new FileInfo(file);
                    string newValue = Interaction.InputBox("Rename", "Enter file name", info.Name);
                    if (string.IsNullOrEmpty(newValue))
                    {
                        return;
                    }

                    // A name typed without ".mp4" gets it added, so "clip" becomes "clip.mp4".
                    if (!newValue.EndsWith(".mp4"))
                    {
                        newValue += ".mp4";
                    }

                    info.Rename(newValue);
                    // Tag and text are read from info after Rename, so later actions use the new
                    // path.
                    listView1.SelectedItems[0].Tag = info.FullName;
                    listView1.SelectedItems[0].Text = Path.GetFileNameWithoutExtension(info.Name);

                    // The remote rename uses the old file name inside the remote videos folder and
                    // the new name as typed, run in the background with failures ignored.
                    if (Address.StartsWith("HTTP"))
                    {
                        Task.Run(() =>
                        {
                            try
                            {
                                file = @"C:\rensanor\DSE 3.0\videos\" + Path.GetFileName(file);

                                string sRetrievalCommand = Address + "/RENAMEFILE?PATH=" + file + "&RENAME=" + newValue;
                                DataSet dsFile = new DataSet();
                                dsFile.ReadXmlSchema(new StringReader(DSEResponseSchema));
                                ExtensionMethods.ReadBeltadorEngineXML(dsFile, sRetrievalCommand);
                            }
                            catch { }
                        });
                    }
                    VideoDesigner_Load(null, null);
                }
            }
        }

        /// <summary>
        /// The first close is cancelled, the form is faded to 0.1 opacity, recording is stopped
        /// without reloading and the DataSet is saved; then Close is requested again. On that pass
        /// CloseRan is set, so only the ClosePending branch runs, once.
        /// </summary>
        private void VideoDesigner_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!CloseRan)
            {
                ClosePending = true;
                Opacity = 0.1;
                e.Cancel = true;

                Stop(false);
                SaveXML();

                CloseRan = true;
                Close();
                return;
            }

            if (ClosePending)
            {
                ClosePending = false;
                // When this raises FormClosing again, both flags are now settled, so that nested
                // call does nothing.
                base.OnFormClosing(e);
            }
        }

        private void openFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                string file = listView1.SelectedItems[0].Tag as string;

                if (file != null)
                {
                    Process.Start(Path.GetDirectoryName(file));
                }
            }
        }

        /// <summary>
        /// Stop button; stops and, in local mode, reloads the list.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            Stop();
        }

        /// <summary>
        /// Disposes the timer and context menus created in the components container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout and wires events: Start to StartButton, Stop to button2_Click, a 1000
        /// ms timer, the two context menus, trigger editing, and Load and FormClosing to
        /// VideoDesigner_Load and VideoDesigner_FormClosing.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.button1 = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.button2 = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.listView1 = new System.Windows.Forms.ListView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.renameVideoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.openFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteVideoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.textBox2 = new System.Windows.Forms.TextBox();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.TriggerView = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.stats = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.contextMenuStrip2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.SuspendLayout();
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(19, 57);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 0;
            this.button1.Text = "Start";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.StartButton);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.button2);
            this.groupBox1.Controls.Add(this.button1);
            this.groupBox1.Location = new System.Drawing.Point(639, 1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(243, 100);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Record";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(77, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(104, 25);
            this.label1.TabIndex = 2;
            this.label1.Text = "00:00:00";
            // 
            // button2
            // 
            this.button2.Location = new System.Drawing.Point(155, 57);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(75, 23);
            this.button2.TabIndex = 1;
            this.button2.Text = "Stop";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // timer1
            // 
            this.timer1.Interval = 1000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // listView1
            // 
            this.listView1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption;
            this.listView1.ContextMenuStrip = this.contextMenuStrip1;
            this.listView1.Location = new System.Drawing.Point(2, 2);
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(633, 461);
            this.listView1.TabIndex = 2;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.renameVideoToolStripMenuItem,
            this.openFolderToolStripMenuItem,
            this.deleteVideoToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(151, 70);
            // 
            // renameVideoToolStripMenuItem
            // 
            this.renameVideoToolStripMenuItem.Name = "renameVideoToolStripMenuItem";
            this.renameVideoToolStripMenuItem.Size = new System.Drawing.Size(150, 22);
            this.renameVideoToolStripMenuItem.Text = "Rename Video";
            this.renameVideoToolStripMenuItem.Click += new System.EventHandler(this.renameVideoToolStripMenuItem_Click);
            // 
            // openFolderToolStripMenuItem
            // 
            this.openFolderToolStripMenuItem.Name = "openFolderToolStripMenuItem";
            this.openFolderToolStripMenuItem.Size = new System.Drawing.Size(150, 22);
            this.openFolderToolStripMenuItem.Text = "Open Folder";
            this.openFolderToolStripMenuItem.Click += new System.EventHandler(this.openFolderToolStripMenuItem_Click);
            // 
            // deleteVideoToolStripMenuItem
            // 
            this.deleteVideoToolStripMenuItem.Name = "deleteVideoToolStripMenuItem";
            this.deleteVideoToolStripMenuItem.Size = new System.Drawing.Size(150, 22);
            this.deleteVideoToolStripMenuItem.Text = "Delete Video";
            this.deleteVideoToolStripMenuItem.Click += new System.EventHandler(this.deleteVideoToolStripMenuItem_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.textBox2);
            this.groupBox2.Controls.Add(this.textBox1);
            this.groupBox2.Controls.Add(this.TriggerView);
            this.groupBox2.Location = new System.Drawing.Point(639, 103);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(243, 285);
            this.groupBox2.TabIndex = 3;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Triggers";
            // 
            // textBox2
            // 
            this.textBox2.Location = new System.Drawing.Point(168, 259);
            this.textBox2.Name = "textBox2";
            this.textBox2.Size = new System.Drawing.Size(69, 20);
            this.textBox2.TabIndex = 2;
            this.textBox2.TextChanged += new System.EventHandler(this.textBox2_TextChanged);
            // 
            // textBox1
            // 
            this.textBox1.Location = new System.Drawing.Point(9, 259);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(153, 20);
            this.textBox1.TabIndex = 1;
            this.textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged);
            // 
            // TriggerView
            // 
            this.TriggerView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            this.TriggerView.ContextMenuStrip = this.contextMenuStrip2;
            this.TriggerView.FullRowSelect = true;
            this.TriggerView.LabelEdit = true;
            this.TriggerView.Location = new System.Drawing.Point(9, 18);
            this.TriggerView.Name = "TriggerView";
            this.TriggerView.Size = new System.Drawing.Size(228, 235);
            this.TriggerView.TabIndex = 0;
            this.TriggerView.UseCompatibleStateImageBehavior = false;
            this.TriggerView.View = System.Windows.Forms.View.Details;
            this.TriggerView.SelectedIndexChanged += new System.EventHandler(this.TriggerView_SelectedIndexChanged);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Tag";
            this.columnHeader1.Width = 150;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Value";
            this.columnHeader2.Width = 74;
            // 
            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addToolStripMenuItem,
            this.removeToolStripMenuItem});
            this.contextMenuStrip2.Name = "contextMenuStrip2";
            this.contextMenuStrip2.Size = new System.Drawing.Size(118, 48);
            // 
            // addToolStripMenuItem
            // 
            this.addToolStripMenuItem.Name = "addToolStripMenuItem";
            this.addToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.addToolStripMenuItem.Text = "Add";
            this.addToolStripMenuItem.Click += new System.EventHandler(this.addToolStripMenuItem_Click);
            // 
            // removeToolStripMenuItem
            // 
            this.removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            this.removeToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.removeToolStripMenuItem.Text = "Remove";
            this.removeToolStripMenuItem.Click += new System.EventHandler(this.removeToolStripMenuItem_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.stats);
            this.groupBox3.Location = new System.Drawing.Point(639, 388);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(243, 69);
            this.groupBox3.TabIndex = 3;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Statistics";
            // 
            // stats
            // 
            this.stats.Dock = System.Windows.Forms.DockStyle.Fill;
            this.stats.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.stats.Location = new System.Drawing.Point(3, 16);
            this.stats.Name = "stats";
            this.stats.Size = new System.Drawing.Size(237, 50);
            this.stats.TabIndex = 0;
            this.stats.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // RecordingViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(886, 464);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.groupBox1);
            this.Name = "RecordingViewer";
            this.Text = "Screen Recordings";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.VideoDesigner_FormClosing);
            this.Load += new System.EventHandler(this.VideoDesigner_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.contextMenuStrip1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.contextMenuStrip2.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
