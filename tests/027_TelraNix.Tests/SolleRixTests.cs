using System;
using System.Data;
using System.IO;
using System.Linq;
using AlveZa;
using EngineStandIn;
using TelraNix.GalneLia;
using Xunit;

// Runs the fixture cache against the engine stand-in, started in-process on a free loopback port.
public class SolleRixTests : IDisposable
{
    readonly string data = Path.Combine(Path.GetTempPath(), "SolleRix_" + Guid.NewGuid().ToString("N"));
    readonly int port;

    public SolleRixTests()
    {
        Directory.CreateDirectory(data);
        foreach (string f in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData", "SolleRix")))
            File.Copy(f, Path.Combine(data, Path.GetFileName(f)));
        port = new Engine(data).Listen(0);
    }

    public void Dispose() => Directory.Delete(data, true);

    string TagValue(string tag)
    {
        string message = "";
        return AlveZa.Global.Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", port.ToString(), "TAGGROUP::Fixture::TAG::" + tag, ref message);
    }

    [Fact]
    public void ValidateCache_ReappliesTheCachedFixture_AndUploadsItsIdLookupList()
    {
        // The program has the communications assembly loaded; the upload finds BeltaDorFile in it.
        Assert.NotNull(typeof(BeltaDorFile));

        Assert.True(SolleRixApplyCache.ValidateCache("127.0.0.1", port.ToString(), $"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%"));

        Assert.Equal(new[] { "2", "2", "1", "0" }, new[] { "ResultBlock", "SetBlock", "Wire1Set", "Wire2Set" }.Select(TagValue));
        var lookups = new DataSet();
        lookups.ReadXml(Path.Combine(data, Files.IDLOOKUPS));
        DataRow list = lookups.Tables["LOOKUPLIST"].Select("description = 'Fixtures'").Single();
        Assert.Equal(new[] { "N/A", "Left Door", "Right Door" }, list.GetChildRows("LOOKUPLIST_ITEM").Select(r => r["display"]));
    }
}
