/*
 * Keeps a thread-safe registry of C# plugin source files in one folder, keyed by full path, each
 * holding a load flag, plugin data and plugin instance. Load starts a watcher on *.cs files and
 * then compiles each existing file through PluginManager.LoadPlugin, while watcher events only add
 * placeholders, remove entries or move them to a new key without compiling. Registry changes raise
 * PluginAdded, PluginChanged or PluginRemoved with the full path. Handlers must be attached before
 * Load to see the events raised by the initial load.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using Microsoft.CodeAnalysis;

namespace ZenraNex
{
    public class PluginFormContext
    {
        public string PluginFolder;
        public string ConfigFolder;

        /// <summary>
        /// Item1 is whether PluginManager reported a successful load, Item2 the data and Item3 the
        /// instance; entries created by watcher events hold false and nulls until LoadPlugin is
        /// called for that path.
        /// </summary>
        public ConcurrentDictionary<string, Tuple<bool, PluginData, AbstractPlugin>> Plugins { get; }
        private FileSystemWatcher _watcher;

        public event EventHandler<string> PluginAdded;
        public event EventHandler<string> PluginChanged;
        public event EventHandler<string> PluginRemoved;

        public PluginFormContext(string pluginFolder)
        {
            Plugins = new ConcurrentDictionary<string, Tuple<bool, PluginData, AbstractPlugin>>();
            PluginFolder = pluginFolder;
            ConfigFolder = Path.Combine(PluginFolder, "Config");
        }

        public void Load()
        {
            _watcher = new FileSystemWatcher();
            _watcher.Path = PluginFolder;
            _watcher.Filter = "*.cs";

            _watcher.Error += (sender, args) => { };
            _watcher.Created += HandlePluginCreated;
            _watcher.Deleted += HandlePluginDeleted;
            _watcher.Renamed += HandlePluginRenamed;
            _watcher.EnableRaisingEvents = true;

            LoadPlugins();
        }

        public List<Diagnostic> LoadPlugin(string filename)
        {
            // Normalizing to a full path makes keys match those built by the watcher handlers, so
            // a relative name and a watcher path reach the same entry.
            filename = Path.GetFullPath(filename);

            AbstractPlugin plugin;
            PluginData pluginData;
            List<Diagnostic> diagnostics;
            var loaded = PluginManager.LoadPlugin(filename, out plugin, out pluginData, out diagnostics);

            // The flags record which branch stored the result, so a new path raises PluginAdded
            // and a reloaded one PluginChanged; the result is stored even when loading failed.
            bool added = false, updated = false;
            Plugins.AddOrUpdate(filename,
                key =>
                {
                    added = true;
                    return Tuple.Create(loaded, pluginData, plugin);
                },
                (key, originalValue) =>
                {
                    updated = true;
                    return Tuple.Create(loaded, pluginData, plugin);
                });

            if (added)
                PluginAdded?.Invoke(this, filename);

            if (updated)
                PluginChanged?.Invoke(this, filename);

            return diagnostics;
        }

        public void LoadPlugins()
        {
            foreach (var filename in Directory.GetFiles(PluginFolder, "*.cs"))
            {
                LoadPlugin(filename);
            }
        }

        public PluginData GetPluginDataFromFilename(string filename)
        {
            if (Plugins.ContainsKey(filename))
            {
                // Returns null for unknown paths, failed loads and watcher placeholders; the key
                // must be a full path to match.
                if(Plugins[filename].Item1 && Plugins[filename].Item2 != null)
                    return Plugins[filename].Item2;
            }
            return null;
        }

        private void HandlePluginCreated(object sender, FileSystemEventArgs args)
        {
            var filename = Path.GetFullPath(args.FullPath);
            // TryAdd keeps an existing entry, so a created event for an already tracked path
            // raises nothing.
            if(Plugins.TryAdd(filename, Tuple.Create(false, (PluginData)null, (AbstractPlugin)null)))
                PluginAdded?.Invoke(this, filename);
        }

        private void HandlePluginDeleted(object sender, FileSystemEventArgs args)
        {
            var filename = Path.GetFullPath(args.FullPath);
            if(Plugins.TryRemove(filename, out var _))
                PluginRemoved?.Invoke(this, filename);
        }

        private void HandlePluginRenamed(object sender, RenamedEventArgs args)
        {
            var filename = Path.GetFullPath(args.FullPath);
            var oldFilename = Path.GetFullPath(args.OldFullPath);
            // The existing tuple moves to the new path without recompiling; an untracked old path
            // changes nothing.
            if (Plugins.TryRemove(oldFilename, out var plugin))
            {
                PluginRemoved?.Invoke(this, oldFilename);
                if(Plugins.TryAdd(filename, plugin))
                    PluginAdded?.Invoke(this, filename);
            }
        }
    }
}
