/*
 * Tests that LanvoVo configuration objects are built from the XML data files and rows.
 * UseConfigurationFolder copies the Data folder into a fresh temp folder and points the XMLPATH
 * mapping at it. Tables and CycleRow then read their data sets from that folder through Files. A
 * Cycle is built in two ways: from a row and the tables, which reads its watchdog, sniffers and
 * circuits from the folder, or from rows the caller supplies. Recipes, auto-start sources, prompts
 * and notifications are built from single rows and found again through their collections.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.FenbeTro;
using IxvoNix;
using LanvoVo;
using Xunit;
using Global = AlveZa.Global;
using Rule = IxvoNix.Rule;

// The tests share the configuration folder (ConfigurationDataPath).
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class LanvoVoTests
{
    /// <summary>
    /// Ends with a separator because file names are appended with + rather than Path.Combine.
    /// </summary>
    static readonly string DataFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") + Path.DirectorySeparatorChar;

    /// <summary>Points ConfigurationDataPath at a new copy of the Data folder.</summary>
    static string UseConfigurationFolder()
    {
        // The "N" format gives 32 hex digits with no dashes, so each call gets its own folder. The
        // trailing separator lets 127 and 169 append file names directly.
        string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "lanvovo" + Guid.NewGuid().ToString("N"))).FullName + Path.DirectorySeparatorChar;
        foreach (string file in Directory.GetFiles(DataFolder)) File.Copy(file, dir + Path.GetFileName(file));
        Global.Args.Mappings["XMLPATH"] = dir;
        Global.Configuration.ClearDataPath();
        return dir;
    }

    static TableCollection Tables(string dir)
    {
        // The data set holds parent Table rows and child Field and KeyField rows linked by
        // Table_Id. Each Table takes only its own children, so a row with Table_Id 0 selects the
        // children where Table_Id=0.
        DataSet ds = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), dir);
        var tables = new TableCollection();
        foreach (DataRow dr in ds.Tables["Table"].Rows)
            tables.Add(new Table(dr, ds.Tables["Field"].Select("Table_Id=" + dr["Table_Id"]), ds.Tables["KeyField"].Select("Table_Id=" + dr["Table_Id"])));
        return tables;
    }

    /// <summary>
    /// Only the first CYCLE row is used.
    /// </summary>
    static DataRow CycleRow(string dir) => Files.ReadDataSet(Files.CYCLE, Files.GetSchema(Files.CYCLE), dir).Tables["CYCLE"].Rows[0];

    /// <summary>The cycle built from the caller's rows, as the output screen builds it.</summary>
    static Cycle CycleFromRows(string dir)
    {
        DataSet circuits = Files.ReadDataSet(Files.CIRCUIT, Files.GetSchema(Files.CIRCUIT), dir);
        DataSet mappings = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), dir);
        // Only circuits whose Cycle column is 'Leak' are passed. 180 shows that a cycle built this
        // way has no watchdog rules.
        return new Cycle(CycleRow(dir), circuits.Tables["CIRCUIT"].Select("Cycle='Leak'"), Tables(dir), mappings);
    }

    [Fact]
    public void Cycle_LoadsItsWatchdogRulesSniffersAndCircuitsFromTheConfigurationFolder()
    {
        string dir = UseConfigurationFolder();
        var cycle = new Cycle(CycleRow(dir), Tables(dir));
        Rule rule = cycle.WatchdogRules.Cast<Rule>().Single();
        // Tuple equality checks the name, action and prompt in a single assertion.
        Assert.Equal(("NoRetest", Rule.RuleActions.Prompt, "Part already passed"), (rule.RuleName, rule.Action, rule.Prompt));
        Assert.Equal("Part", rule.Locations[0].BeltadorTable);
        Assert.Equal(new[] { "Sniffer1" }, cycle.Sniffers);
        Assert.Equal(new[] { "Left" }, cycle.Circuits.Cast<Circuit>().Select(c => c.Name));
        Assert.Equal("Part", cycle.Circuits["Left"].OutputMappings["PartOut"].DestinationTable.Name);
    }

    [Fact]
    public void Cycle_WithAnUnreadableWatchdogFile_KeepsItAndHasNoRules()
    {
        string dir = UseConfigurationFolder();
        // Overwrites the copied watchdog file with text that is not XML.
        File.WriteAllText(dir + Files.WATCHDOG, "not xml");
        var cycle = new Cycle(CycleRow(dir), Tables(dir));
        Assert.Empty(cycle.WatchdogRules);
        // The unreadable file must stay exactly as written, not be replaced or removed.
        Assert.Equal("not xml", File.ReadAllText(dir + Files.WATCHDOG));
    }

    [Fact]
    public void Circuit_FromTheCallersRows_TakesItsTagsMappingsSpawnsPrintLinksAndTemplates()
    {
        var cycles = new CycleCollection();
        cycles.Add(CycleFromRows(UseConfigurationFolder()));
        Assert.Empty(cycles["Leak"].WatchdogRules);
        Circuit left = cycles["Leak"].Circuits["Left"];
        // The error step and circuit ID tags are expected as empty strings, not null.
        Assert.Equal(("Scan", "TAG:LeftDone", "TAG:LeftDoneReset", "TAG:LeftStep", "", ""),
            (left.StartOn, left.FinalDataTrigger, left.FinalDataWriteback, left.StepNumberTag, left.ErrorStepNumberTag, left.CircuitIDTag));
        Assert.Equal(("RECIPE::Charge", "Serial", "TAG:LeftSkip = 1"), (left.Recipe, left.SerialScanItem, left.SkipConditional));
        // Index 1 is the second field mapping of PartOut.
        FieldMapping leak = left.OutputMappings["PartOut"].FieldMappings[1];
        Assert.Equal(("TAG:LeftLeak", "Leak"), (leak.Source, leak.Destination.Name));
        Assert.Equal(("Right", SpawnedCircuit.SpawnStyles.OnFinal), (left.SpawnedCircuits[0].Name, left.SpawnedCircuits[0].SpawnStyle));
        Assert.Equal(("Label", "Pass"), (left.PrintLinks[0].PrintLinkName, left.PrintLinks[0].Conditions.Single()));
        Assert.Equal(("Report", "Fail"), (left.FileTemplates[0].FileTemplateName, left.FileTemplates[0].Conditions.Single()));
    }

    [Fact]
    public void Circuit_StartTimeSet_KeepsMillisElapsedUpToDate()
    {
        Circuit left = CycleFromRows(UseConfigurationFolder()).Circuits["Left"];
        // With the start time set 2 s in the past, ElapsedUpdateTimer must refresh MillisElapsed.
        // The timer is stopped before the read so the value cannot change during the assertion;
        // about 2600 ms is expected.
        left.CircuitStartTime = DateTime.Now.AddSeconds(-2);
        Thread.Sleep(600);
        left.ElapsedUpdateTimer.Stop();
        Assert.InRange(left.MillisElapsed, 2000, 3000);
    }

    [Fact]
    public void Recipe_FromRecipeFile_TakesItsFieldsBySource()
    {
        DataSet ds = Files.ReadDataSet(Files.RECIPE, Files.GetSchema(Files.RECIPE), DataFolder);
        DataRow dr = ds.Tables["RECIPE"].Rows[0];
        var recipes = new RecipeCollection();
        recipes.Add(new Recipe(dr, ds.Tables["RecipeField"].Select("RECIPE_Id=" + dr["RECIPE_Id"])));
        Recipe recipe = recipes["Charge"];
        // RecipeXAMLFile and RequiresRevisionLogs are expected as "" and false.
        Assert.Equal(("Charge Recipe", "Models", "Model", "", false), (recipe.Display, recipe.SourceTable, recipe.LookupField, recipe.RecipeXAMLFile, recipe.RequiresRevisionLogs));
        Assert.Equal(("Test Pressure", "TAG:Pressure"), (recipe.RecipeFields["Pressure"].Display, recipe.RecipeFields["Pressure"].Destination));
        // Unlike the string properties at 210, a field without Display gives null, not "".
        Assert.Null(recipe.RecipeFields["Hold"].Display);
    }

    [Fact]
    public void RecipeField_SerializedInTheOldForm_IsMigratedOnDeserialization()
    {
        // The old serialized form is made by writing the private fields sDisplay, sSource,
        // sDestination and oValue by reflection. A BinaryFormatter round trip must then carry them
        // into Display, Source, Destination and Value.
        var old = new RecipeField(null, null, null);
        foreach (var (name, value) in new (string, object)[] { ("sDisplay", "Test Pressure"), ("sSource", "Pressure"), ("sDestination", "TAG:Pressure"), ("oValue", "5") })
            typeof(RecipeField).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).SetValue(old, value);
        var formatter = new BinaryFormatter();
        using var stream = new MemoryStream();
        formatter.Serialize(stream, old);
        stream.Position = 0;
        var field = (RecipeField)formatter.Deserialize(stream);
        Assert.Equal(("Test Pressure", "Pressure", "TAG:Pressure", (object)"5"), (field.Display, field.Source, field.Destination, field.Value));
    }

    [Fact]
    public void AutoStart_TakesItsTagsWriteBacksAndScanItemSources()
    {
        var ds = new DataSet();
        ds.ReadXml(DataFolder + "AutoStart.xml");
        // Only the first AUTOSTARTSOURCE row is given; its WriteBacks and SourceTags come from
        // related rows of the same data set.
        var start = new AutoStart(ds.Tables["AUTOSTARTSOURCE"].Rows[0]);
        Assert.Equal(("TAG:PartSensor", "1", "TAG:StartButton", "1", "Serial"), (start.EvaluationTag, start.EvaluationValue, start.TriggerTag, start.TriggerValue, start.ScanItemAssignment));
        Assert.Equal(("TAG:StartButton", "0"), (start.WriteBacks[0].WriteBackTag, start.WriteBacks[0].WriteBackValue));
        Assert.Equal(("Serial", "TAG:SerialNumber"), (start.SourceTags[0].ScanItem, start.SourceTags[0].SourceTag));
    }

    [Fact]
    public void LeakPrompt_FromItsRow_IsFoundByName()
    {
        var dt = new DataTable();
        foreach (string c in new[] { "PROMPTNAME", "CIRCUIT", "TRIGGERTAG", "TRIGGERVALUE", "RESPONSETAG", "RESPONSEVALUE", "LOCATION_LOOKUPLIST", "DESCRIPTION_LOOKUPLIST", "BASE64IMAGE" })
            dt.Columns.Add(c);
        // DESCRIPTION_LOOKUPLIST is DBNull here and reads back as "" at 250. The image text is
        // kept as it is.
        dt.Rows.Add("Bubble", "Left", "TAG:Leak", "1", "TAG:Ack", "1", "Locations", DBNull.Value, "iVBORw0K");
        var prompts = new LeakPromptCollection();
        prompts.Add(new LeakPrompt(dt.Rows[0]));
        LeakPrompt prompt = prompts["Bubble"];
        Assert.Equal(("Left", "TAG:Leak", "TAG:Ack", "Locations", "", "iVBORw0K"), (prompt.Circuit, prompt.TriggerTag, prompt.ResponseTag, prompt.LocationLookupList, prompt.DescriptionLookupList, prompt.Image));
    }

    [Fact]
    public void PromptRequest_IsFoundByItsRequestsGuid()
    {
        // The request is built from raw HTTP request bytes, with null as its first argument.
        var request = new Request(null, Encoding.UTF8.GetBytes("GET /Prompt?Message=Hi HTTP/1.1"));
        var cycle = CycleFromRows(UseConfigurationFolder());
        cycle.Request = request;
        var prompts = new PromptRequestCollection();
        prompts.Add(new PromptRequest(request, cycle, DateTime.Now, request.GUID));
        // The prompt is stored under request.GUID but looked up with cycle.GUID, so the two must
        // match once the request is assigned at 258.
        Assert.Same(cycle, prompts[cycle.GUID].Cycle);
        // An unknown GUID returns null instead of throwing.
        Assert.Null(prompts[Guid.NewGuid().ToString()]);
    }

    [Fact]
    public void Notification_WithTheSameMessage_IsTheSameNotification()
    {
        // The HashSet lookups pass only if equality and hashing go by the message text.
        var shown = new HashSet<Notification> { new Notification("Door open") };
        Assert.Contains(new Notification("Door open"), shown);
        Assert.DoesNotContain(new Notification("Door closed"), shown);
    }
}
