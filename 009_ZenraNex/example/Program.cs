// The host's part for 009's plug-in host: builds the engine context, loads a plug-in folder, then
// changes a subscribed tag and calls a hook, and prints how the plug-ins reacted.
using System;
using System.IO;
using System.Threading;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.Components.Tags;
using LanvoVo;
using ZenraNex;

namespace ZenraNexExample
{
    /// <summary>
    /// Sets up a minimal tag list and engine context, loads plug-ins from a folder, then drives one
    /// tag change and one hook. It reports on the console and through the log, and exits with 0
    /// when plug-ins loaded or 1 when none did.
    /// </summary>
    public static class Program
    {
        // Usage: AlveZa.exe [plug-in folder (default: Plugins beside the exe)] [engine listener port (default 19336)]
        public static int Main(string[] args)
        {
            // The default folder is Plugins under the application base directory, so it does not
            // depend on the working directory.
            string folder = args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plugins");
            var taglist = new TagList();
            // Both groups start empty; only LINE gets a tag, Speed, which LineWatch subscribes to
            // as TAGGROUP::LINE::TAG::Speed.
            taglist.TagGroups.Add(new TagGroup("DATASERVTAGS", "", 0, ""));
            taglist.TagGroups.Add(new TagGroup("LINE", "", 0, ""));
            var speed = new Tag("Speed", "LINE", "", Tag.Tag_Type.Real, -1, "", 0f);
            taglist.TagGroups["LINE"].Tags.Add(speed);

            // Context is assigned before LoadPlugins runs. The listener port comes from the second
            // argument, and int.Parse throws on one that is not a number. The two Methods
            // callbacks only print what a plug-in asked for.
            PluginManager.Context = new EngineContext
            {
                StartTime = DateTime.Now,
                Log = Log.GetInstance(),
                BeltadorTaglist = taglist,
                BeltadorManualOperations = new SequenceCollection(),
                DrameLixs = new RestrictedCollection<Notification>(),
                LanvoVos = new CycleCollection(),
                BeltadorListener = new Listener { Port = args.Length > 1 ? int.Parse(args[1]) : 19336 },
                Methods = new EngineMethods
                {
                    IssueOperationRequest = (op, client) => Console.WriteLine($"Operation requested: {op.Name}"),
                    RequestWorkOrderOpen = name => Console.WriteLine($"Work order requested: {name}")
                }
            };

            bool loaded = PluginManager.LoadPlugins(folder);
            Console.WriteLine($"Loaded {folder}: {loaded}, plug-ins: {string.Join(", ", PluginManager.Plugins.ConvertAll(p => p.GetType().Name))}");
            // Even with nothing loaded the log is printed, so load errors still show, and the exit
            // code is 1.
            if (PluginManager.Plugins.Count == 0) return Report(1);

            speed.Value = 42f;
            // The loop below polls every 50 ms, for at most 5 s, until the first notification
            // appears, so a plug-in that reacts late is still reported.
            var wait = System.Diagnostics.Stopwatch.StartNew();
            while (PluginManager.Context.DrameLixs.Count == 0 && wait.ElapsedMilliseconds < 5000) Thread.Sleep(50);
            foreach (Notification n in PluginManager.Context.DrameLixs) Console.WriteLine($"Notification: {n.Message}");
            foreach (var plugin in PluginManager.Plugins)
            {
                Console.WriteLine($"{plugin.GetType().Name}: Changes = {plugin.GetValue<int>("Changes")}");
                // One ID has the OP- prefix and one does not, so LineWatch shows both outcomes.
                foreach (string op in new[] { "OP-7", "guest" })
                {
                    var (valid, message) = plugin.ValidateOperator(op);
                    Console.WriteLine($"ValidateOperator({op}): {valid} {message}");
                }
            }
            PluginManager.Exit();
            return Report(0);
        }

        /// <summary>
        /// Prints every log item, trimming the trailing space left when ErrorMessage is empty, then
        /// passes the exit code through unchanged.
        /// </summary>
        static int Report(int exitCode)
        {
            foreach (var item in Log.GetInstance().LogItems)
                Console.WriteLine($"  log [{item.Severity}] {item.Message} {item.ErrorMessage}".TrimEnd());
            return exitCode;
        }
    }
}
