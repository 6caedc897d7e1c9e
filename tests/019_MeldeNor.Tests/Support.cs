using System;
using Stopwatch = System.Diagnostics.Stopwatch;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using AlveZa.Components.Tags;
using EngineStandIn;
using Microsoft.Win32;

// The forms share one WinForms message loop: the tests run one after another.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

/// <summary>Helpers the tests share: driving forms from the test thread, private members, tags, the engine.</summary>
static class Support
{
    static Support()
    {
        // Analytics asks for consent on first use: answer it once, as "no", so no prompt opens.
        Registry.CurrentUser.CreateSubKey(@"Software\Dataserv3").SetValue("CollectAnalytics", "False");
    }

    public static void Init() { }

    /// <summary>Pumps this thread's messages until done() or 20 s.</summary>
    public static void PumpUntil(Func<bool> done, int ms = 20000)
    {
        var sw = Stopwatch.StartNew();
        while (!done() && sw.ElapsedMilliseconds < ms)
        {
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }

    /// <summary>Once a visible form of type T opens, answer runs on it (from a timer on this thread).</summary>
    public static System.Windows.Forms.Timer WhenShown<T>(Action<T> answer) where T : Form
    {
        var timer = new System.Windows.Forms.Timer { Interval = 50 };
        timer.Tick += (s, e) =>
        {
            var form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
            if (form == null) return;
            timer.Stop();
            answer(form);
        };
        timer.Start();
        return timer;
    }

    public static T Field<T>(object owner, string name) =>
        (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);

    public static object Call(object owner, string name, params object[] args) =>
        owner.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(owner, args);

    public static TagList Tags(string group, params (string name, object value)[] tags)
    {
        var list = new TagList();
        list.TagGroups.Add(new TagGroup(group, "", 0, ""));
        foreach (var (name, value) in tags)
            list.TagGroups[group].Tags.Add(new Tag(name, group, "", Tag.Tag_Type.Real, 0, "", value));
        return list;
    }

    public static string NewFolder() =>
        Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "MeldeNor_" + Guid.NewGuid().ToString("N"))).FullName + "/";
}

/// <summary>An engine stand-in on a free port, serving a copy of its sample data.</summary>
sealed class EngineRun : IDisposable
{
    public readonly string Data = Support.NewFolder();
    public readonly int Port;
    public string Address => "HTTP://127.0.0.1:" + Port;

    public EngineRun()
    {
        string sample = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData");
        foreach (string f in Directory.GetFiles(sample, "*", SearchOption.AllDirectories))
        {
            string copy = Path.Combine(Data, f.Substring(sample.Length).TrimStart('/', '\\'));
            Directory.CreateDirectory(Path.GetDirectoryName(copy));
            File.Copy(f, copy);
        }
        Port = new Engine(Data).Listen(0);
    }

    public void Dispose() => Directory.Delete(Data, true);
}
