/*
 * Helpers shared by the AlveZa tests: temporary folders, Logs pointed at them, reflective access
 * to a form's private controls, reading lvLog rows by message, and answering modal dialogs from a
 * timer. Parallel runs are switched off for the assembly. Dialog answering picks any open modal
 * form, and ErrorConsumer is static, so tests running side by side could disturb each other.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using AlveZa;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

static class Ui
{
    public static string NewDir()
    {
        // Each call gets a new GUID folder. The trailing separator lets callers append file names
        // directly.
        var dir = Path.Combine(Path.GetTempPath(), "006_AlveZa.Tests", Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(dir);
        return dir;
    }

    public static Log NewLog(string dir = null)
    {
        var log = new Log();
        // The path is set after construction, and the folder is created in case the caller passed
        // one that does not exist yet.
        log.LogPath = dir ?? NewDir();
        Directory.CreateDirectory(log.LogPath);
        return log;
    }

    const BindingFlags Any = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

    /// <summary>
    /// Fields are tried first, where designer controls live, then properties. A name that is
    /// neither ends in a NullReferenceException.
    /// </summary>
    public static T Get<T>(object o, string member) =>
        (T)(o.GetType().GetField(member, Any)?.GetValue(o) ?? o.GetType().GetProperty(member, Any).GetValue(o));

    public static void Click(object form, string menuItem) => Get<ToolStripItem>(form, menuItem).PerformClick();

    /// <summary>
    /// SubItems[1] is the message column, and every row lookup in the tests goes through it.
    /// </summary>
    public static string[] Rows(LogForm form) =>
        Get<ListView>(form, "lvLog").Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToArray();

    public static ListViewItem Row(LogForm form, string message) =>
        Get<ListView>(form, "lvLog").Items.Cast<ListViewItem>().First(i => i.SubItems[1].Text == message);

    public static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x)));

    /// <summary>
    /// When the next modal dialog opens, runs act on it (e.g. presses one of its buttons).
    /// </summary>
    public static IDisposable OnNextDialog(Action<Form> act)
    {
        // A Windows Forms timer ticks on the UI message loop, and that loop keeps running inside
        // ShowDialog. So act runs while the click that opened the dialog is still blocked. If no
        // dialog ever appears, the timer keeps ticking until disposed.
        var timer = new System.Windows.Forms.Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            // LastOrDefault takes the most recently opened visible modal form.
            var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
            if (dialog == null) return;
            // The timer stops before act, so it handles only one dialog.
            timer.Stop();
            act(dialog);
        };
        timer.Start();
        return timer;
    }

    public static IDisposable PressOnNextDialog(string buttonText) =>
        OnNextDialog(d => All(d).OfType<Button>().First(b => b.Text == buttonText).PerformClick());

    public static void WaitFor(Func<bool> condition)
    {
        // This polls up to 100 times at 100 ms, about ten seconds, pumping messages between
        // checks, then asserts the condition once more.
        for (var i = 0; i < 100 && !condition(); i++) { Application.DoEvents(); Thread.Sleep(100); }
        Assert.True(condition());
    }
}
