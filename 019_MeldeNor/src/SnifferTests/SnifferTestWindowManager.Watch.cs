using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Threading;
using MeldeNor.SnifferTests.Ui;
using AlveZa.Components.Tags;

namespace MeldeNor.SnifferTests;

public partial class SnifferTestWindowManager
{
    /// <summary>
    /// Shows and hides the test display window, on <paramref name="dispatcher"/>'s thread, as the sniffer
    /// window tag of <paramref name="tags"/> changes. A later call replaces the tags, tests and dispatcher.
    /// </summary>
    public static void Watch(TagList tags, IDictionary<long, SnifferTest> tests, Dispatcher dispatcher)
    {
        _tags = tags;
        _tests = tests;
        _dispatcher = dispatcher;
        dispatcher.Invoke(() => _window ??= new TestDisplayWindow { Visibility = Visibility.Collapsed });

        AlveZa.Components.Tags.Tag.ValueChanged -= HandleTagChanged;
        AlveZa.Components.Tags.Tag.ValueChanged += HandleTagChanged;
    }

    /// <returns>True when the tag holds true, "True" or a non-zero number.</returns>
    private static bool IsTagTruthy(TagList tags, string tagName)
    {
        var value = tags.Tag(tagName)?.Value;
        if (value == null) return false;
        if (value is bool flag) return flag;

        var text = Convert.ToString(value, CultureInfo.InvariantCulture).Trim();
        if (bool.TryParse(text, out var parsed)) return parsed;
        return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out var number) && number != 0;
    }
}
