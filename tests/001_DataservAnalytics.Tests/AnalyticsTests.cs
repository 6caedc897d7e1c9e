/*
 * Tests the analytics wrapper's consent prompt and its reporting to Countly, with consent kept in
 * a per-user registry key. xUnit builds a new instance for each test. The constructor saves the
 * key's two values and deletes the key, and Dispose puts them back, so each test starts with no
 * stored answer. NewAnalytics builds a fresh wrapper while a timer answers any prompt. Reporting
 * tests compare CountlyBase.Recorded only from the count taken before, so entries from earlier
 * tests are ignored.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CountlySDK.CountlyCommon;
using DataservAnalytics;
using Microsoft.Win32;
using Xunit;

public class AnalyticsTests : IDisposable
{
    private const string KeyPath = @"Software\Dataserv3";
    private readonly object _collect, _later;

    public AnalyticsTests()
    {
        using (var key = Registry.CurrentUser.CreateSubKey(KeyPath))
        {
            _collect = key.GetValue("CollectAnalytics");
            _later = key.GetValue("AnalyticsAskLater");
        }
        // DeleteSubKey with false does not throw on a missing key. Here it removes the key just
        // created, so the analytics code finds no stored answer.
        Registry.CurrentUser.DeleteSubKey(KeyPath, false);
    }

    public void Dispose()
    {
        // Deleting first drops whatever the test wrote, so a value that was absent before stays
        // absent.
        Registry.CurrentUser.DeleteSubKey(KeyPath, false);
        using (var key = Registry.CurrentUser.CreateSubKey(KeyPath))
        {
            if (_collect != null) key.SetValue("CollectAnalytics", _collect);
            if (_later != null) key.SetValue("AnalyticsAskLater", _later);
        }
    }

    // Builds a fresh Analytics (the singleton's own constructor), answering any prompt with the given button.
    private static Analytics NewAnalytics(string answer, out int prompts)
    {
        var shown = 0;
        using (var timer = new Timer { Interval = 50 })
        {
            // A Windows Forms timer ticks only while a message loop runs on this thread. The
            // clicks therefore land while a prompt shown during the constructor is pumping
            // messages; if none is shown, shown stays 0.
            timer.Tick += (_, _) =>
            {
                foreach (var prompt in Application.OpenForms.OfType<AnalyticsPrompt>().ToList())
                {
                    shown++;
                    prompt.Controls.OfType<Button>().First(b => b.Text == answer).PerformClick();
                }
            };
            timer.Start();
            // true lets CreateInstance reach a non-public constructor.
            var analytics = (Analytics)Activator.CreateInstance(typeof(Analytics), true);
            prompts = shown;
            return analytics;
        }
    }

    private static void SetValue(string name, string value)
    {
        using (var key = Registry.CurrentUser.CreateSubKey(KeyPath))
            key.SetValue(name, value);
    }

    [Fact]
    public void Consent_IsAskedOnce_UsedAtOnce_AndKept()
    {
        var first = NewAnalytics("Yes", out var prompts);
        Assert.Equal(1, prompts);
        Assert.True(first.Collect);

        // The Yes stored by the first call is read back, so no prompt appears and this No is never
        // used.
        var second = NewAnalytics("No", out prompts);
        Assert.Equal(0, prompts);
        Assert.True(second.Collect);
    }

    [Fact]
    public void AskLater_WithinTwoDays_SkipsPromptAndCollectsNothing()
    {
        SetValue("AnalyticsAskLater", DateTime.Now.AddDays(-1).ToString("o"));
        var analytics = NewAnalytics("Yes", out var prompts);
        Assert.Equal(0, prompts);
        Assert.False(analytics.Collect);
    }

    [Fact]
    public void Reporting_SessionsFormsEventsAndErrors_ReachCountly()
    {
        SetValue("CollectAnalytics", "True");
        var analytics = NewAnalytics("No", out _);
        var before = CountlyBase.Recorded.Count;

        analytics.Start("test-app");
        analytics.Form("Main");
        analytics.Event("Security", "Permission", "Admin");
        // Raises Application.ThreadException; the test expects the analytics code's handler to
        // report it as an error.
        Application.OnThreadException(new InvalidOperationException("boom"));
        analytics.Stop();

        var recorded = string.Join("\n", CountlyBase.Recorded.Skip(before));
        Assert.Contains("test-app", recorded);
        Assert.Contains("session begin", recorded);
        Assert.Contains("event Form: Main count=1", recorded);
        Assert.Contains("event Security count=1 [Permission=Admin]", recorded);
        Assert.Contains("error boom", recorded);
        Assert.Contains("session end", recorded);
    }

    [Fact]
    public void SessionUpdate_ThatFails_LeavesTheProcessRunning()
    {
        SetValue("CollectAnalytics", "True");
        NewAnalytics("No", out _).Start("test-app");
        var saved = CountlyBase.RecordFile + ".saved";
        // Putting a directory at the record file's path makes writes to it fail while the session
        // runs.
        File.Move(CountlyBase.RecordFile, saved);
        Directory.CreateDirectory(CountlyBase.RecordFile);
        try
        {
            // Long enough for the first 60-second session update to fire and fail to write.
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(65));
        }
        finally
        {
            Directory.Delete(CountlyBase.RecordFile);
            File.Move(saved, CountlyBase.RecordFile);
        }
        Assert.Contains(CountlyBase.Recorded, r => r.EndsWith("session update 60s"));
        // Stop is never called here, so the session begun above is ended directly.
        CountlySDK.Countly.Instance.SessionEnd();
    }

    [Fact]
    public void NoConsent_RecordsNothing()
    {
        SetValue("CollectAnalytics", "False");
        var analytics = NewAnalytics("Yes", out _);
        // Countly is initialised directly, yet the count must still not change because Collect is
        // false.
        CountlySDK.Countly.Instance.Init(new CountlySDK.Entities.CountlyConfig { serverUrl = "http://127.0.0.1", appKey = "test-app" });
        var before = CountlyBase.Recorded.Count;

        analytics.Form("Main");
        analytics.Error("boom");

        Assert.False(analytics.Collect);
        Assert.Equal(before, CountlyBase.Recorded.Count);
    }

    [Fact]
    public void Stop_AfterConsentIsWithdrawn_RecordsNothing()
    {
        SetValue("CollectAnalytics", "True");
        var analytics = NewAnalytics("No", out _);
        analytics.Start("test-app");
        analytics.Collect = false;
        var before = CountlyBase.Recorded.Count;

        analytics.Stop();

        Assert.Equal(before, CountlyBase.Recorded.Count);
        CountlySDK.Countly.Instance.SessionEnd();
    }
}
