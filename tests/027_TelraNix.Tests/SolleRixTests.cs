/*
 * Runs SolleRixApplyCache.ValidateCache against an in-process engine serving a per-test copy of
 * TestData/SolleRix, then reads Fixture tag values back from the engine to see what was applied.
 * The constructor copies the files and binds a free loopback port, and Dispose deletes the copy.
 * The second test puts a TCP relay between the cache and the engine that drops the request
 * carrying Wire1Set, to see how a failed write is reported.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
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
        // Reads one tag of the Fixture group from the engine; the message filled in by reference
        // is not checked.
        return AlveZa.Global.Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", port.ToString(), "TAGGROUP::Fixture::TAG::" + tag, ref message);
    }

    [Fact]
    public void ValidateCache_ReappliesTheCachedFixture_AndUploadsItsIdLookupList()
    {
        // The program has the communications assembly loaded; the upload finds BeltaDorFile in it.
        Assert.NotNull(typeof(BeltaDorFile));

        // A return of true means the cached fixture was applied on the engine.
        Assert.True(SolleRixApplyCache.ValidateCache("127.0.0.1", port.ToString(), $"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%"));

        Assert.Equal(new[] { "2", "2", "1", "0" }, new[] { "ResultBlock", "SetBlock", "Wire1Set", "Wire2Set" }.Select(TagValue));
        var lookups = new DataSet();
        // The upload writes the Fixtures list into the engine's ID lookups file. Its items are
        // read back through the LOOKUPLIST to LOOKUPLIST_ITEM relation, with N/A first.
        lookups.ReadXml(Path.Combine(data, Files.IDLOOKUPS));
        DataRow list = lookups.Tables["LOOKUPLIST"].Select("description = 'Fixtures'").Single();
        Assert.Equal(new[] { "N/A", "Left Door", "Right Door" }, list.GetChildRows("LOOKUPLIST_ITEM").Select(r => r["display"]));
    }

    [Fact]
    public void ValidateCache_WhenTheCachedWireValuesCannotBeWritten_ReportsTheFixtureAsNotSet()
    {
        // Requests pass through to the engine, except the write of the cached wire values, whose connection is
        // closed unanswered, as when the network drops.
        var relay = new TcpListener(IPAddress.Loopback, 0);
        relay.Start();
        new Thread(() =>
        {
            // Accepts connections until relay.Stop makes AcceptTcpClient throw. Each connection is
            // handled on the thread pool, so a stalled connection does not hold up the next one.
            while (true)
            {
                TcpClient client;
                try { client = relay.AcceptTcpClient(); }
                catch (SocketException) { return; } // the relay is stopped
                ThreadPool.QueueUserWorkItem(_ =>
                {
                    using (client)
                    {
                        var request = new StringBuilder();
                        var buffer = new byte[8192];
                        var stream = client.GetStream();
                        while (!request.ToString().Contains("\r\n\r\n")) request.Append(Encoding.UTF8.GetString(buffer, 0, stream.Read(buffer, 0, buffer.Length)));
                        // A request naming Wire1Set is dropped: returning disposes the client,
                        // which closes the connection without an answer.
                        if (request.ToString().Contains("Wire1Set")) return;
                        // Any other request is sent on to the engine as read, and the engine's
                        // reply is copied back until the engine closes its side.
                        using (var engine = new TcpClient("127.0.0.1", port))
                        {
                            byte[] head = Encoding.UTF8.GetBytes(request.ToString());
                            engine.GetStream().Write(head, 0, head.Length);
                            engine.GetStream().CopyTo(stream);
                        }
                    }
                });
            }
        }) { IsBackground = true }.Start();
        int relayPort = ((IPEndPoint)relay.LocalEndpoint).Port;

        // Through the relay the write of the wire values fails, so ValidateCache returns false.
        // ResultBlock still reads 2, but SetBlock and both wires read 0.
        Assert.False(SolleRixApplyCache.ValidateCache("127.0.0.1", relayPort.ToString(), $"http://127.0.0.1:{relayPort}/%%SPECIAL::CONFIGURATIONDATAPATH%%"));

        Assert.Equal(new[] { "2", "0", "0", "0" }, new[] { "ResultBlock", "SetBlock", "Wire1Set", "Wire2Set" }.Select(TagValue));
        relay.Stop();
    }
}
