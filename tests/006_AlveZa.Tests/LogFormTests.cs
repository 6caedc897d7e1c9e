/*
 * UI tests open a LogForm on a Log, work its controls through the Ui helpers and read back the
 * messages shown in lvLog. The helpers reach private fields by reflection, simulate clicks and
 * answer modal dialogs from a timer. SampleLog gives four entries of known level and event and
 * writes them to segment files. EarlierRun copies that segment under an earlier run's name, so the
 * date menus, the date range and multi-run loading have files to find. A dialog answer has to be
 * queued before the click that opens the dialog, because that click does not return while the
 * dialog is open.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AlveZa;
using BeltadorMessaging;
using Xunit;
using static AlveZa.LogItem;

public class LogFormTests
{
    static LogForm Open(Log log, string address = null)
    {
        var form = new LogForm();
        // SetAddress runs before DisplayForm, so the address is in place when the form first fills
        // its lists.
        if (address != null) form.SetAddress(address);
        form.DisplayForm(log);
        return form;
    }

    static Log SampleLog()
    {
        // Ui.NewLog points the log at its own temporary folder, so the files written here never
        // mix with those of other tests.
        var log = Ui.NewLog();
        // Levels are Info, Error, Error and Fatal. The first Error carries the error text
        // "Timeout" and a stack line, and both Errors share the DatabaseWriteFailed event, which
        // the filter and highlight-by-type tests depend on.
        log.AddLogItem("Started", BeltadorEvents.Startup, LogLevel.Info);
        log.AddLogItem("Write failed", BeltadorEvents.DatabaseWriteFailed, "Timeout", "at Write()", LogLevel.Error);
        log.AddLogItem("Second write failed", BeltadorEvents.DatabaseWriteFailed, LogLevel.Error);
        log.AddLogItem("Licence lost", BeltadorEvents.LicensingFailure, LogLevel.Fatal);
        // ForceWriteLogFile puts the four entries into segment 0001 now, so tests that load from
        // files find them.
        log.ForceWriteLogFile();
        return log;
    }

    // A copy of this instance's segment under the name of an earlier run at the given date.
    static string EarlierRun(Log log, DateTime date)
    {
        // The name comes from the same static method Log uses, so the date parsing treats the copy
        // as a separate run. Copying only segment 0001 is enough because four entries stay far
        // below the 500-item segment size.
        var file = log.LogPath + Log.BaseFileNameFromDateAndComponent(date, log.Component) + "_Segment_0001.xml";
        File.Copy(log.LogPath + log.BaseFileName() + "_Segment_0001.xml", file);
        return file;
    }

    [Fact]
    public void LiveLog_ShowsSeverityIconsAndFiltersBySeverity()
    {
        var form = Open(SampleLog());
        // Icon indexes follow the levels: 0 for Info, 2 for each Error and 6 for Fatal.
        Assert.Equal(new[] { 0, 2, 2, 6 }, Ui.Get<ListView>(form, "lvLog").Items.Cast<ListViewItem>().Select(i => i.ImageIndex));

        // Item 4 of the severity list is expected to select Error, which leaves only the two write
        // failures.
        Ui.Get<ListView>(form, "listView1").Items[4].Selected = true;

        Assert.Equal(new[] { "Write failed", "Second write failed" }, Ui.Rows(form));
    }

    [Fact]
    public void Filters_HideThisEntryOrItsTypeUntilRemoved()
    {
        var form = Open(SampleLog());
        Ui.Row(form, "Started").Selected = true;
        Ui.Click(form, "mnuFilterThis");
        Ui.Row(form, "Write failed").Selected = true;
        // Filtering "Started" alone hides one entry. Filtering by type on "Write failed" hides
        // both DatabaseWriteFailed entries, which leaves only the Fatal one.
        Ui.Click(form, "mnuFilterAll");
        Assert.Equal(new[] { "Licence lost" }, Ui.Rows(form));

        ((ToolStripMenuItem)Ui.Get<ToolStripMenuItem>(form, "mnuFilteredTypes").DropDownItems[0]).Checked = false;
        // Unchecking the first filtered type brings both write failures back, while the
        // single-entry filter on "Started" stays in force.
        Assert.Equal(new[] { "Write failed", "Second write failed", "Licence lost" }, Ui.Rows(form));
        Ui.Click(form, "mnuClearAllFilter");
        Assert.Equal(4, Ui.Rows(form).Length);
    }

    [Fact]
    public void Highlights_MarkAnEntryInTheChosenColourUntilCleared()
    {
        var form = Open(SampleLog());
        var normal = Ui.Row(form, "Started").BackColor;
        Ui.Row(form, "Started").Selected = true;
        // The click opens a modal dialog and blocks until it closes. The timer queued here runs
        // inside that modal loop and presses OK.
        Ui.PressOnNextDialog("OK");
        Ui.Click(form, "mnuMarkThis");
        Assert.NotEqual(normal, Ui.Row(form, "Started").BackColor);

        // Clearing specific items is expected to undo the single-entry highlight and restore the
        // original back colour.
        Ui.Click(form, "mnuClearSpecificItems");

        Assert.Equal(normal, Ui.Row(form, "Started").BackColor);
    }

    [Fact]
    public void Highlights_ByTypeAreRemovedAfterAskingYes()
    {
        var form = Open(SampleLog());
        var normal = Ui.Row(form, "Write failed").BackColor;
        Ui.Row(form, "Write failed").Selected = true;
        Ui.PressOnNextDialog("OK");
        Ui.Click(form, "mnuMarkAll");
        // The type highlight is set on "Write failed" but checked on "Second write failed", which
        // proves it reaches every entry of that event.
        Assert.NotEqual(normal, Ui.Row(form, "Second write failed").BackColor);

        Ui.Row(form, "Write failed").Selected = true;
        // Removing a type highlight asks a question first, and only "Yes" lets it go ahead.
        Ui.PressOnNextDialog("Yes");
        Ui.Click(form, "mnuUnHighlight");

        Assert.Equal(normal, Ui.Row(form, "Second write failed").BackColor);
    }

    [Fact]
    public void Search_ShowsMatchingEntriesAndResetShowsAll()
    {
        var form = Open(SampleLog());
        // Upper-case "TIMEOUT" matches only the error text "Timeout", which appears in no message,
        // so search is expected to cover error text and ignore case.
        Ui.Get<TextBox>(form, "SearchText").Text = "TIMEOUT";
        Ui.Get<Button>(form, "button1").PerformClick();
        Assert.Equal(new[] { "Write failed" }, Ui.Rows(form));

        Ui.Get<Button>(form, "button2").PerformClick();
        Assert.Equal(4, Ui.Rows(form).Length);
    }

    [Fact]
    public void Search_WithASeverityChosen_ShowsOnlyMatchesOfThatSeverity()
    {
        var form = Open(SampleLog());
        // The severity choice and the search combine, so the result is the Error entries that also
        // match.
        Ui.Get<ListView>(form, "listView1").Items[4].Selected = true;
        Ui.Get<TextBox>(form, "SearchText").Text = "TIMEOUT";
        Ui.Get<Button>(form, "button1").PerformClick();
        Assert.Equal(new[] { "Write failed" }, Ui.Rows(form));
    }

    [Fact]
    public void Refresh_AsksBeforeLeavingLoadedFiles()
    {
        var log = SampleLog();
        var form = Open(log);
        // Loading files moves the form off the live log. The entry added afterwards exists only in
        // memory.
        form.LoadLogFiles(null, Directory.GetFiles(log.LogPath));
        log.AddLogItem("Live entry", BeltadorEvents.Checkpoint);

        // Answering No keeps the loaded files on screen. Answering Yes returns to the live log,
        // which now includes "Live entry".
        Ui.PressOnNextDialog("No");
        Ui.Get<Button>(form, "cmdRefresh").PerformClick();
        Assert.DoesNotContain("Live entry", Ui.Rows(form));
        Ui.PressOnNextDialog("Yes");
        Ui.Get<Button>(form, "cmdRefresh").PerformClick();
        Assert.Contains("Live entry", Ui.Rows(form));
    }

    [Fact]
    public void DateMenus_ListRunsByAgeAndLoadTheChosenRun()
    {
        var log = SampleLog();
        // Two years back puts the run outside every recent menu, so it lands only under
        // mnuInfinity. The 5 ms survive the file name round trip, so Tag must equal this exact
        // DateTime.
        var old = new DateTime(DateTime.Now.Year - 2, 6, 1, 8, 0, 0, 5);
        EarlierRun(log, old);
        var form = Open(log);
        // This week holds only the current run, because the copy is dated two years back.
        Assert.Single(Ui.Get<ToolStripMenuItem>(form, "mnuThisWeek").DropDownItems);
        var infinity = Ui.Get<ToolStripMenuItem>(form, "mnuInfinity").DropDownItems.Cast<ToolStripItem>().Single();
        Assert.Equal(old, infinity.Tag);
        // Emptying memory means the four rows can only come from the copied file.
        log.LogItems.Clear();

        infinity.PerformClick();

        Assert.Equal(4, Ui.Rows(form).Length);
    }

    [Fact]
    public void DateRange_LoadsTheRunsBetweenTheChosenDates()
    {
        var log = SampleLog();
        EarlierRun(log, new DateTime(2020, 1, 1, 8, 0, 0, 0));
        EarlierRun(log, new DateTime(2021, 1, 1, 8, 0, 0, 0));
        var form = Open(log);
        // The range from 2019-12-31 to 2020-12-31 takes in the 2020 run but not the 2021 one, so
        // four rows appear, not eight.
        Ui.OnNextDialog(d =>
        {
            Ui.Get<DateTimePicker>(d, "dtStart").Value = new DateTime(2019, 12, 31);
            Ui.Get<DateTimePicker>(d, "dtStop").Value = new DateTime(2020, 12, 31);
            Ui.Get<Button>(d, "cmdLoad").PerformClick();
        });

        Ui.Click(form, "mnuDateRange");

        Assert.Equal(4, Ui.Rows(form).Length);
    }

    [Fact]
    public void DateRange_WithoutRuns_KeepsTheShownLog()
    {
        var form = Open(SampleLog());
        Ui.OnNextDialog(d =>
        {
            Ui.Get<DateTimePicker>(d, "dtStart").Value = new DateTime(2000, 1, 1);
            Ui.Get<DateTimePicker>(d, "dtStop").Value = new DateTime(2000, 12, 31);
            Ui.Get<Button>(d, "cmdLoad").PerformClick();
        });

        Ui.Click(form, "mnuDateRange");

        // No run falls in the year 2000, and the form is expected to keep the four entries it
        // already shows instead of going empty.
        Assert.Equal(4, Ui.Rows(form).Length);
    }

    [Fact]
    public void DateTimePicker_RefusesAStopBeforeTheStart()
    {
        var picker = new DateTimePickerForm();
        var chosen = false;
        picker.DatesChosen += (s, start, stop) => chosen = true;
        picker.Show();
        // A stop equal to the start is refused as well. OK dismisses the warning, and DatesChosen
        // must never be raised.
        Ui.Get<DateTimePicker>(picker, "dtStop").Value = Ui.Get<DateTimePicker>(picker, "dtStart").Value;
        Ui.PressOnNextDialog("OK");

        Ui.Get<Button>(picker, "cmdLoad").PerformClick();

        Assert.False(chosen);
    }

    [Fact]
    public void LoadInstances_ThisInstanceOrRunsPickedInFileSelection()
    {
        var log = SampleLog();
        var form = Open(log);
        // Memory is cleared, so mnuLoadThisInstance must read this instance back from its segment
        // file.
        log.LogItems.Clear();
        Ui.Click(form, "mnuLoadThisInstance");
        Assert.Equal(4, Ui.Rows(form).Length);

        EarlierRun(log, new DateTime(2020, 1, 1, 8, 0, 0, 0));
        Ui.OnNextDialog(d =>
        {
            var files = Ui.Get<ListView>(d, "lvFiles");
            Assert.Equal(4, files.Items.Count);
            foreach (ListViewItem item in files.Items) item.Selected = true;
            Ui.Get<Button>(d, "cmdSelectTheseFiles").PerformClick();
        });
        Ui.Click(form, "mnuLoadAllInstances");

        // Selecting every listed file loads both runs, four entries each, which gives eight rows.
        Assert.Equal(8, Ui.Rows(form).Length);
    }

    [Fact]
    public void RemoteInstance_IsDownloadedThroughTheEngineAndLoaded()
    {
        var station = Ui.NewDir();
        var remote = Ui.NewLog(station + "Log" + Path.DirectorySeparatorChar);
        remote.AddLogItem("Remote entry", BeltadorEvents.CycleStartCompleted);
        remote.ForceWriteLogFile();

        var form = Open(Ui.NewLog(), "http://127.0.0.1:" + new EngineStandIn.Engine(station).Listen(0));
        // The form's own log is new and never written, so the only run this week is the remote
        // one. Loading it shows just "Remote entry".
        Ui.Get<ToolStripMenuItem>(form, "mnuThisWeek").DropDownItems[0].PerformClick();
        Assert.Equal(new[] { "Remote entry" }, Ui.Rows(form));
    }

    [Fact]
    public void DeleteLogs_RemovesFilesOlderThanTheChosenAgeOrAll()
    {
        var log = SampleLog();
        var old = EarlierRun(log, DateTime.Now.AddDays(-40));
        // Both the name date and the write time are set 40 days back, so either way of judging age
        // marks the copy as old.
        File.SetLastWriteTime(old, DateTime.Now.AddDays(-40));
        var form = Open(log);

        Ui.Click(form, "daysToolStripMenuItem");
        // WaitFor pumps messages while polling, so deletion work that finishes after the click can
        // complete. Afterwards only the current segment remains, and "all logs" then empties the
        // folder.
        Ui.WaitFor(() => !File.Exists(old));
        Assert.Single(Directory.GetFiles(log.LogPath));
        Ui.Click(form, "allLogsToolStripMenuItem");
        Ui.WaitFor(() => Directory.GetFiles(log.LogPath).Length == 0);
    }

    [Fact]
    public void SendInOutlook_ComposesTheEntryWithTheLogFileAttached()
    {
        var log = SampleLog();
        var form = Open(log);
        Ui.Row(form, "Write failed").Selected = true;

        // Disposing the timer after the click makes sure no leftover answer lands on a later
        // dialog.
        using (Ui.PressOnNextDialog("OK"))
            Ui.Click(form, "emailThisEntryToolStripMenuItem");

        var mail = Application.OpenForms.Cast<Form>().Single(f => f.Text == "BrideVia - S1111111 - Message");
        // The body is expected to carry the entry's error text, and the attachment label the
        // current segment's file name.
        Assert.Contains("Error Message: Timeout", Ui.All(mail).Single(c => c.Name == "txtBody").Text);
        Assert.Contains(log.BaseFileName() + "_Segment_0001.xml", Ui.All(mail).Single(c => c.Name == "lblAttached").Text);
        mail.Close();
    }

    [Fact]
    public void MessageDisplay_ReturnsTheButtonPressed()
    {
        Ui.PressOnNextDialog("No");
        // Each press is queued before construction, so the constructor is expected to show the
        // message modally and keep the pressed button's result. "Okay" maps to DialogResult.OK.
        Assert.Equal(DialogResult.No, new MessageDisplay("Remove?", "Remove the entry?", Theme.Themes.Question, ButtonType.YesNo).DialogResult);
        Ui.PressOnNextDialog("Okay");
        Assert.Equal(DialogResult.OK, new MessageDisplay("Saved.", Theme.Themes.Success).DialogResult);
    }
}
