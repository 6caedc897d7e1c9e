/*
 * Gates usage analytics on a per-user registry choice and forwards sessions, events and errors to
 * Countly when that choice allows it. The singleton's constructor reads the CollectAnalytics
 * value, showing AnalyticsPrompt if it is absent and the ask-later pause has passed, and sets
 * Collect. When collecting, it also routes unhandled WinForms and AppDomain exceptions into Error.
 * Start initializes Countly and begins a session with periodic updates, and Stop ends it. Every
 * recording method returns at once while Collect is false and swallows its own failures.
 */
using CountlySDK;
using CountlySDK.CountlyCommon;
using CountlySDK.Entities;

using Microsoft.Win32;

using System;
using System.Collections.Generic;
using System.Reflection;
using System.Linq;

namespace DataservAnalytics {
    public class Analytics {
        private static Analytics? _instance;
        /// <summary>
        /// First access runs the constructor, so reading Instance may block on the prompt dialog.
        /// </summary>
        public static Analytics Instance { 
            get {
                if (_instance == null) {
                    CreateInstance();
                }
                return _instance!;
            } 
        }
        public bool Collect { get; set; }
        private Analytics() {
            try {
                var key = Registry.CurrentUser.OpenSubKey(@"Software\Dataserv3", false);
                if (key == null || !key.GetValueNames().Contains("CollectAnalytics")) {
                    if (key != null && key.GetValueNames().Contains("AnalyticsAskLater")) {
                        // A postponement younger than two whole days skips the prompt and returns
                        // with Collect still false; for example, a stamp 47 hours old gives Days
                        // 1.
                        var trigger = DateTime.Parse(key?.GetValue("AnalyticsAskLater")!.ToString()!);
                        if (DateTime.Now.Subtract(trigger).Days < 2)
                            return;
                    }
                    var prompt = new AnalyticsPrompt();
                    // The dialog writes CollectAnalytics; the key is opened again to read it.
                    prompt.ShowDialog();
                    key = Registry.CurrentUser.OpenSubKey(@"Software\Dataserv3", false);
                }
                // If the value is still missing, either this line or the check below throws, and
                // the outer catch leaves Collect false.
                var value = key?.GetValue("CollectAnalytics")!.ToString();
                if (value == null) {
                    throw new InvalidOperationException();
                }
                // bool.Parse accepts True or False in any letter case; any other text throws and
                // is swallowed below.
                Collect = bool.Parse(value);
                if (Collect) {
                    System.Windows.Forms.Application.ThreadException += (_, e)
                        => {
                            Error(e.Exception.Message, e.Exception.StackTrace);
                        };
                    AppDomain.CurrentDomain.UnhandledException += (_, e)
                        => {
                            Error(((Exception)e.ExceptionObject).Message,((Exception)e.ExceptionObject).StackTrace);
                        };
                }
            }
            catch (Exception) { }
        }
        private static void CreateInstance() {
            _instance = new Analytics();
        }
        public async void Start(string key) {
            try {
                if (!Collect)
                    return;
                var assemblyVersion = Assembly.GetEntryAssembly()?.GetName().Version;
                var version = (assemblyVersion == null) ? "3.0.0" : $"{assemblyVersion.Major}.{assemblyVersion.Minor}.{assemblyVersion.Build}";
                CountlyConfig config = new() {
                    serverUrl = "https://analytics.example",
                    appKey = key,
                    appVersion = version,
                };
                // Init has to complete before the session begins, and the session has to begin
                // before the minute-by-minute updates start.
                await CountlySDK.Countly.Instance.Init(config);
                await CountlySDK.Countly.Instance.SessionBegin();
                // Wait blocks the worker thread until each update finishes, so updates never
                // overlap.
                PeriodicTask.Run(()=>CountlySDK.Countly.Instance.SessionUpdate(60).Wait(), TimeSpan.FromSeconds(60));
            }
            catch (Exception) { }
        }
        public async void Stop() {
            try {
                if (!Collect)
                    return;
                await CountlySDK.Countly.Instance.SessionEnd();
            }
            catch (Exception) { }
        }
        public void Form(string name) {
            if (!Collect)
                return;
            try {
                CountlyBase.RecordEvent("Form: " + name);
            }
            catch { }
        }
        public void Event(string name) {
            if (!Collect)
                return;
            try {
                CountlyBase.RecordEvent(name);
            }
            catch { }
        }
        public void Event(string name, string key, string value) {
            if (!Collect)
                return;
            // Wraps the single pair in a dictionary so it goes through the segmented overload.
            Event(name, new Dictionary<string, string> { { key, value } });
        }
        public void Event(string name, Dictionary<string,string> details) {
            if (!Collect)
                return;
            try {
                Segmentation segmentation = new();
                foreach(KeyValuePair<string,string> entry in details) {
                    segmentation.Add(entry.Key, entry.Value);
                }
                // Each call records a count of 1 with the copied key-value segmentation.
                CountlyBase.RecordEvent(name, 1, segmentation);
            }
            catch { }
        }
        public async void Error(string message, string stackTrace = "") {
            if (!Collect)
                return;
            try {
                await CountlyBase.RecordException(message, stackTrace);
            }
            catch (Exception) { }
        }
    }
}
