using System;
using System.Data;
using System.IO;
using System.Linq;
using AlveZa;
using AlveZa.Global;
using EngineStandIn;
using Xunit;

// Drives the engine stand-in through 024's own engine requests (raw socket, URL and HTTP forms).
public class EngineTests : IDisposable
{
    /// <summary>
    /// The GUID suffix gives every test instance a separate data folder.
    /// </summary>
    readonly string data = Path.Combine(Path.GetTempPath(), "EngineTests_" + Guid.NewGuid().ToString("N"));
    readonly int port;

    public EngineTests()
    {
        string sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData");
        foreach (string f in Directory.GetFiles(sample, "*", SearchOption.AllDirectories))
        {
            // Strips the SampleData prefix and any leading separator to get the relative path, so
            // a file at SampleData/x/y.xml is copied to data/x/y.xml with its folders kept.
            string copy = Path.Combine(data, f.Substring(sample.Length).TrimStart('/', '\\'));
            Directory.CreateDirectory(Path.GetDirectoryName(copy));
            File.Copy(f, copy);
        }
        // Port 0 asks for any free port, and the tests connect on the port that Listen returns.
        port = new Engine(data).Listen(0);
    }

    /// <summary>
    /// The recursive delete also removes files the tests create, such as local.txt and the uploaded
    /// file.
    /// </summary>
    public void Dispose() => Directory.Delete(data, true);

    DataRow Raw(string command)
    {
        var ds = new DataSet();
        ds.ReadBeltadorEngineXML("localhost", port, command, 5000);
        // Throws if the reply has no Response table or no rows, which fails the test.
        return ds.Tables["Response"].Rows[0];
    }

    [Fact]
    public void WrittenTag_ReadsBack()
    {
        Assert.Equal("1", Raw("/Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Counter=7")["ResponseStatus"]);

        string message = "";
        Assert.Equal("7", Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", port.ToString(), "TAGGROUP::Demo::TAG::Counter", ref message));
        // A tag that was never written gives null, and the message names that tag.
        Assert.Null(Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", port.ToString(), "TAGGROUP::Demo::TAG::Missing", ref message));
        Assert.Contains("Missing", message);
        string opid = "";
        Assert.True(Functions.OperatorIDValidationCheck("127.0.0.1", port.ToString(), "OP1", ref opid));
    }

    [Fact]
    public void Status_GivesTheEngineVersion()
    {
        Assert.Equal("3.0.5.0", Functions.GetEngineAssemblyVersionByDataPath($"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%"));
    }

    [Fact]
    public void SetAndDeleteData_ChangeTheTableThatPagedReadsReturn()
    {
        string url = $"http://127.0.0.1:{port}/";
        var ds = new DataSet();
        ds.ReadBeltadorEngineXML(url + "SetData?Table=Models&Insert=True&Model_NEW=C%20300&FillVolume_NEW=900");
        ds.ReadBeltadorEngineXML(url + "DeleteData?Table=Models&Model_ID_OLD=2&Model_OLD=A200");
        ds.ReadBeltadorEngineXML(url + "SetData?Table=Models&Insert=False&Model_OLD=A100&FillVolume_NEW=[NULL]");

        string message = "";
        DataTable models = Functions.GetPagedRemoteData("127.0.0.1", port.ToString(), "Models", 2, ref message);

        Assert.Equal(3, Functions.GetRowCount("127.0.0.1", port.ToString(), "Models"));
        Assert.Equal(new[] { "A100", "B100", "C 300" }, models.AsEnumerable().Select(r => r["Model"]).ToArray());
        Assert.Equal(4, models.Rows[2]["Model_ID"]);
        Assert.Equal(DBNull.Value, models.Rows[0]["FillVolume"]);
        // A table that does not exist gives a row count of -1.
        Assert.Equal(-1, Functions.GetRowCount("127.0.0.1", port.ToString(), "NoSuchTable"));
    }

    [Fact]
    public void PutFile_StoresTheFileThatGetFileReturns()
    {
        string local = Path.Combine(data, "local.txt");
        File.WriteAllText(local, "hello");
        var file = new BeltaDorFile(local) { Name = "Uploaded.txt" };

        Assert.Equal("1", Raw("PutFile?File=" + Functions.SerializeToBase64(file))["ResponseStatus"]);
        // The name differs in case from Uploaded.txt and carries a "GET /" prefix, so the engine
        // must accept both.
        DataRow got = Raw("GET /GetFile?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%uploaded.TXT");

        Assert.Equal("AlveZa.BeltaDorFile", got["ObjectClass"]);
        Assert.Equal("hello", System.Text.Encoding.UTF8.GetString(((BeltaDorFile)Functions.DeserializeFromBase64((string)got["ObjectData"])).FileBytes));
        // A missing file gives status "0" instead of an error.
        Assert.Equal("0", Raw("GetFile?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%Missing.txt")["ResponseStatus"]);
    }

    [Fact]
    public void EnvironmentItems_UpdateAndComeBackWithTheirLookups()
    {
        var ds = new DataSet();
        ds.ReadBeltadorEngineXMLFromHttp("127.0.0.1", port, "UPDATEENVIRONMENTITEM?ITEMNAME=BitmapQuality&ITEMVALUE=50", 5000);
        Assert.Equal("Environment Updated Successfully", ds.Tables["Response"].Rows[0]["ObjectData"]);

        ds = new DataSet();
        ds.ReadBeltadorEngineXMLFromHttp("127.0.0.1", port, "GETALLENVIRONMENTITEMS", 5000);
        // The reply holds the environment table in row 0 and the lookup collection in row 1.
        var items = (DataTable)Functions.DeserializeFromBase64((string)ds.Tables["Response"].Rows[0]["ObjectData"]);
        var lookups = (LookupListCollection)Functions.DeserializeFromBase64((string)ds.Tables["Response"].Rows[1]["ObjectData"]);

        Assert.Equal("50", items.Select("Name = 'BitmapQuality'")[0]["Value"]);
        Assert.Equal(2, lookups.get_LookupListFor("ENV::ControlHMI").LookupStates.Count);
    }
}
