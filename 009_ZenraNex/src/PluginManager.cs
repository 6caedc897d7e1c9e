/*
 * Loads plugins that subclass AbstractPlugin, from assemblies already in the app domain and from
 * C# source files compiled at run time with Roslyn, and runs each on its own background loop.
 * LoadPlugins drives the work: LoadPlugin calls Compile, which builds against the references from
 * ResolveReferences. TryGetPluginDataForType and InitializePlugin then create the instance, add it
 * to the shared Plugins list and start its loop under SafePluginRuntimeInvoke. Tag value changes
 * arrive through the static Tag.ValueChanged event and are passed to subscribed plugins on
 * separate tasks. Context should be set before loading, because InitializePlugin reads its tag
 * list and gives it to each plugin.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using ZenraNex.Costura;
using LanvoVo;
using AlveZa;
using AlveZa.Components.Tags;
using BeltadorMessaging;
using DorsaTia;
using CytaLio;
using MelmeRel;
using TormeMex;
using IxvoNix;
using Exception = System.Exception;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Emit;

namespace ZenraNex
{
    /// <summary>
    /// Read per plugin by SafePluginRuntimeInvoke when its loop throws. High halts the plugin at
    /// the first error, Infrequent halts it only when two errors fall within 2 seconds, and None
    /// leaves it running.
    /// </summary>
    public enum ErrorSeverity
    {
        High, Infrequent, None
    }
    public static class PluginManager
    {
        public static EngineContext Context { get; set; }
        public static List<AbstractPlugin> Plugins { get; set; }
        /// <summary>
        /// Cancelled by Exit. Each plugin loop runs on its own CancelTokenSource token instead and
        /// stops through TaskCancelled.
        /// </summary>
        public static CancellationTokenSource PluginCancelationSource { get; }
        /// <summary>
        /// Holds each assembly produced by Compile so that LoadPlugins does not scan it as an
        /// already-loaded plugin host. Every access locks on the set itself.
        /// </summary>
        private static readonly HashSet<Assembly> CompiledAssemblies = new HashSet<Assembly>();

        static PluginManager()
        {
            // Loading these two assemblies up front puts them in the app domain, which makes them
            // part of the references ResolveReferences gives to compiled plugins.
            Assembly.Load(new AssemblyName("Newtonsoft.Json"));
            Assembly.Load(new AssemblyName("Oracle.ManagedDataAccess"));
            Plugins = new List<AbstractPlugin>();
            PluginCancelationSource = new CancellationTokenSource();

            // Subscribed once per process, when the class is first used.
            Tag.ValueChanged += Tag_ValueChanged;
        }

        /// <summary>
        /// Stops and clears the plugin list, then starts every AbstractPlugin subclass already loaded
        /// but not compiled from a script, then compiles each *.cs directly in the directory. A
        /// failure marks the result false but loading continues. Only an exception stops it.
        /// </summary>
        public static bool LoadPlugins(string directory)
        {
            try
            {
                if (Context == null)
                {
                    // Creating the MessageDisplay reports the missing context, and loading then
                    // carries on.
                    new MessageDisplay("FATAL ERROR, CANNOT LOAD ENGINE CONTEXT!", Theme.Themes.Caution);
                }

                foreach (AbstractPlugin oldPlugin in Plugins)
                {
                    // Setting TaskCancelled lets each old loop finish its current pass and exit.
                    // The old plugins are removed from the list at once and are not awaited.
                    oldPlugin.TaskCancelled = true;
                }
                Plugins.Clear();
                // This flag only ever moves from true to false, so one failed plugin makes the
                // whole call return false.
                bool success = true;

                // Assemblies compiled by an earlier call stay loaded in the domain, so they are
                // skipped here and their source files are compiled again below.
                foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
                {
                    lock (CompiledAssemblies)
                    {
                        if (CompiledAssemblies.Contains(assembly))
                        {
                            continue;
                        }
                    }
                    // Types that cannot load (under Mono, those built on WPF) are passed over and
                    // the rest of the assembly is still scanned.
                    foreach (Type type in LoadableTypes(assembly))
                    {
                        if (type.IsClass && type.IsSubclassOf(typeof(AbstractPlugin)))
                        {
                            PluginData data;
                            // A subclass with no PluginData attribute is counted as a failure, but
                            // the scan goes on.
                            if (!TryGetPluginDataForType(type, out data))
                            {
                                Context?.Log.AddLogItem(
                                    string.Format("Plugin '{0}' failed to load", type),
                                    LogItem.BeltadorEvents.PLUG, "Plugin defined without a PluginData attribute", "", LogLevel.Warning);
                                success = false;
                                continue;
                            }

                            // The host assembly's path is recorded as the plugin's Filename.
                            if (!InitializePlugin(type, data, assembly.Location))
                            {
                                success = false;
                            }
                        }
                    }
                }

                // Only the top level of the directory is searched. Every file is compiled afresh
                // on each call, so a reload produces a new assembly for each file.
                foreach (string file in Directory.GetFiles(directory, "*.cs"))
                {
                    if (!LoadPlugin(Path.GetFullPath(file)))
                    {
                        success = false;
                    }
                }

                return success;
            }
            catch (ReflectionTypeLoadException exc)
            {
                // Gathers every loader exception message, plus the fusion log for a missing file,
                // into one detail text for the log entry.
                StringBuilder sb = new StringBuilder();
                foreach (Exception exSub in exc.LoaderExceptions)
                {
                    sb.AppendLine(exSub.Message);
                    FileNotFoundException exFileNotFound = exSub as FileNotFoundException;
                    if (exFileNotFound != null)
                    {
                        if (!string.IsNullOrEmpty(exFileNotFound.FusionLog))
                        {
                            sb.AppendLine("Fusion Log:");
                            sb.AppendLine(exFileNotFound.FusionLog);
                        }
                    }
                    sb.AppendLine();
                }
                Context.Log.AddLogItem("Failed to load plugins - Assembly Type Issue", LogItem.BeltadorEvents.PLUG, sb.ToString(),
                    exc.StackTrace, LogLevel.Warning);
                return false;
            }
            catch (Exception exc)
            {
                Context.Log.AddLogItem("Failed to load plugins", LogItem.BeltadorEvents.PLUG, exc.Message, exc.StackTrace, LogLevel.Warning);
                return false;
            }
        }

        static IEnumerable<Type> LoadableTypes(Assembly assembly)
        {
            // When only some types load, the types that did load are returned; null entries in
            // exc.Types mark the ones that failed.
            try { return assembly.GetTypes(); }
            catch (ReflectionTypeLoadException exc) { return exc.Types.Where(t => t != null); }
        }

        public static bool LoadPlugin(string filename)
        {
            AbstractPlugin plugin;
            PluginData pluginData;
            List<Diagnostic> diagnostics;
            // Convenience overload that discards the plugin, its data and the diagnostics.
            return LoadPlugin(filename, out plugin, out pluginData, out diagnostics);
        }

        public static bool LoadPlugin(string filename, out AbstractPlugin plugin, out PluginData pluginData, out List<Diagnostic> diagnostics)
        {
            plugin = null;
            pluginData = null;
            diagnostics = new List<Diagnostic>();

            Assembly assembly;
            if (Compile(filename, out assembly, out diagnostics))
            {
                // The first class that passes the checks and initializes ends the search with
                // true, so any later plugin classes in the same file are not started.
                foreach (Type type in assembly.GetTypes())
                {
                    if (type.IsClass && type.IsSubclassOf(typeof(AbstractPlugin)))
                    {
                        if (!TryGetPluginDataForType(type, out pluginData))
                        {
                            Context?.Log.AddLogItem(
                                    string.Format("Plugin '{0}' failed to load", filename),
                                    LogItem.BeltadorEvents.PLUG, "Plugin defined without a PluginData attribute", "", LogLevel.Warning);
                            continue;
                        }

                        // An empty token skips this check. Otherwise the decrypted token must
                        // equal the locally generated serial. A mismatch rejects the whole file at
                        // once, without trying any other class in it.
                        if (!string.IsNullOrEmpty(pluginData.SecurityToken))
                        {
                            var output = "";
                            string newSerial = SecurityManager.GenerateLocalSerial(ref output);

                            string Decrypted = SecurityManager.Decrypt(pluginData.SecurityToken);
                            if (!newSerial.Equals(Decrypted))
                            {
                                Context?.Log.AddLogItem(string.Format("Error: Plugin '{0}' failed security check against token", filename), LogItem.BeltadorEvents.SECU,
                                                                        "Plugin's SecurityToken did not match against the system.", "", LogLevel.Warning);
                                return false;
                            }
                        }

                        if (InitializePlugin(type, pluginData, filename))
                        {
                            return true;
                        }
                    }
                }
                // Reached when the loop ends without any class initializing.
                Context?.Log.AddLogItem(
                    string.Format("Plugin '{0} failed to load", filename),
                    LogItem.BeltadorEvents.PLUG, "Plugin does not contain an AbstractPlugin subclass", "", LogLevel.Warning);
                return false;
            }
            else
            {
                // The log detail lists every diagnostic, one line each, via FormatDiagnostics.
                Context?.Log.AddLogItem(
                    string.Format("Plugin '{0} failed to compile", filename),
                    LogItem.BeltadorEvents.PLUG, FormatDiagnostics(filename, diagnostics), "", LogLevel.Warning);
                return false;
            }
        }

        public static bool InitializePlugin(Type type, PluginData pluginData, string filename)
        {
            try
            {
                AbstractPlugin plugin;
                // CreateInstance needs a public parameterless constructor. An exception thrown by
                // the constructor arrives wrapped, and the catch below unwraps one level of it.
                if ((plugin = Activator.CreateInstance(type) as AbstractPlugin) != null)
                {
                    // A subscribed tag missing from the tag list is only logged at Debug level;
                    // the plugin still loads.
                    if (plugin.SubscribedTagNames != null)
                    {
                        foreach (string tagName in plugin.SubscribedTagNames)
                        {
                            if (Context.BeltadorTaglist.Tag(tagName) == null)
                            {
                                Context.Log.AddLogItem(
                                        string.Format("{0} referenced tag: {1}, which does not currently exist in the tag list!",
                                                      pluginData?.Name ?? filename, tagName), LogItem.BeltadorEvents.TAGS, LogLevel.Debug);
                            }
                        }
                    }

                    // Context and Filename are set before the loop starts, so LoopTask can use
                    // them from its first call.
                    plugin.Context = Context;
                    plugin.Filename = filename;
                    Plugins.Add(plugin);

                    // LoopTask returns a delay in milliseconds: 500 waits half a second before the
                    // next call, 0 calls again at once, and a negative value ends the loop. The
                    // token only stops the task from starting if it is already cancelled; inside
                    // the loop only TaskCancelled is checked.
                    plugin.TrackedTask = Task.Run(() =>
                    {
                        while (!plugin.TaskCancelled)
                        {
                            SafePluginRuntimeInvoke(plugin, () =>
                            {
                                int delay = plugin.LoopTask();
                                if (delay < 0)
                                {
                                    plugin.TaskCancelled = true;
                                }
                                else
                                {
                                    Thread.Sleep(delay);
                                }
                            });
                        }
                    }, plugin.CancelTokenSource.Token);
                }

                Context?.Log.AddLogItem(
                                    string.Format("Plugin '{0}' loaded", pluginData.Name),
                                    LogItem.BeltadorEvents.PLUG, LogLevel.Warning);

                return true;
            }
            catch (Exception exc)
            {
                // Unwraps one level, so the log shows the constructor's own exception rather than
                // the reflection wrapper.
                if (exc.InnerException != null)
                {
                    exc = exc.InnerException;
                }

                Context?.Log.AddLogItem(
                                    string.Format("Plugin '{0}' failed to load", pluginData.Name),
                                    LogItem.BeltadorEvents.PLUG, exc.Message, exc.StackTrace, LogLevel.Warning);
            }

            return false;
        }

        public static bool Compile(string filename, out Assembly assembly, out List<Diagnostic> diagnostics)
        {
            assembly = null;
            diagnostics = new List<Diagnostic>();

            // Builds a DLL with unsafe code allowed, parsed as C# 11.
            CSharpCompilationOptions compilationOptions = new CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary)
                .WithAllowUnsafe(true);

            string assemblyName = Path.GetFileNameWithoutExtension(filename);

            SyntaxTree syntaxTree = CSharpSyntaxTree.ParseText(
                File.ReadAllText(filename), CSharpParseOptions.Default.WithLanguageVersion(LanguageVersion.CSharp11));

            Compilation compilation =
                CSharpCompilation.Create($"{assemblyName}_{DateTime.Now.ToFileTime()}")
                    .AddSyntaxTrees(new[] { syntaxTree })
                    .WithOptions(compilationOptions)
                    .WithReferences(ResolveReferences());

            using (MemoryStream dllStream = new MemoryStream())
            {
                using (MemoryStream pdbStream = new MemoryStream())
                {
                    EmitResult result = compilation.Emit(dllStream, pdbStream);
                    // Diagnostics are kept whether or not the emit succeeds, so callers can report
                    // warnings as well as errors.
                    diagnostics.AddRange(result.Diagnostics);

                    if (result.Success)
                    {
                        dllStream.Seek(0, SeekOrigin.Begin);
                        pdbStream.Seek(0, SeekOrigin.Begin);
                        // Loading from byte arrays attaches the debug symbols but leaves Location
                        // empty. ResolveReferences therefore references such an assembly only if a
                        // matching Costura resource exists.
                        assembly = Assembly.Load(dllStream.ToArray(), pdbStream.ToArray());
                        lock (CompiledAssemblies)
                        {
                            CompiledAssemblies.Add(assembly);
                        }

                        // GetTypes forces every type to load now. A load failure surfaces here as
                        // ReflectionTypeLoadException, which LoadPlugins catches and logs.
                        assembly.GetTypes();
                        return true;
                    }
                }
            }
            return false;
        }

        public static void TagChanged(Tag tag, object previousValue)
        {
            // Plugins are matched by an exact, case-sensitive compare of tag.FullName. Each
            // handler runs on its own task, so handlers for one change can run concurrently and in
            // any order, and their errors are logged to the plugin.
            Plugins.FindAll(p => p.SubscribedTagNames != null && Array.IndexOf(p.SubscribedTagNames, tag.FullName) >= 0)
                    .ForEach(p =>
                    {
                        try
                        {
                            Task.Run(() =>
                            {
                                try
                                {
                                    p.OnTagChanged(tag, previousValue);
                                }
                                catch (Exception ex)
                                {
                                    p.AddLogItem("PLUGIN TAG ERROR: " + ex.Message, LogLevel.Error);
                                }
                            });
                        }
                        catch (Exception ex)
                        {
                            p.AddLogItem("PLUGIN TAG ERROR: " + ex.Message, LogLevel.Error);
                        }
                    });
        }

        public static void Exit()
        {
            // Only cancels the shared source; running plugin loops are not touched here.
            PluginCancelationSource.Cancel();
        }

        static void Tag_ValueChanged(object sender, EventArgs e)
        {
            // A null argument is ignored. Any non-null argument must be a TagEventArgs, or the
            // cast throws.
            if (e != null)
            {
                TagEventArgs tagArgs = (TagEventArgs)e;
                PluginManager.TagChanged(tagArgs.Tag, tagArgs.Previous);
            }
        }

        /// <summary>
        /// References every loaded, non-dynamic assembly plus AlveZa. An assembly with no
        /// file on disk is taken from Costura resources. One found in neither place is left out,
        /// and plugin code using it then fails to compile.
        /// </summary>
        static List<MetadataReference> ResolveReferences()
        {
            List<MetadataReference> lstReferences = new List<MetadataReference>();

            List<Assembly> currentAssemblies = AppDomain.CurrentDomain.GetAssemblies().ToList();
            // Loading AlveZa by name makes sure it is referenced even when it is not yet in the
            // app domain.
            currentAssemblies.Add(Assembly.Load(new AssemblyName("AlveZa")));
            foreach (Assembly asm in currentAssemblies)
            {
                string name = asm.GetName().Name;
                // Dynamic assemblies have no image that could be referenced.
                if (!asm.IsDynamic)
                {
                    try
                    {
                        // Reading Location sits inside try because it can throw. An empty Location
                        // fails the File.Exists check and falls through to the Costura lookup.
                        string location = asm.Location;
                        if (File.Exists(location))
                        {
                            lstReferences.Add(MetadataReference.CreateFromFile(location));
                            continue;
                        }
                    }
                    catch
                    {
                    }

                    // The simple name is lowercased before the lookup: "AlveZa" becomes resource
                    // "costura.alveza.dll.compressed".
                    byte[] asmBytes = CosturaAssemblyExtractor.GetBytes(name.ToLower());
                    if (asmBytes != null)
                    {
                        // from costura
                        lstReferences.Add(MetadataReference.CreateFromImage(asmBytes));
                    }
                }
            }
            return lstReferences;
        }
        public static string FormatDiagnostics(string filename, List<Diagnostic> diagnostics)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var diagnostic in diagnostics)
            {
                // Each diagnostic becomes one line prefixed with the source file path.
                sb.AppendLine($"{filename} {diagnostic.ToString()}");
            }
            return sb.ToString();
        }

        /// <summary>
        /// Logs every error and then applies the plugin's Severity. The Infrequent case compares
        /// with plugin.LastError, the time of the plugin's previous error.
        /// </summary>
        public static void SafePluginRuntimeInvoke(AbstractPlugin plugin, Action action)
        {
            try
            {
                action();
            }
            catch (Exception exc)
            {
                plugin.AddLogItem("ERROR: " + exc.Message, LogLevel.Error);
                switch (plugin.Severity)
                {
                    case ErrorSeverity.High:
                        NotifyAllClients("Plugin: " + plugin.GetType().Name + " Critical Error, Halted, report immediately.");
                        plugin.TaskCancelled = true;
                        break;
                    case ErrorSeverity.Infrequent:
                        // Example: errors 1.5 seconds apart halt the plugin, while errors 3
                        // seconds apart do not.
                        if ((DateTime.Now - plugin.LastError).TotalSeconds < 2)
                        {
                            NotifyAllClients("Plugin: " + plugin.GetType().Name + " (Frequent) Critical Error, Halted, report immediately.");
                            plugin.TaskCancelled = true;
                        }
                        break;
                    case ErrorSeverity.None:
                    default:
                        break;
                }
                // LastError is updated after the check, so the next comparison uses the time of
                // this error.
                plugin.LastError = DateTime.Now;
            }
        }

        public static bool TryGetPluginDataForType(Type type, out PluginData pluginData)
        {
            // Attribute.GetCustomAttributes also returns PluginData inherited from base classes.
            // When there are several, the first one is used.
            PluginData[] attributes = Attribute.GetCustomAttributes(type, typeof(PluginData)) as PluginData[];
            if (attributes == null || attributes.Length == 0)
            {
                pluginData = null;
                return false;
            }

            pluginData = attributes.First();
            return true;
        }

        public static string NotifyAllClients(string sMessage)
        {
            if (Context == null)
            {
                // Without a Context the message is thrown as an exception instead. Raised from
                // SafePluginRuntimeInvoke's catch block, it escapes before TaskCancelled is set
                // and ends the plugin's loop task.
                throw new Exception(sMessage);
            }

            Context?.Log.AddLogItem("Adding notification message: '" + sMessage + "'", LogItem.BeltadorEvents.CYCL, LogLevel.Warning);
            // Adds the notification to DrameLixs and returns the same text to the caller.
            Context?.DrameLixs.Add(new Notification(sMessage));
            return sMessage;
        }
    }
}
