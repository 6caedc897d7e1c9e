/*
 * Lists data-capture recordings held on a server reached over HTTP, keeps a local copy of each
 * under the application's base folder, and lets the user view, replay or delete them or toggle
 * recording. LoadDesigner fetches the server's directory listing as a base64-serialized list of
 * FileInfo, downloads any capture not yet on disk through FetchFile, then reads each local file's
 * header to fill the list view. The listing, fetch and toggle calls each read an XML response into
 * a DataSet shaped by the same inline schema and take the ObjectData value of its first row. The
 * menu handlers index FileList by the selected row, so they rely on LoadDesigner having filled
 * both in the same order. Address must be set before LoadDesigner or any handler runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Windows.Forms;
using System.Xml;
using MeldeNor.Toasts;
using AlveZa.Global;

namespace MeldeNor.Capture
{
    public partial class DataCaptureForm : Form
    {
        private MeldeNor.Capture.Model.CaptureStream _captureStream;

        /// <summary>
        /// Server base address; it must begin with uppercase "HTTP" for the listing and toggle
        /// calls to be made.
        /// </summary>
        public string Address { get; set; }
        /// <summary>
        /// Server-side file entries, in the same order as the rows of CaptureView; row index N maps
        /// to FileList[N].
        /// </summary>
        public List<FileInfo> FileList { get; set; }

        /// <summary>
        /// Toast shown while recording, kept so the same instance can be removed when recording
        /// stops.
        /// </summary>
        public ToastNotification CachedNotification { get; set; }

        /// <summary>
        /// Static, so the recording state is shared by every instance of this form.
        /// </summary>
        private static bool Capturing;

        private Action<byte[]> ReplayActivatedCallback { get; set; }

        public DataCaptureForm()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Rebuilds the list from scratch; called again after recording stops and after a delete,
        /// so it must tolerate being run repeatedly.
        /// </summary>
        public void LoadDesigner(Action<byte[]> replayActivatedCallback = null)
        {
            // A later call without a callback keeps the one stored earlier instead of clearing it.
            if (replayActivatedCallback != null)
            {
                this.ReplayActivatedCallback = replayActivatedCallback;
            }

            this.CaptureView.FullRowSelect = true;
            this.CaptureView.Items.Clear();
            try
            {
                // When Address does not start with "HTTP", FileList keeps whatever value it
                // already had and the loop below uses that.
                if (this.Address.StartsWith("HTTP"))
                {
                    var sAddress = this.Address + "/GETDIRECTORYINFO?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%captures\\&TYPE=System"; 
                    DataSet dsGetDirectoryInfo = new DataSet();
                    // The schema fixes the column types of the response, so ObjectData is read as
                    // a string and ResponseStatus as an int.
                    dsGetDirectoryInfo.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                    dsGetDirectoryInfo.ReadXml(sAddress);

                    // The ObjectData text is base64 that deserializes to the server's
                    // List<FileInfo>; the "OBJECTDATA" lookup matches the "ObjectData" column
                    // through DataColumnCollection's case-insensitive fallback.
                    this.FileList = (List<FileInfo>)AlveZa.Global.Functions.DeserializeFromBase64(dsGetDirectoryInfo.Tables[0].Rows[0]["OBJECTDATA"].ToString());

                    var systemName = Address.Replace("HTTP://", "").Replace(":", "_");
                    FileList.ForEach(fileInfo =>
                    {
                        var localPath = AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\captures\\" + fileInfo.Name;
                        // Creating an existing directory does nothing, so running this once per
                        // file is harmless.
                        new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\captures\\").Create();

                        // A cached copy is never refreshed; only files missing locally are
                        // downloaded.
                        if (File.Exists(localPath))
                            return;

                        // FullName is the server-side path, passed unescaped in the query string.
                        byte[] data = FetchFile(this.Address + "/GETFILE?PATH=" + fileInfo.FullName + "&TYPE=byte");
                        File.WriteAllBytes(localPath, data);
                    });
                }
            }
            catch (Exception)
            {
                // Any failure in listing or downloading leaves an empty list, so the view shows no
                // rows rather than an error.
                this.FileList = new List<FileInfo>();
            }

            foreach (FileInfo file in this.FileList)
            {
                HeaderData header;
                // FileShare.ReadWrite lets the header be read while another handle still has the
                // file open for writing.
                using (BinaryReader br = new BinaryReader(new FileStream(GetLocalHmiFilePath(file), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                {
                    header = CaptureHeader.ReadHeader(br);
                }
                ListViewItem item = this.CaptureView.Items.Add(file.Name);
                item.SubItems.Add(file.CreationTime.ToString("M/dd/yy @ h:mm:ss"));
                // ElapsedTime is milliseconds; for example 3723000 formats as "1h 2m 3s".
                item.SubItems.Add(TimeSpan.FromMilliseconds(header.ElapsedTime).ToString("h'h 'm'm 's's'"));
            }
        }

        /// <summary>
        /// Builds the same path that LoadDesigner writes to, so both must stay in step.
        /// </summary>
        private string GetLocalHmiFilePath(FileInfo fileInfo)
        {
            var systemName = Address.Replace("HTTP://", "").Replace(":", "_");
            return AppDomain.CurrentDomain.BaseDirectory + "Files\\" + systemName + "\\captures\\" + fileInfo.Name;
        }


        /// <summary>
        /// A caller may pass a DataSet that already has the schema; otherwise one is built here.
        /// </summary>
        private static byte[] FetchFile(string command, DataSet dsGetFile = null)
        {
            if(dsGetFile == null)
            {
                dsGetFile = new DataSet();
                dsGetFile.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            }

            WebRequest wrGETURL = WebRequest.Create(command);
            // Two-minute timeout, since a capture file can be large.
            wrGETURL.Timeout = 120000;
            dsGetFile.ReadXml(XmlReader.Create(wrGETURL.GetResponse().GetResponseStream()));

            // ObjectData holds the file contents as base64 of a serialized byte array.
            return (byte[])AlveZa.Global.Functions.DeserializeFromBase64(dsGetFile.Tables[0].Rows[0]["OBJECTDATA"] as string);
        }

        /// <summary>
        /// The server decides the new state; this form only reflects what the response reports.
        /// </summary>
        private void CaptureToggleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (Address.StartsWith("HTTP"))
                {
                    var commandAddress = Address + "/ToggleDataCapture";
                    DataSet dsToggleCapture = new DataSet();
                    dsToggleCapture.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                    dsToggleCapture.ReadXml(commandAddress);
                    // Recording is treated as on only when the response text ends with "Started";
                    // any other text means off.
                    Capturing = dsToggleCapture.Tables[0].Rows[0]["OBJECTDATA"].ToString().EndsWith("Started");
                }
                else
                {
                    MessageBox.Show("The supplied address was not in the correct format (HTTP).");
                    return;
                }

                // Before the first click the button reads "Start Recording", so the label wording
                // changes after a toggle.
                this.CaptureToggleButton.Text = Capturing ? "Stop Capturing" : "Start Capturing";

                // Stopping reloads the list so the new capture is downloaded and shown.
                if(!Capturing)
                {
                    LoadDesigner();
                    // Removes the toast cached by the earlier start click on this instance.
                    ToastManager.RemoveToast(CachedNotification);
                }
                else
                {
                    // A new toast replaces the cached reference each time recording starts.
                    CachedNotification = new ToastNotification(this, "Data Capture In Progress") { IconType = NotificationType.Video };
                    ToastManager.AddToast(CachedNotification);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Opens a viewer on the local copy of the first selected row.
        /// </summary>
        private void viewDetailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var picked = this.CaptureView.SelectedIndices;
            if (picked.Count > 0)
            {
                // Reads the cached local file, not the server copy.
                var view = new DataCaptureView(File.ReadAllBytes(GetLocalHmiFilePath(FileList[picked[0]])));
                view.Show();
            }
        }

        /// <summary>
        /// Deletes the first selected capture on the server, then its local copy, then refreshes
        /// the list.
        /// </summary>
        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                var picked = this.CaptureView.SelectedIndices;
                if (picked.Count > 0)
                {
                    // PERMANENT=TRUE is sent with the server-side path of the selected entry.
                    var commandAddress = Address + "/REMOVEFILE?PATH=" + FileList[picked[0]].FullName + "&PERMANENT=TRUE";
                    DataSet objDataset = new DataSet();
                    objDataset.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                    AlveZa.Extensions.ReadBeltadorEngineXML(objDataset, commandAddress);
                    // The local file is removed only after the server call returns without
                    // throwing; otherwise the catch skips this and the reload.
                    File.Delete(GetLocalHmiFilePath(FileList[picked[0]]));
                    // Reloading refetches the listing so FileList and the rows realign after the
                    // removal.
                    LoadDesigner();
                }
            }
            catch
            {
            }

        }

        /// <summary>
        /// Hands the raw bytes of the selected capture to the callback supplied to LoadDesigner;
        /// nothing happens if none was given.
        /// </summary>
        private void replayToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var picked = this.CaptureView.SelectedIndices;
            if (picked.Count > 0)
            {
                var data = File.ReadAllBytes(GetLocalHmiFilePath(FileList[picked[0]]));
                ReplayActivatedCallback?.Invoke(data);
            }
        }

    }
}
