/*
 * These tests build SnifferTest models with numbered points and exercise the sniffer-test layers
 * outside the screens. They check that a disk repository saves tests and that loading replaces
 * another repository's entries. They also cover reading a run's state from DSLeakTest1 PLC tags
 * and Inficon IGuide tags, writing presets back in a fixed tag order, writing one output-cache
 * record file per point, and saving through the HTTP repository to a live engine.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using AlveZa;
using AlveZa.Components.Tags;
using MeldeNor.SnifferTests;
using MeldeNor.SnifferTests.Data;
using Xunit;

/// <summary>The sniffer tests' model, repositories, PLC tag mapping and output cache (WPF screens aside).</summary>
public class SnifferTests
{
    /// <summary>
    /// Point i is named Pi, sits at x = 0.1 × i, and has MinRate i, MaxRate i + 1 and AllowedTime
    /// 10 + i. The test has GlobalLeakRate 9 and UnitType 2.
    /// </summary>
    static SnifferTest Test(long id, string name, int points)
    {
        var test = new SnifferTest { Id = id, Name = name, Unit = "cc/s", UnitType = 2, GlobalLeakRate = 9 };
        for (int i = 0; i < points; i++)
            test.Points.Add(new SnifferPoint { Name = "P" + i, Index = i, Location = new System.Windows.Point(0.1 * i, 0.5), MinRate = i, MaxRate = i + 1, AllowedTime = 10 + i });
        return test;
    }

    [Fact]
    public void DiskRepo_SavesTheTests_AndLoadingMergesThemIntoAnotherRepo()
    {
        string file = Support.NewFolder() + "SnifferTests.xml";
        var repo = new SnifferTestDiskRepo(file);
        repo.Add(Test(1, "Door", 2));
        repo.Add(Test(2, "Roof", 1));
        repo.Save();

        // Entries added before Load are not kept: Gone (3) disappears and Old name (1) is replaced
        // by the saved Door.
        var other = new SnifferTestDiskRepo(file);
        other.Add(Test(3, "Gone", 1));
        other.Add(Test(1, "Old name", 0));
        other.Load();
        Assert.Equal(new long[] { 1, 2 }, other.Keys.OrderBy(k => k));
        Assert.Equal("Door", other[1].Name);
        Assert.Equal(new[] { "P0", "P1" }, other[1].Points.Select(p => p.Name));
        // The location's X is compared to six places after the round trip through XML.
        Assert.Equal(0.1, other[1].Points[1].Location.X, 6);
    }

    [Fact]
    public void Helpers_ReadTheRunFromThePlcTags_AndWriteThePresets()
    {
        // STREAM[99] holding 2 gives CurrentPointIndex 1, and STREAM[100] gives the current rate
        // 0.7. FINAL[100] and FINAL[101] give each point's actual rate, and STREAM[150] gives
        // point 0's actual time.
        var tags = Support.Tags("SniffTest", ("StreamGlobalLeakRate", 4.5), ("DSLeakTest1.STREAM[99]", 2),
            ("DSLeakTest1.STREAM[100]", 0.7), ("DSLeakTest1.FINAL[100]", 0.2), ("DSLeakTest1.FINAL[101]", 0.6),
            ("DSLeakTest1.STREAM[150]", 8), ("DSLeakTest1.PRESET[99]", 0), ("DSLeakTest1.PRESET[250]", 0), ("PresetGlobalLeakRateMax", 0),
            ("DSLeakTest1.PRESET[100]", 0), ("DSLeakTest1.PRESET[101]", 0), ("DSLeakTest1.PRESET[102]", 0),
            ("DSLeakTest1.PRESET[103]", 0), ("DSLeakTest1.PRESET[104]", 0), ("DSLeakTest1.PRESET[105]", 0));
        var test = Test(1, "Door", 2);

        test.SetCurrentIndex(tags);
        test.SetActualValues(tags);
        Assert.Equal(1, test.CurrentPointIndex);
        Assert.Equal(0.7, test.CurrentActualRate, 5);
        Assert.Equal(4.5, test.CurrentGlobalLeakRate);
        Assert.Equal(new[] { 0.2, 0.6 }, test.Points.Select(p => Math.Round(p.ActualRate, 5)));
        Assert.Equal(8, test.Points[0].ActualTime);

        List<Tag> written = null;
        // The writer delegate keeps the list it is handed and reports every tag as written.
        test.WritePresets(tags, list => { written = list; return list.Count; });
        // Presets are written in this order: the global maximum, PRESET[250], PRESET[100] to
        // [105], then PRESET[99].
        Assert.Equal(new[] { "PresetGlobalLeakRateMax", "DSLeakTest1.PRESET[250]", "DSLeakTest1.PRESET[100]", "DSLeakTest1.PRESET[101]",
            "DSLeakTest1.PRESET[102]", "DSLeakTest1.PRESET[103]", "DSLeakTest1.PRESET[104]", "DSLeakTest1.PRESET[105]", "DSLeakTest1.PRESET[99]" },
            written.Select(t => t.Name));
        // The global maximum carries GlobalLeakRate 9. The values 11, 1 and 2 at PRESET[103] to
        // [105] match P1's allowed time, minimum rate and maximum rate.
        Assert.Equal(new[] { 9.0, 2, 11, 1, 2, 2 }, new[] { 0, 1, 5, 6, 7, 8 }.Select(i => Convert.ToDouble(written[i].Value)));
    }

    [Fact]
    public void Inficon_GivesTheRunFromItsIGuideTags()
    {
        // The current point 1 and the point tags numbered from 1 map onto the 0-based points:
        // point 2's rate 0.5 becomes the current rate, and the third point, which has no tag,
        // stays at 0.
        var tags = Support.Tags("Inficon_Station1", ("InficonIGuideCurrentPoint", "1"), ("InficonIGuideGlobalLevel", "3.5"),
            ("InficonIGuideLeakRate_Point_1", "0.2"), ("InficonIGuideLeakRate_Point_2", "0.5"));
        var test = Test(1, "Door", 3);

        test.SetValuesAndIndexFromInficon(tags);
        Assert.Equal(1, test.CurrentPointIndex);
        Assert.Equal(0.5, test.CurrentActualRate);
        Assert.Equal(3.5, test.CurrentGlobalLeakRate);
        Assert.Equal(new[] { 0.2, 0.5, 0 }, test.Points.Select(p => Math.Round(p.ActualRate, 5)));
    }

    [Fact]
    public void OutputCache_GetsOneRecordFilePerPoint()
    {
        string folder = Support.NewFolder();
        // The table definition comes from the SampleData folder beside the test binaries.
        string sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData") + "/";
        DataSet tables = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), sample);
        DataRow row = tables.Tables["Table"].Rows[0];
        var table = new AlveZa.FenbeTro.Table(row, tables.Tables["Field"].Select("Table_Id=" + row["Table_Id"]), tables.Tables["KeyField"].Select("Table_Id=" + row["Table_Id"]));

        // 42 is passed as the circuit id, and the files go under OutputCache/Models in the given
        // folder.
        Test(1, "Door", 2).WriteToOutputCacheByTable(42, folder, table);

        var files = Directory.GetFiles(Path.Combine(folder, "OutputCache", "Models")).OrderBy(f => f).ToList();
        Assert.Equal(2, files.Count);
        var record = new DataSet();
        // Only one of the two files starts with Models_1_42_, and it holds point P1.
        record.ReadXml(files.Single(f => Path.GetFileName(f).StartsWith("Models_1_42_")));
        // Each record file names its destination table in its DESTINATION table.
        Assert.Equal("Models", record.Tables["DESTINATION"].Rows[0]["Name"]);
        DataRow point = record.Tables[1].Rows[0];
        // MaxRate 2.0 is P1's 1 + 1.
        Assert.Equal(("P1", 42, 2.0), ((string)point["PointName"], (int)point["CircuitId"], (double)point["MaxRate"]));
    }

    [Fact]
    public void HttpRepo_SavesTheTestsToTheEngine()
    {
        using (var engine = new EngineRun())
        {
            var repo = new SnifferTestHttpRepo("127.0.0.1", (ushort)engine.Port);
            repo.Add(Test(1, "Door", 2));
            try { repo.Save(); }
            catch (FileNotFoundException) { } // the test images are encoded with WPF, which Mono lacks; the XML is saved first
            // Save writes SnifferTests.xml into the engine's data folder, where a disk repository
            // can load it.
            var saved = new SnifferTestDiskRepo(engine.Data + "SnifferTests.xml");
            saved.Load();
            Assert.Equal("Door", saved[1].Name);
        }
    }
}
