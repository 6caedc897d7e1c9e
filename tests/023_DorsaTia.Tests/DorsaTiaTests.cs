/*
 * Exercises the DorsaTia registry singleton end to end against an in-process engine. Each test
 * copies the Registry and Station sample folders to a fresh temp root, points station 1 at the
 * engine's free port and reloads the registry from that copy. Load records every non-legacy
 * system, so Halt and Dispose can stop their polling before the folder is deleted. Tests wait on
 * registry events through semaphores and reset events, and they switch AutoCacheData,
 * CacheUseSQLite and WorkingOffline to reach the cache and offline paths. TableCrossReferenceTests
 * checks column renaming on its own.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using DorsaTia;
using EngineStandIn;
using Xunit;
using Registry = DorsaTia.DorsaTia;

// The registry is one per process: tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

// Each test loads a copy of Registry/ whose station 1 is an engine stand-in serving a copy of Station/ on a free
// loopback port; station 2 is a legacy 2.5 station, never polled.
public class DorsaTiaTests : IDisposable
{
    /// <summary>
    /// Key of station 1 in Hood.Systems, and also the text the removal test searches for in the
    /// registry files.
    /// </summary>
    const string Station1 = "a1000000-0000-4000-8000-000000000001";
    readonly string root = Path.Combine(Path.GetTempPath(), "DorsaTiaTests_" + Guid.NewGuid().ToString("N"));
    readonly string registry;
    /// <summary>
    /// Holds the systems whose polling Halt stops. A reload inside a test appends the new
    /// instances, so the systems from both loads get halted.
    /// </summary>
    readonly List<DataservSystem> polled = new List<DataservSystem>();

    /// <summary>
    /// Hood and Station are looked up again on every use, so after a reload they refer to the
    /// reloaded objects.
    /// </summary>
    static Registry Hood => Registry.GetInstance();
    static DataservSystem Station => Hood.Systems[Station1];

    // The poll reports the hosting program's version (the entry assembly), which a test AppDomain has none of:
    // running the example host (it returns at once without arguments) makes it the entry assembly.
    static DorsaTiaTests()
    {
        // A static constructor runs once per AppDomain, so the example host is run at most once,
        // and only when no entry assembly is set yet.
        if (System.Reflection.Assembly.GetEntryAssembly() == null)
            AppDomain.CurrentDomain.ExecuteAssembly(typeof(DorsaTiaExample.Program).Assembly.Location);
    }

    public DorsaTiaTests()
    {
        string here = AppDomain.CurrentDomain.BaseDirectory;
        Copy(Path.Combine(here, "Station"), Path.Combine(root, "Station"));
        // Listen(0) binds any free port and returns it; the engine serves the copied Station
        // folder.
        int port = new Engine(Path.Combine(root, "Station")).Listen(0);
        registry = Path.Combine(root, "Registry") + Path.DirectorySeparatorChar;
        Copy(Path.Combine(here, "Registry"), registry);
        // Every occurrence of 19336 in System.xml is replaced by the bound port, which points
        // station 1 at the engine. This has to happen before Load reads the file.
        File.WriteAllText(registry + "System.xml", File.ReadAllText(registry + "System.xml").Replace("19336", port.ToString()));
        Load();
    }

    void Load()
    {
        // The registry is reloaded from this test's copy, so each test starts from its own files.
        Hood.ReloadNeighborhood(registry);
        polled.AddRange(Hood.Systems.Cast<DataservSystem>().Where(s => !(s is DataservSystem_Legacy_2_5)));
    }

    public void Dispose()
    {
        Halt();
        // Deletion is best effort: a file still held open would otherwise make Dispose throw.
        try { Directory.Delete(root, true); } catch (Exception) { }
    }

    static void Copy(string from, string to)
    {
        Directory.CreateDirectory(to);
        // Only top-level files are copied; subfolders are not.
        foreach (string f in Directory.GetFiles(from)) File.Copy(f, Path.Combine(to, Path.GetFileName(f)));
    }

    // A poll timer starts 200 ms after BeginPolling; stopping it earlier would let it start afterwards.
    void Halt()
    {
        Thread.Sleep(250);
        // HaltPolling runs on every system recorded by any Load so far, including ones that a
        // reload has replaced.
        polled.ForEach(s => s.HaltPolling());
    }

    static bool WaitFor(Func<bool> condition)
    {
        // Checks every 100 ms for at most 200 tries, about 20 s, then checks once more so that a
        // condition met during the last sleep still counts.
        for (int i = 0; i < 200 && !condition(); i++) Thread.Sleep(100);
        return condition();
    }

    static SemaphoreSlim TablesLoaded()
    {
        var loaded = new SemaphoreSlim(0);
        // The handler is attached before AutoCacheData is switched on, so a load that follows the
        // switch is not missed. Each SystemTablesLoaded releases one count, so two waits need two
        // loads.
        Station.SystemTablesLoaded += (s, e) => loaded.Release();
        Hood.EnvironmentItems["AutoCacheData"].Value = true;
        return loaded;
    }

    [Fact]
    public void Registry_LoadsItsFiles_AddsDefaults_AndWritesChangesBack()
    {
        Assert.True(File.Exists(registry + "LineSchedule.xml"));
        Assert.IsType<DataservSystem_Legacy_2_5>(Hood.Systems["a1000000-0000-4000-8000-000000000002"]);
        Assert.True(Hood.SystemGroups[0].Contains(Station1));
        Assert.Equal("Fill", Hood.Processes[0].Name);
        Assert.Contains("<Name>CacheMonthsToKeep</Name>", File.ReadAllText(registry + "DashboardEnvironment.xml"));

        // Setting Display alone is expected to rewrite System.xml and leave a copy in Backup.
        Station.Display = "Filler One";

        Assert.Contains("<Display>Filler One</Display>", File.ReadAllText(registry + "System.xml"));
        Assert.NotEmpty(Directory.GetFiles(registry + "Backup"));
    }

    [Fact]
    public void RemovingAStation_RemovesItFromGroupsProcessesRecipeGroupsAndMappings()
    {
        Hood.Systems.Remove(Station);

        foreach (string file in new[] { "System.xml", "SystemGroup.xml", "Process.xml", "RecipeToOutputMappings.xml" })
            Assert.DoesNotContain(Station1, File.ReadAllText(registry + file));
        // In RecipeReconciliation.xml only the station inside a SYSTEMGUID element is checked, so
        // other mentions of the guid there are not tested.
        Assert.DoesNotContain("<SYSTEMGUID>" + Station1, File.ReadAllText(registry + "RecipeReconciliation.xml"));
        // The legacy station stays in SystemGroup.xml, so the removal is limited to the station
        // removed.
        Assert.Contains("a1000000-0000-4000-8000-000000000002", File.ReadAllText(registry + "SystemGroup.xml"));
    }

    [Fact]
    public void Station_GoesOnlineOnTheEngine_WithItsVersion_AfterACustomizationWasAskedFor()
    {
        var online = new ManualResetEventSlim();
        Station.OnlineStateChanged += (s, e) => { if (e.NewState) online.Set(); };
        // The customizations are asked for first, because the station is expected to go online
        // only after that.
        Assert.True(Station.CustomizationIsEnabled("DualFillHeads"));
        Assert.False(Station.CustomizationIsEnabled("LabelPrinter"));

        Assert.True(online.Wait(15000));
        Assert.True(Station.Online);
        // The reported version comes from the entry assembly, which the static constructor made
        // the example host.
        Assert.Equal("3.0.5.0", Station.AssemblyVersion);
    }

    [Fact]
    public void TableDefinitions_LoadFromTheStation_AndAgainFromTheLocalCopyOffline()
    {
        var loaded = TablesLoaded();
        // The first load comes from the engine and leaves Table.xml in the station's cache folder.
        Assert.True(loaded.Wait(20000));
        Assert.Equal("Models", Station.Tables["Models"].Name);
        Assert.True(File.Exists(Path.Combine(Station.CachePath, "Table.xml")));

        // Going offline raises SystemTablesLoaded a second time, now from the local Table.xml, so
        // the same semaphore is waited on again.
        Station.WorkingOffline = true;

        Assert.True(loaded.Wait(20000));
        Assert.Equal(new[] { "Model_ID" }, Station.Tables["Models"].PrimaryKeyFields.Cast<AlveZa.FenbeTro.Field>().Select(f => f.Name));
    }

    [Fact]
    public void CachedData_IsCopiedPageByPageIntoTheTablesSQLiteFile()
    {
        // The first session fills the cache. After a halt and a reload, the new Station instance
        // needs a new handler, and its tables must load again before SystemData reads the cache.
        Assert.True(TablesLoaded().Wait(20000));
        Halt();
        Load();
        Assert.True(TablesLoaded().Wait(20000));

        var cached = Station.SystemData("Models");

        Assert.True(cached.HasValidData);
        Assert.True(File.Exists(Path.Combine(Station.CachePath, "DataCache", "Models.db3")));
        // Rows are compared after sorting, so the order of the pages in the SQLite file does not
        // matter.
        Assert.Equal(new[] { "1 A100", "2 A200", "3 B100" }, cached.DataSet.Tables[0].AsEnumerable().Select(r => r["Model_ID"] + " " + r["Model"]).OrderBy(m => m));
    }

    [Fact]
    public void LegacyCache_KeepsOneCopyOfEachRow_AcrossSessions()
    {
        // With SQLite off, the cache is Models.dat. Two sessions in a row must still leave three
        // rows, not six.
        Hood.EnvironmentItems["CacheUseSQLite"].Value = false;
        Assert.True(TablesLoaded().Wait(20000));
        Halt();
        Load();
        Assert.True(TablesLoaded().Wait(20000));

        var cached = Station.SystemData("Models");

        Assert.True(File.Exists(Path.Combine(Station.CachePath, "DataCache", "Models.dat")));
        Assert.Equal(3, cached.DataSet.Tables[0].Rows.Count);
    }

    [Fact]
    public void StationConfiguration_IsReadFromTheStation_AndMirroredForOfflineUse()
    {
        Assert.Equal("TAGGROUP::Fill::TAG::Volume", Station.RcpRecipes["Models"].RecipeFields["FillVolume"].Destination);
        Assert.Equal("Fill Result", Station.IDLookups["FillResults::Status"].Description);
        Assert.Equal("42", Station.EnvironmentItems["LineSpeed"].Value);
        // The mirror of the configuration may be written after these reads, so the wait is for its
        // file rather than a single check.
        Assert.True(WaitFor(() => File.Exists(Path.Combine(Station.CachePath, "CIRCUIT.XML"))));

        Station.WorkingOffline = true;

        // Offline, LineSpeed still reads 42, now from the mirrored files.
        Assert.Equal("42", Station.EnvironmentItems["LineSpeed"].Value);
    }
}

public class TableCrossReferenceTests
{
    [Fact]
    public void Normalize_GivesTheOtherTablesColumnsTheReferenceNames()
    {
        // Models with g1 is the reference side and FillResults with g2 the other side.
        // MappedFields pairs the reference column Model with the other table's column ModelName.
        var map = new TableCrossReference("Models", "g1", "FillResults", "g2");
        map.MappedFields.Add("Model", "ModelName");
        var standard = new DataTable();
        standard.Columns.Add("Model");
        var rogue = new DataTable();
        rogue.Columns.Add("ModelName");
        rogue.Columns.Add("Volume");

        // Normalize returns a table in which ModelName is named Model and the unmapped Volume
        // keeps its name. rogue keeps ModelName, so the result is not the input renamed in place.
        DataTable normalized = map.Normalize(standard, rogue);

        Assert.Equal(new[] { "Model", "Volume" }, normalized.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
        Assert.Equal("ModelName", rogue.Columns[0].ColumnName);
    }
}
