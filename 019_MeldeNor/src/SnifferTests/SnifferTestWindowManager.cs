/*
 * Shows or hides one shared sniffer window in response to tag changes. HandleTagChanged ignores
 * every tag except TagSnifferWindow and records a snapshot of the four relevant tags. When
 * sniffing is enabled, it either collapses the window or loads the window with the test named by
 * the test-number tag and the top margin and shows it, then raises ReloadRequestEvent. The static
 * _tags, _tests, _window and _dispatcher are shared by all calls, and window changes run
 * synchronously through _dispatcher.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using DataservAnalytics;
using MeldeNor.SnifferTests.Ui;
using AlveZa;
using AlveZa.Components.Tags;

namespace MeldeNor.SnifferTests;

public partial class SnifferTestWindowManager
{
    private const int DefaultWindowMargin = 266;

    public static string TagSnifferWindow = @"TAGGROUP::DSLeakTest1_STREAM::TAG::DSLeakTest1.STREAM[80]";
    public const string TagSnifferTest = @"TAGGROUP::BELTADORTAGS::TAG::TestNumber";
    public const string TagSnifferWindowMargin = @"TAGGROUP::Beltador Environment Items::TAG::SnifferTestTopMargin";
    public const string TagSnifferEnabled = @"TAGGROUP::Beltador Environment Items::TAG::SnifferTestEnabled";
    private static TagList _tags;
    private static IDictionary<long, SnifferTest> _tests;
    private static TestDisplayWindow _window;
    private static System.Windows.Threading.Dispatcher _dispatcher;

    private static void HandleTagChanged(object sender, EventArgs e)
    {
        if (e is not TagEventArgs trigger) return;

        // Only handle the sniffer window tag
        if (trigger.Tag.FullName != TagSnifferWindow) return;

        // This snapshot runs before the try, so an exception here (for example, with _tags unset)
        // reaches the event source instead of the log. Missing tags are recorded as [NULL].
        Analytics.Instance.Event("SnifferWindowManager.TagSnifferWindowChanged", new Dictionary<string, string>
        {
            [TagSnifferTest] = Convert.ToString(_tags.Tag(TagSnifferTest)?.Value ?? "[NULL]"),
            [TagSnifferWindow] = Convert.ToString(_tags.Tag(TagSnifferWindow)?.Value ?? "[NULL]"),
            [TagSnifferWindowMargin] = Convert.ToString(_tags.Tag(TagSnifferWindowMargin)?.Value ?? "[NULL]"),
            [TagSnifferEnabled] = Convert.ToString(_tags.Tag(TagSnifferEnabled)?.Value ?? "[NULL]"),
        });

        // A disabled sniffer leaves the window's visibility as it was. A missing, non-numeric or
        // unknown test id throws from GetTestFromTags before the window is shown, and such
        // exceptions are logged as warnings and sent to analytics instead of propagating.
        try
        {
            // Check if sniffer is enabled
            if (!GetIsSnifferEnabled(_tags)) return;

            // Check if window is open.
            if (!GetIsWindowOpen(_tags))
            {
                _dispatcher.Invoke(() =>
                {
                    _window.Visibility = Visibility.Collapsed;
                    Analytics.Instance.Event("SnifferWindowManager.WindowClose");
                });
                return;
            }

            // Get the test to run and it's margin
            var test = GetTestFromTags(_tags, _tests);
            var margin = GetWindowMargin(_tags);
            
            // Show the window
            _dispatcher.Invoke(() =>
            {
                _window.Test = test;
                _window.TopMargin = margin;
            
                _window.Visibility = Visibility.Visible;
                _window.RenderSize = System.Windows.Size.Empty;
                
                Analytics.Instance.Event("SnifferWindowManager.WindowOpen");
            });
            
            // Reload current test just in case we made some changes
            OnReloadRequested(null);
        }
        catch (Exception exception)
        {
            Log.GetInstance().AddLogItem(exception.Message, LogItem.BeltadorEvents.HTTPRequest, exception.Message,
                exception.StackTrace, LogLevel.Warning);
            Analytics.Instance.Error(exception.Message, exception.StackTrace);
        }
    }

    /// <returns>True if the sniffer system is enabled</returns>
    public static bool GetIsSnifferEnabled(TagList tags) 
        => IsTagTruthy(tags, TagSnifferEnabled);

    /// <returns>The test selected by the test number tag.</returns>
    public static SnifferTest GetTestFromTags(TagList tags, IDictionary<long, SnifferTest> tests)
    {
        // Each failure throws InvalidOperationException naming the tag: a missing value, a value
        // Convert.ToInt64 rejects (kept as the inner exception), or an id absent from tests. A
        // value of "12" selects tests[12].
        var value = tags.Tag(TagSnifferTest)?.Value;
        if (value == null) throw new InvalidOperationException($"Tag '{TagSnifferTest}' not found");
        
        long id;
        try
        {
            id = Convert.ToInt64(value);
        }
        catch (Exception inner)
        {
            throw new InvalidOperationException($"Tag '{TagSnifferTest}' contains invalid long '{value}'", inner);
        }
        
        // Check if the dictionary has the test id
        if (!tests.ContainsKey(id))
            throw new InvalidOperationException($"Tag '{TagSnifferTest}' contains invalid test id '{id}'");
            
        return tests[Convert.ToInt64(value)];
    }

    /// <returns>Whether the sniffer window is open or not.</returns>
    public static bool GetIsWindowOpen(TagList tags) 
        => IsTagTruthy(tags, TagSnifferWindow);

    /// <summary>
    /// Falls back to defaultMargin (266 unless given) when the tag is missing or cannot be
    /// converted: "40" gives 40 and "abc" gives 266.
    /// </summary>
    public static int GetWindowMargin(TagList tags, int defaultMargin = DefaultWindowMargin)
    {
        var value = tags.Tag(TagSnifferWindowMargin)?.Value;
        if (value == null) return defaultMargin;

        try
        {
            return Convert.ToInt32(value);
        }
        catch
        {
            return defaultMargin;
        }
    }

    public static event EventHandler ReloadRequestEvent;

    /// <summary>
    /// HandleTagChanged raises this with a null sender and null EventArgs, on the thread that
    /// raised the tag event rather than through the dispatcher.
    /// </summary>
    protected static void OnReloadRequested(EventArgs e) => ReloadRequestEvent?.Invoke(null, e);
}
