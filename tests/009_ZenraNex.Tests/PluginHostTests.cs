/*
 * Tests the plugin host. Each test gets a fresh script folder and a new EngineContext, set as
 * PluginManager.Context, over a two-group tag list; that context records each operation request in
 * a queue. One EngineStandIn.Engine, started once from copied sample data, listens on the port
 * every context's listener uses. Tests compile and load scripts from the folder, or start plugins
 * built into this assembly through Started. They then check loop running, security rejection,
 * tag-change delivery, error policies, operator prompts, environment updates, configuration files,
 * folder watching and extraction of a Costura-packed library.
 */
using System;
using System.Collections.Concurrent;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.Components.Tags;
using LanvoVo;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using ZenraNex;
using ZenraNex.Costura;
using Xunit;

[PluginData(Name = "Probe", Author = "Tests", Description = "Records the line speed changes it is handed")]
public class Probe : AbstractPlugin
{
    /// <summary>
    /// Subscribes to the LINE group's Speed tag only, so changes to Mode never reach this plugin.
    /// </summary>
    public override string[] SubscribedTagNames { get; set; } = { "TAGGROUP::LINE::TAG::Speed" };
    public readonly BlockingCollection<string> Changes = new BlockingCollection<string>();
    /// <summary>
    /// Records each change as name, previous value and new value in a blocking collection, so tests
    /// can wait on it with a timeout.
    /// </summary>
    public override void OnTagChanged(Tag tag, object previousValue) => Changes.Add($"{tag.Name} {previousValue} -> {tag.Value}");
}

public class ProbeSettings : AbstractPluginConfiguration
{
    /// <summary>
    /// The name given to base becomes the file name, Probe.xml under Scripts/Config, in the
    /// configuration test.
    /// </summary>
    public ProbeSettings() : base("Probe") { }
    public int Limit;
    public string Station { get; set; }
}

// The host's part, as the engine does it: one EngineContext over a tag list, and the engine stand-in as its listener.
public class PluginHostTests : IDisposable
{
    /// <summary>
    /// Each loop adds one to Loops and returns 10 to run again while Loops is below 3. At 3 it
    /// returns -1 to stop, so the loop runs exactly three times.
    /// </summary>
    const string Counter = "using ZenraNex;\n[PluginData(Name = \"Counter\", Author = \"Tests\", Description = \"Loops three times\")]\n" +
        "public class Counter : AbstractPlugin { public override int LoopTask() { SetValue(\"Loops\", GetValue<int>(\"Loops\") + 1); return GetValue<int>(\"Loops\") < 3 ? 10 : -1; } }";
    /// <summary>
    /// Static initialisers run in textual order, so EngineData is set before StartEngine reads it.
    /// One engine with its own temp copy of the data serves every test in the class.
    /// </summary>
    static readonly string EngineData = Path.Combine(Path.GetTempPath(), "ZenraNexEngine_" + Guid.NewGuid().ToString("N"));
    static readonly int EnginePort = StartEngine();
    /// <summary>
    /// Each test instance gets its own folder, which Dispose deletes.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "ZenraNex_" + Guid.NewGuid().ToString("N"));
    readonly EngineContext context;
    readonly ConcurrentQueue<Operation> issued = new ConcurrentQueue<Operation>();

    static int StartEngine()
    {
        string sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData");
        foreach (string f in Directory.GetFiles(sample, "*", SearchOption.AllDirectories))
        {
            // Rebuilds each file's path relative to SampleData under EngineData. The +1 skips the
            // separator after the folder name.
            string copy = Path.Combine(EngineData, f.Substring(sample.Length + 1));
            Directory.CreateDirectory(Path.GetDirectoryName(copy));
            File.Copy(f, copy);
        }
        // The port Listen returns becomes EnginePort, which every context's listener is given.
        return new EngineStandIn.Engine(EngineData).Listen(0);
    }

