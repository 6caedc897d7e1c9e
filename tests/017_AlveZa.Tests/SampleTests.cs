/*
 * Both tests build a polled sample from hand-made SAMPLING and OUTPUTMAPPING tables, plus table
 * and output-mapping definitions read from the Data folder beside the test binaries. The first
 * test checks that the sample takes its trigger, indexing and interval values from its row and
 * resolves its output mapping to a destination table. The second checks that a SampleTimer built
 * from that sample raises Elapsed at the sample's interval. PressureSample builds a new sample on
 * each call, so the two tests share no state.
 */
using System;
using System.Data;
using System.IO;
using System.Threading;
using AlveZa;
using AlveZa.FenbeTro;
using MelmeRel;
using Xunit;

public class SampleTests
{
    static readonly string DataFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") + Path.DirectorySeparatorChar;

    /// <summary>A sample named Pressure, polled every 200 ms, writing through the PartOut mapping; built as the output screen builds its samples.</summary>
    static BeltadorSample PressureSample()
    {
        var ds = new DataSet();
        DataTable sampling = ds.Tables.Add("SAMPLING");
        // These four columns are strings; only SampleType and SampleInterval are typed as int.
        foreach (string c in new[] { "Name", "TriggerTag", "TriggerValue", "IndexingTag" }) sampling.Columns.Add(c);
        sampling.Columns.Add("SampleType", typeof(int));
        sampling.Columns.Add("SampleInterval", typeof(int));
        // Values follow the column order, so SampleType is 1 and SampleInterval is 200. The first
        // test expects that 1 to read back as SamplingTypes.PLC.
        sampling.Rows.Add("Pressure", "TAG:Sample", "1", "TAG:SampleIndex", 1, 200);
        DataTable names = ds.Tables.Add("OUTPUTMAPPING");
        names.Columns.Add("SAMPLING_Id", typeof(int));
        names.Columns.Add("Name");
        // The mapping row carries SAMPLING_Id 0, which is what the Select at the return picks, so
        // the sample gets exactly one output mapping, named PartOut.
        names.Rows.Add(0, "PartOut");

        DataSet tableSet = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), DataFolder);
        // Only the first Table row is used. Its Field and KeyField rows are filtered by its
        // Table_Id, and the first test expects it to be named Part.
        DataRow dr = tableSet.Tables["Table"].Rows[0];
        var tables = new TableCollection();
        tables.Add(new Table(dr, tableSet.Tables["Field"].Select("Table_Id=" + dr["Table_Id"]), tableSet.Tables["KeyField"].Select("Table_Id=" + dr["Table_Id"])));
        DataSet mappings = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), DataFolder);
        return new BeltadorSample(sampling.Rows[0], names.Select("SAMPLING_Id=0"), mappings, tables);
    }

    [Fact]
    public void Sample_FromItsRow_TakesItsTriggerAndOutputMappings()
    {
        var samples = new BeltadorSampleCollection();
        samples.Add(PressureSample());
        // The collection indexer looks the sample up by its Name column.
        BeltadorSample sample = samples["Pressure"];
        Assert.Equal(("TAG:Sample", "1", "TAG:SampleIndex", BeltadorSample.SamplingTypes.PLC, 200),
            (sample.TriggerTag, sample.TriggerValue, sample.IndexingTag, sample.SamplingType, sample.SampleInterval));
        OutputMapping mapping = sample.OutputMappings["PartOut"];
        Assert.Equal("Part", mapping.DestinationTable.Name);
        // FieldMappings[1] is the second field mapping, whose source tag and destination field
        // come from the Data files.
        Assert.Equal(("TAG:LeftLeak", "Leak"), (mapping.FieldMappings[1].Source, mapping.FieldMappings[1].Destination.Name));
    }

    [Fact]
    public void SampleTimer_TicksAtItsSamplesInterval()
    {
        var timers = new SampleTimerCollection();
        timers.Add(new SampleTimer(PressureSample()));
        SampleTimer timer = timers[0];
        // A new timer stays disabled until Start is called.
        Assert.False(timer.Enabled);
        var ticked = new ManualResetEventSlim();
        // The handler signals only for the Pressure sample, and the event lets the test thread
        // wait for the tick whichever thread raises it.
        timer.Elapsed += (sender, e) => { if (((SampleTimer)sender).Sample.Name == "Pressure") ticked.Set(); };
        timer.Start();
        Assert.Equal(200, timer.Interval);
        // Two seconds leaves room for ten 200 ms intervals before the test fails.
        Assert.True(ticked.Wait(2000));
        timer.Stop();
        // Stopping and then removing the only timer leaves the collection empty.
        timers.Remove(timer);
        Assert.Empty(timers);
    }
}
