// A stand-in for the Countly SDK (CountlySDK namespaces; the package is not served here and the
// analytics server is an outside service). What a caller hands it (sessions, events, errors) is
// kept in memory (CountlyBase.Recorded) and appended as one line each to a local file
// (CountlyBase.RecordFile); nothing is sent over the network.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;

using CountlySDK.CountlyCommon;
using CountlySDK.Entities;

namespace CountlySDK.Entities
{
    public class CountlyConfig
    {
        public string serverUrl;
        public string appKey;
        public string appVersion;
    }

    /// <summary>Key/value details of one event.</summary>
    public class Segmentation
    {
        public List<KeyValuePair<string, string>> segmentation { get; } = new List<KeyValuePair<string, string>>();

        public void Add(string key, string value) => segmentation.Add(new KeyValuePair<string, string>(key, value));

        public override string ToString() => string.Join(", ", segmentation.Select(s => s.Key + "=" + s.Value));
    }
}

namespace CountlySDK.CountlyCommon
{
    public abstract class CountlyBase
    {
        private static readonly object Sync = new object();
        private static readonly List<string> Records = new List<string>();

        /// <summary>The configuration given to Init; null until then, when nothing is recorded.</summary>
        protected static CountlyConfig Config { get; set; }

        /// <summary>Everything recorded in this process, oldest first.</summary>
        public static IReadOnlyList<string> Recorded
        {
            get { lock (Sync) return Records.ToList(); }
        }

        public static string RecordFile { get; } = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "CountlyStandIn", "records.log");

        protected static bool Record(string line)
        {
            var config = Config;
            if (config == null)
                return false;
            line = $"{DateTime.Now:o} {config.appKey} {config.appVersion} {line}";
            lock (Sync)
            {
                Records.Add(line);
                Directory.CreateDirectory(Path.GetDirectoryName(RecordFile));
                File.AppendAllText(RecordFile, line + Environment.NewLine);
            }
            return true;
        }

        public static Task<bool> RecordEvent(string Key) => RecordEvent(Key, 1, null);

        public static Task<bool> RecordEvent(string Key, int Count, Segmentation Segmentation) =>
            Task.FromResult(Record($"event {Key} count={Count}" + (Segmentation == null ? "" : $" [{Segmentation}]")));

        public static Task<bool> RecordException(string error, string stackTrace) =>
            Task.FromResult(Record($"error {error} | {stackTrace?.Replace(Environment.NewLine, " / ")}"));
    }
}

namespace CountlySDK
{
    public class Countly : CountlyBase
    {
        public static Countly Instance { get; } = new Countly();

        private DateTime? _sessionStart;

        public Task Init(CountlyConfig config)
        {
            if (string.IsNullOrEmpty(config?.serverUrl) || string.IsNullOrEmpty(config.appKey))
                throw new ArgumentException("Server URL and app key are required.");
            Config = config;
            return Task.CompletedTask;
        }

        public Task SessionBegin()
        {
            if (Record("session begin"))
                _sessionStart = DateTime.Now;
            return Task.CompletedTask;
        }

        public Task SessionUpdate(int elapsedTime)
        {
            if (_sessionStart != null)
                Record($"session update {elapsedTime}s");
            return Task.CompletedTask;
        }

        public Task SessionEnd()
        {
            if (_sessionStart != null && Record($"session end {(int)(DateTime.Now - _sessionStart.Value).TotalSeconds}s"))
                _sessionStart = null;
            return Task.CompletedTask;
        }
    }
}