    public PluginHostTests()
    {
        Directory.CreateDirectory(dir);
        var tags = new TagList();
        // The prompt tests look up their result tags in this group.
        tags.TagGroups.Add(new TagGroup("DATASERVTAGS", "", 0, ""));
        tags.TagGroups.Add(new TagGroup("LINE", "", 0, ""));
        tags.TagGroups["LINE"].Tags.Add(new Tag("Speed", "LINE", "", Tag.Tag_Type.Real, -1, "", 0f));
        tags.TagGroups["LINE"].Tags.Add(new Tag("Mode", "LINE", "", Tag.Tag_Type.Real, -1, "", 0f));
        // Context is a static on PluginManager, so each new test instance replaces it.
        // IssueOperationRequest records every operation for the image test, and other tests swap
        // it out.
        PluginManager.Context = context = new EngineContext
        {
            Log = Log.GetInstance(), BeltadorTaglist = tags, BeltadorManualOperations = new SequenceCollection(),
            DrameLixs = new RestrictedCollection<Notification>(), LanvoVos = new CycleCollection(),
            BeltadorListener = new Listener { Port = EnginePort },
            Methods = new EngineMethods { IssueOperationRequest = (op, client) => issued.Enqueue(op) }
        };
    }

    public void Dispose() => Directory.Delete(dir, true);

    static T Started<T>() where T : AbstractPlugin
    {
        // Reads the PluginData attribute and initialises the plugin, then assumes the new plugin
        // was appended last to PluginManager.Plugins.
        Assert.True(PluginManager.TryGetPluginDataForType(typeof(T), out PluginData data));
        Assert.True(PluginManager.InitializePlugin(typeof(T), data, typeof(T).Name));
        return (T)PluginManager.Plugins.Last();
    }

    [Fact]
    public void LoadPlugins_CompilesEachScriptAndRunsItsLoopUntilItStops()
    {
        File.WriteAllText(Path.Combine(dir, "Counter.cs"), Counter);
        Assert.True(PluginManager.LoadPlugins(dir));
        var counter = PluginManager.Plugins.Single(p => p.GetType().Name == "Counter");
        // TrackedTask completes once LoopTask returns -1; the wait allows up to 10 s, and Loops
        // then reads 3.
        Assert.True(counter.TrackedTask.Wait(10000));
        Assert.Equal(3, counter.GetValue<int>("Loops"));
    }

    [Fact]
    public void LoadPlugins_Again_StopsTheOldLoopsAndRunsEachScriptOnce()
    {
        File.WriteAllText(Path.Combine(dir, "Ticker.cs"), "using ZenraNex;\n[PluginData(Name = \"Ticker\", Author = \"Tests\", Description = \"Loops until stopped\")]\n" +
            "public class Ticker : AbstractPlugin { public override int LoopTask() => 10; }");
        Assert.True(PluginManager.LoadPlugins(dir));
        var first = PluginManager.Plugins.Single(p => p.GetType().Name == "Ticker");
        // Reloading the same folder ends the first Ticker's task, and Single shows that only one
        // Ticker is listed afterwards.
        Assert.True(PluginManager.LoadPlugins(dir));
        var second = PluginManager.Plugins.Single(p => p.GetType().Name == "Ticker");
        Assert.True(first.TrackedTask.Wait(10000));
        Assert.False(second.TrackedTask.Wait(200));
        // The second Ticker loops until stopped, so the test cancels it here to leave no running
        // task behind.
        second.TaskCancelled = true;
    }

    [Fact]
    public void LoadPlugin_RejectsATokenNotIssuedForThisMachine()
    {
        string file = Path.Combine(dir, "Locked.cs");
        File.WriteAllText(file, "using ZenraNex;\n[PluginData(Name = \"Locked\", Author = \"Tests\", Description = \"Licensed\", SecurityToken = \"bm90LWlzc3VlZA==\")]\npublic class Locked : AbstractPlugin { }");
        // The attribute's token is not valid for this machine, so loading fails, nothing is added
        // and the log names the file.
        Assert.False(PluginManager.LoadPlugin(file));
        Assert.DoesNotContain(PluginManager.Plugins, p => p.GetType().Name == "Locked");
        Assert.Contains(Log.GetInstance().LogItems, i => i.Message.Contains("failed security check") && i.Message.Contains(file));
    }

