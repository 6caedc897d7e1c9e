/*
 * Keeps sniffer tests on a remote engine addressed by Hostname and Port, exchanging them as one
 * serialized XML file. Save renumbers every point, wraps the XML in a file object sent through a
 * PutFile command, then uploads changed test images. Load fetches the file, restores point order
 * from Index, stamps the connection details on each test and merges the result into the
 * repository. Both go through GetResponse, which decodes the first response row by its class name.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Media.Imaging;
using System.Xml.Serialization;
using MeldeNor.Utilities.Extensions;
using AlveZa;
using AlveZa.Global;

namespace MeldeNor.SnifferTests;

public class SnifferTestHttpRepo : SnifferTestRepoBase
{
    private readonly XmlSerializer _xmlSerializer = new(typeof(List<SnifferTest>));
    private string _hostname = "localhost";

    private ushort _port = 19336;

    private string _fileSharePath;

    /// <summary>
    /// Assigning through the properties means values equal to the defaults return early, and any
    /// other value raises PropertyChanged.
    /// </summary>
    public SnifferTestHttpRepo(string hostname, ushort port)
    {
        Hostname = hostname;
        Port = port;
    }

    public string Hostname
    {
        get => _hostname;
        // Every held test is stamped with the new value, matching what Load does for newly fetched
        // tests.
        set
        {
            if (string.Equals(_hostname, value, StringComparison.Ordinal)) return;
            _hostname = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Hostname)));

            foreach (var (_, test) in this)
                test.TestHostname = value;
        }
    }

    public ushort Port
    {
        get => _port;
        set
        {
            if (_port == value) return;
            _port = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(Port)));

            foreach (var (_, test) in this)
                test.TestPort = value;
        }
    }

    public string FileSharePath
    { 
        get => _fileSharePath;
        set
        {
            if (string.Equals (_fileSharePath, value, StringComparison.Ordinal)) return;
            _fileSharePath = value;
            OnPropertyChanged(new PropertyChangedEventArgs(nameof(FileSharePath)));
        }
    }

    public override void Save()
    {
        var tests = Values.ToList();

        // Update indexes
        foreach (var test in tests)
        {
            // Index is rewritten to the current list position so that the OrderBy in Load
            // reproduces this order; for example, points [a, b, c] get 0, 1, 2.
            for (var i = 0; i < test.Points.Count; i++)
            {
                test.Points[i].Index = i;
            }
        }

        BeltaDorFile file;
        using (var stream = new MemoryStream())
        {
            _xmlSerializer.Serialize(stream, tests);
            file = BeltaDorFileEx.Create("SnifferTests.xml", stream.ToArray());
        }

        // The XML file travels base64-encoded inside the command string. Path is appended only
        // when FileSharePath is set.
        var command = "PutFile?ToSisters=TRUE&File=" + Functions.SerializeToBase64(file);

        if (FileSharePath != null)
        {
            command += "&Path=" + FileSharePath;
        }

        // An error response throws inside GetResponse, so images are uploaded only after the tests
        // file succeeds.
        GetResponse(command);
        SaveImages();
    }

    public override void Load()
    {
        var xml = GetResponse("SnifferTestsGet");
        // Only a byte array is accepted as the file. Any other decoded object, such as a string,
        // is thrown as an Exception carrying its text.
        if (xml == null) throw new NullReferenceException();

        // Check if we're actually XML
        if (xml is not byte[] bytes) throw new Exception(xml.ToString());

        using var stream = new MemoryStream(bytes);
        if (_xmlSerializer.Deserialize(stream) is not List<SnifferTest> tests)
            throw new InvalidOperationException("Tests return invalid XML object");

        foreach (var test in tests)
        {
            test.Points = new ObservableCollection<SnifferPoint>(test.Points.OrderBy(x => x.Index));
            
            test.TestHostname = Hostname;
            test.TestPort = Port;
        }

        // For duplicate Ids, only the first occurrence is kept, so ToDictionary cannot throw on a
        // repeated key.
        MergeTests(this, tests.GroupBy(x => x.Id).Select(g => g.First()).ToDictionary(
            test => test.Id,
            test => test));
    }

    public override async Task LoadImage(SnifferTest test)
    {
    }

    public void SaveImages()
    {
        foreach (var (_, test) in this)
        {
            // Only dirty BitmapSource images are uploaded. Any other test is skipped and keeps its
            // image.
            if (!test.IsTestImageDirty)
                continue;
            
            if (test.TestImage is not BitmapSource image)
                continue;

            using (var stream = new MemoryStream())
            {
                var encoder = new JpegBitmapEncoder
                {
                    QualityLevel = 30, // Keep the value low, image doesn't need to be high quality
                    Frames = { BitmapFrame.Create(image) }
                };
                encoder.Save(stream);

                var file = BeltaDorFileEx.Create($"${test.Id}.png", stream.ToArray());

                var path = "%%SPECIAL::CONFIGURATIONDATAPATH%%Assets";

                if (FileSharePath != null)
                {
                    path = FileSharePath + "\\Assets";
                }

                var command = @"PutFile?ToSisters=TRUE&Path=" + path + "&File=" + Functions.SerializeToBase64(file);
                 
                GetResponse(command);
            }

            // After upload the image is cleared, so a later call skips this test until a new
            // BitmapSource is assigned.
            test.TestImage = null;
        }
    }

    private object GetResponse(string command)
    {
        var objects = new DataSet();
        objects.ReadBeltadorEngineXML(Hostname, Port, command);

        // Rows from all tables are flattened, and only the first is decoded because First stops
        // the lazy Select after one row. An empty response makes First throw
        // InvalidOperationException.
        return objects.Tables.Cast<DataTable>()
            .SelectMany(table => table.Rows.Cast<DataRow>())
            .Select(row =>
            {
                var status = row["ResponseStatus"]?.ToString() ?? "";
                var obj = row["ObjectData"];
                var klass = row["ObjectClass"];

                // Any status other than "1" becomes an exception carrying the text of ObjectData.
                if (!status.Equals("1")) throw new Exception(obj?.ToString());

                // ObjectClass picks the decoding: strings pass through, byte arrays are
                // base64-decoded, and anything else goes through Functions.DeserializeFromBase64.
                if (klass != null && klass.Equals("System.String")) return obj;
                if (klass != null && klass.Equals("System.Byte[]")) return Convert.FromBase64String(obj?.ToString() ?? "");
                return Functions.DeserializeFromBase64(obj?.ToString());
            })
            .First();
    }
}
