/*
 * Tests of Log writing segments, the in-memory limit, deduplication, pruning and start-up
 * consolidation, plus date listing in LoggingUtility and fan-out in ErrorConsumer. Segments are
 * read back as DataSet XML with schema from table LOGITEM. Every test uses its own folder from
 * Ui.NewLog except the consolidation test. That test needs the configured log folder, because that
 * is where a new Log looks for earlier runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using AlveZa;
using AlveZa.Global;
using AlveZa.Redirect;
using Xunit;
using static AlveZa.LogItem;

public class LogTests
{
    static DataTable ReadSegment(string file)
    {
        var ds = new DataSet();
        // ReadSchema restores typed columns, which lets BeltadorEvent compare as an int.
        ds.ReadXml(file, XmlReadMode.ReadSchema);
        return ds.Tables["LOGITEM"];
    }

    static void AddItems(Log log, int count)
    {
        for (var i = 0; i < count; i++) log.AddLogItem("Item " + i, BeltadorEvents.Checkpoint);
    }

    [Fact]
    public void Logging_WritesSegmentsOf500ItemsAsDataSetXml()
    {
        var log = Ui.NewLog();
        // 501 items fill segment 0001 with 500, and the 501st, "Item 500", sits alone in 0002.
        AddItems(log, 501);
        log.ForceWriteLogFile();

        var first = ReadSegment(log.LogPath + log.BaseFileName() + "_Segment_0001.xml");
        var second = ReadSegment(log.LogPath + log.BaseFileName() + "_Segment_0002.xml");
        Assert.Equal(500, first.Rows.Count);
        Assert.Equal("Item 500", second.Rows.Cast<DataRow>().Single()["Message"]);
        Assert.Equal((int)BeltadorEvents.Checkpoint, second.Rows[0]["BeltadorEvent"]);
    }

    [Fact]
    public void Logging_KeepsAtMost10000ItemsInMemory()
    {
        var log = Ui.NewLog();
        // One item over the limit drops the oldest, "Item 0", so the list starts at "Item 1".
        AddItems(log, 10001);
        Assert.Equal(10000, log.LogItems.Count);
        Assert.Equal("Item 1", log.LogItems[0].Message);
    }

    [Fact]
    public void Logging_DeduplicatesByCountAndByTimeWindow()
    {
        var log = Ui.NewLog();
        // The int argument is expected to allow two repeats of an identical message. The long
        // argument is a time window within which later entries of the same event are dropped, even
        // with different text, so only "Timeout 0" stays.
        for (var i = 0; i < 3; i++) log.AddLogItem("Port busy", BeltadorEvents.ModbusReadFailed, 2);
        for (var i = 0; i < 3; i++) log.AddLogItem("Timeout " + i, BeltadorEvents.ModbusWriteFailed, (long)60000);

        Assert.Equal(2, log.LogItems.Count(li => li.Message == "Port busy"));
        Assert.Equal(new[] { "Timeout 0" }, log.LogItems.Where(li => li.BeltadorEvent == BeltadorEvents.ModbusWriteFailed).Select(li => li.Message));
    }

    [Fact]
    public void Logging_PrunesFilesOlderThan30Days()
    {
        var log = Ui.NewLog();
        File.WriteAllText(log.LogPath + "old.xml", "");
        File.WriteAllText(log.LogPath + "recent.xml", "");
        File.SetLastWriteTime(log.LogPath + "old.xml", DateTime.Now.AddDays(-31));
        File.SetLastWriteTime(log.LogPath + "recent.xml", DateTime.Now.AddDays(-29));

        // DeleteOldFiles is private, so it is called by reflection. Type.EmptyTypes picks its
        // overload that takes no parameters. The files are 31 and 29 days old, one on each side of
        // the 30-day limit.
        typeof(Log).GetMethod("DeleteOldFiles", BindingFlags.Instance | BindingFlags.NonPublic, null, Type.EmptyTypes, null).Invoke(log, null);

        Assert.Equal(new[] { "recent.xml" }, Directory.GetFiles(log.LogPath).Select(Path.GetFileName));
    }

    [Fact]
    public void Logging_ConsolidatesTheSegmentsOfEarlierRunsAtStart()
    {
        var logFolder = Path.Combine(Configuration.ConfigurationDataPath, "Log");
        Directory.CreateDirectory(logFolder);
        // The shared folder is emptied first, so runs left from earlier test sessions cannot
        // change what gets consolidated.
        Array.ForEach(Directory.GetFiles(logFolder), File.Delete);
        var staging = Ui.NewDir();
        var earlier = Ui.NewLog(staging);
        AddItems(earlier, 501);
        earlier.ForceWriteLogFile();
        // The pause keeps the two runs' start times apart, so they get different base names.
        Thread.Sleep(20);
        var later = Ui.NewLog(staging);
        later.AddLogItem("Later run", BeltadorEvents.Startup);
        later.ForceWriteLogFile();
        foreach (var file in Directory.GetFiles(staging)) File.Copy(file, Path.Combine(logFolder, Path.GetFileName(file)));

        // Building a Log starts consolidation, and the test waits for it. The earlier run's two
        // segments must become one file of 501 rows, while the later run's single segment is left
        // in place.
        new Log();

        var segment1 = Path.Combine(logFolder, earlier.BaseFileName() + "_Segment_0001.xml");
        Ui.WaitFor(() => !File.Exists(Path.Combine(logFolder, earlier.BaseFileName() + "_Segment_0002.xml")));
        Assert.Equal(501, ReadSegment(segment1).Rows.Count);
        Assert.True(File.Exists(Path.Combine(logFolder, later.BaseFileName() + "_Segment_0001.xml")));
    }

    [Fact]
    public void Dates_AreParsedFromFileNamesAndListedOncePerRun()
    {
        var dir = Ui.NewDir();
        // The milliseconds (42) must survive parsing, and the two segments of one run must produce
        // one date.
        var run = new DateTime(2024, 3, 5, 14, 7, 9, 42);
        foreach (var segment in new[] { "_Segment_0001.xml", "_Segment_0002.xml" })
            File.WriteAllText(dir + Log.BaseFileNameFromDateAndComponent(run, "STATION1.Engine") + segment, "");

        Assert.Equal(new[] { run }, LoggingUtility.GetUniqueDates(dir));
    }

    [Fact]
    public void Dates_AreListedFromTheEngine()
    {
        var station = Ui.NewDir();
        var log = Ui.NewLog(station + "Log" + Path.DirectorySeparatorChar);
        log.AddLogItem("Remote run", BeltadorEvents.Startup);
        log.ForceWriteLogFile();

        var address = "http://127.0.0.1:" + new EngineStandIn.Engine(station).Listen(0);
        // The engine reports the station folder as its configuration data path, and dates listed
        // remotely match those parsed from the local file name.
        Assert.Equal(Path.GetFullPath(station), LoggingUtility.GetConfigurationDataPath(address));
        Assert.Equal(new[] { LoggingUtility.GetOriginDateFromLogFileName(log.BaseFileName()) }, LoggingUtility.GetUniqueDates(address));
    }

    class Listener : IRedirectListener
    {
        public readonly List<DirectedError> Received = new List<DirectedError>();
        public void DirectedErrorReceived(DirectedError directedError) => Received.Add(directedError);
    }

    [Fact]
    public void ErrorConsumer_HandsEachErrorToEverySubscribedListener()
    {
        var subscribed = new Listener();
        var unsubscribed = new Listener();
        ErrorConsumer.Subscribe(subscribed);
        ErrorConsumer.Subscribe(unsubscribed);
        ErrorConsumer.UnSubscribe(unsubscribed);
        var error = new DirectedError("Scan failed", new InvalidOperationException("No reader"));

        ErrorConsumer.Consume(error);
        // ErrorConsumer is static, so the remaining listener is removed too, or it would go on
        // receiving errors in later tests.
        ErrorConsumer.UnSubscribe(subscribed);

        Assert.Same(error, subscribed.Received.Single());
        Assert.Empty(unsubscribed.Received);
    }
}