    [Fact]
    public void TagChange_ReachesOnlyThePluginsSubscribedToThatTag()
    {
        var probe = Started<Probe>();
        // Mode changes first, but only the Speed change is taken, and it shows 0 before and 5
        // after. A second take times out after 300 ms.
        context.BeltadorTaglist.Tag("LINE", "Mode").Value = 2f;
        context.BeltadorTaglist.Tag("LINE", "Speed").Value = 5f;
        Assert.True(probe.Changes.TryTake(out string change, 5000));
        Assert.Equal("Speed 0 -> 5", change);
        Assert.False(probe.Changes.TryTake(out _, 300));
    }

    [Fact]
    public void ErrorPolicy_HighHaltsAtOnce_InfrequentOnASecondErrorWithin2s_NoneNever()
    {
        Action fail = () => throw new InvalidOperationException("boom");
        var high = new Probe { Severity = ErrorSeverity.High };
        var infrequent = new Probe { Severity = ErrorSeverity.Infrequent };
        var none = new Probe { Severity = ErrorSeverity.None };
        // On the first failure, High is cancelled at once; Infrequent and None keep running.
        foreach (var p in new[] { high, infrequent, none }) PluginManager.SafePluginRuntimeInvoke(p, fail);
        Assert.Equal(new[] { true, false, false }, new[] { high.TaskCancelled, infrequent.TaskCancelled, none.TaskCancelled });
        // Infrequent's second error comes within 2 s and cancels it; None still runs. The context
        // holds two notifications after the five failures.
        foreach (var p in new[] { infrequent, none }) PluginManager.SafePluginRuntimeInvoke(p, fail);
        Assert.Equal(new[] { true, false }, new[] { infrequent.TaskCancelled, none.TaskCancelled });
        Assert.Equal(2, context.DrameLixs.Count);
    }

    [Fact]
    public void PromptForUserInput_IssuesThePromptAndReturnsTheAnswerWrittenToTheResultTag()
    {
        var probe = Started<Probe>();
        const string result = "TAGGROUP::DATASERVTAGS::TAG::PluginPromptResult";
        // Answers as the operator would by writing into the result tag. The prompt returns that
        // text, and afterwards the result tag is set back to -1.
        context.Methods.IssueOperationRequest = (op, client) => context.BeltadorTaglist.Tag(result).Value = op.Name + ": Blue";
        Assert.Equal("PluginPrompt: Blue", probe.PromptForUserInput("Colour?", "Colour"));
        Assert.Equal(new[] { "PluginPrompt", "PluginPromptWrite" },
            context.BeltadorManualOperations["PluginSequence"].Operations.Cast<Operation>().Select(o => o.Name));
        Assert.Equal("-1", context.BeltadorTaglist.Tag(result).Value);
    }

    [Fact]
    public void PromptForUserInput_AfterAPlainPrompt_WritesTheOperatorsValue()
    {
        var probe = Started<Probe>();
        // The operator answers Blue; the spawned write copies its source, the field Value or the literal 1.
        context.Methods.IssueOperationRequest = (op, client) =>
        {
            var write = context.BeltadorManualOperations["PluginSequence"].Operations["PluginPromptWrite"].OperationFields[0];
            context.BeltadorTaglist.Tag(write.Destination).Value = write.Source == "Value" ? "Blue" : "1";
        };
        // A plain prompt gets the literal 1. The next prompt names a field, so its write's Source
        // is Value and the operator's Blue comes back.
        Assert.Equal("1", probe.PromptForUserInput("Ready?"));
        Assert.Equal("Blue", probe.PromptForUserInput("Colour?", "Colour"));
    }

    [Fact]
    public void PromptForManyInputs_ReturnsTheAnswers_OnlyThePromptFollowsTheTriggerTag()
    {
        var probe = Started<Probe>();
        context.Methods.IssueOperationRequest = (op, client) =>
        {
            // Each answer comes from an indexed result tag, _0 and _1 for the two fields, and is
            // returned in field order.
            context.BeltadorTaglist.Tag("TAGGROUP::DATASERVTAGS::TAG::PluginPromptManyResult_0").Value = "Blue";
            context.BeltadorTaglist.Tag("TAGGROUP::DATASERVTAGS::TAG::PluginPromptManyResult_1").Value = "7";
        };
        Assert.Equal(new[] { "Blue", "7" }, probe.PromptForManyInputs("Colour and size?", new[] { "Colour", "Size" }));
        // The write runs as the prompt's spawn, once the operator has answered.
        Assert.Equal(new[] { "PluginPromptMany" }, context.BeltadorManualOperations["PluginSequenceMany_2"].Operations.Cast<Operation>()
            .Where(o => o.TriggerType == Operation.TriggerTypes.PLCValue).Select(o => o.Name));
    }

    [Fact]
    public void ShowImageToUser_IssuesADisplayOperationForTheImage()
    {
        var probe = Started<Probe>();
        // Images are shown through IssueOperationRequest, so the recorded operation carries the
        // quoted path after IMAGEPATH:: with direction HMI.
        Assert.True(probe.ShowImageToUser("Check the seal", "/img/seal.png", false));
        Assert.True(issued.TryDequeue(out Operation op));
        Assert.Equal(("IMAGEPATH::\"/img/seal.png\"", OperationField.OperationFieldDirection.HMI), (op.OperationFields[0].Source, op.OperationFields[0].Direction));
        Assert.NotNull(context.BeltadorManualOperations["PluginImageSequence"]);
    }

    [Fact]
    public void ShowQuickPrompt_AsksTheHostAndComparesTheAnswer()
    {
        var probe = Started<Probe>();
        var cycles = new DataTable();
        foreach (string c in new[] { "Name", "StringModeTag", "NumericModeTag", "BarcodePermissionTag", "StartCycleIdentity" }) cycles.Columns.Add(c);
        // Adds one cycle named Leak; the prompt stubs answer according to the cycle name and
        // prompt type they receive.
        context.LanvoVos.Add(new Cycle(cycles.Rows.Add("Leak", "", "", "", ""), new DataRow[0], null, null));
        context.Methods.ShowUserPrompt = (request, cycle, message, type) => Task.FromResult(new PromptRequest(request, cycle, DateTime.Now, request.GUID)
            { Answer = cycle.Name == "Leak" && type == Prompt.PromptTypes.YesNo ? DialogResult.Yes : DialogResult.No });
        // The first stub answers Yes only for Leak with a YesNo prompt. The call with defaults
        // asks OK/Cancel and gets No, so it returns false.
        Assert.True(probe.ShowQuickPrompt("Proceed?", Prompt.PromptTypes.YesNo).Result);
        Assert.False(probe.ShowQuickPrompt("Proceed?").Result);
        // With its defaults (an OK/Cancel prompt, Yes expected) the operator's OK is a yes.
        context.Methods.ShowUserPrompt = (request, cycle, message, type) => Task.FromResult(new PromptRequest(request, cycle, DateTime.Now, request.GUID)
            { Answer = type == Prompt.PromptTypes.OK_CANCEL ? DialogResult.OK : DialogResult.Cancel });
        // This stub answers OK to an OK/Cancel prompt, which now counts as yes.
        Assert.True(probe.ShowQuickPrompt("Proceed?").Result);
    }

    [Fact]
    public void UpdateEnvironmentItem_SucceedsOnlyForAnItemTheEngineHolds()
    {
        var probe = Started<Probe>();
        // ControlHMI is an item the engine holds, so the update succeeds; an unknown name returns
        // false.
        Assert.True(probe.UpdateEnvironmentItem("ControlHMI", "Off"));
        Assert.False(probe.UpdateEnvironmentItem("NoSuchItem", 1));
    }

    [Fact]
    public void Configuration_SavesUnderScriptsConfigAndLoadsBack()
    {
        // Save writes both the field and the property, and a fresh instance's Load restores both.
        new ProbeSettings { Limit = 7, Station = "S1" }.Save();
        Assert.True(File.Exists(Path.Combine(AlveZa.Global.Configuration.ConfigurationDataPath, "Scripts/Config/Probe.xml")));
        var loaded = new ProbeSettings();
        loaded.Load();
        Assert.Equal((7, "S1"), (loaded.Limit, loaded.Station));
    }

    [Fact]
    public void PluginFormContext_LoadsTheFolderAndFollowsFilesAddedAndRemoved()
    {
        string file = Path.Combine(dir, "Counter.cs");
        File.WriteAllText(file, Counter);
        var form = new PluginFormContext(dir);
        var added = new BlockingCollection<string>();
        var removed = new BlockingCollection<string>();
        form.PluginAdded += (s, f) => added.Add(Path.GetFileName(f));
        form.PluginRemoved += (s, f) => removed.Add(Path.GetFileName(f));
        form.Load();
        Assert.Equal("Counter", form.GetPluginDataFromFilename(file).Name);
        File.WriteAllText(Path.Combine(dir, "New.cs"), "");
        File.Delete(file);
        // The first Take has no timeout and expects Counter.cs from Load; the watcher's New.cs
        // comes second.
        Assert.Equal(new[] { "Counter.cs", "New.cs" }, new[] { added.Take(), added.TryTake(out string next, 5000) ? next : null });
        Assert.True(removed.TryTake(out string removedFile, 5000));
        Assert.Equal("Counter.cs", removedFile);
    }

    [Fact]
    public void CosturaExtractor_InflatesALibraryEmbeddedInTheEntryAssembly()
    {
        // Packs this test assembly's own file so the extracted bytes can be compared with the
        // original.
        byte[] library = File.ReadAllBytes(typeof(Probe).Assembly.Location);
        var packed = new MemoryStream();
        // leaveOpen keeps packed usable after the deflate stream is disposed, which flushes the
        // compressed data.
        using (var deflate = new DeflateStream(packed, CompressionMode.Compress, true)) deflate.Write(library, 0, library.Length);
        // Compiles a console host whose Main extracts probe and passes the bytes back through
        // AppDomain data.
        var host = CSharpCompilation.Create("PackedHost",
            new[] { CSharpSyntaxTree.ParseText("public static class P { public static void Main() { System.AppDomain.CurrentDomain.SetData(\"bytes\", ZenraNex.Costura.CosturaAssemblyExtractor.GetBytes(\"probe\")); } }") },
            new[] { typeof(object), typeof(CosturaAssemblyExtractor) }.Select(t => MetadataReference.CreateFromFile(t.Assembly.Location)),
            new CSharpCompilationOptions(OutputKind.ConsoleApplication));
        string exe = Path.Combine(dir, "PackedHost.exe");
        using (var stream = File.Create(exe))
            Assert.True(host.Emit(stream, manifestResources: new[] { new ResourceDescription("costura.probe.dll.compressed", () => new MemoryStream(packed.ToArray()), true) }).Success);
        // Running in a separate domain makes PackedHost.exe the entry assembly there, and the
        // domain is unloaded afterwards.
        var domain = AppDomain.CreateDomain("PackedHost", null, AppDomain.CurrentDomain.SetupInformation);
        domain.ExecuteAssembly(exe);
        Assert.Equal(library, (byte[])domain.GetData("bytes"));
        AppDomain.Unload(domain);
    }
}
