/*
 * Shows a Log's entries in a list view and lets the user filter, highlight, search and pick a
 * severity, and load saved XML log files either from the local log folder or over HTTP from a
 * remote address. DisplayForm must set localLog before the form loads, and SetAddress must be
 * called before loading for the date menus to come from the remote address. Every change to the
 * filter and mark lists, the severity list or the loaded data ends in ShowLog, which rebuilds the
 * whole list from the item list it is given. LoadLogFiles replaces the contents of
 * localLog.LogItems with rows read from files and sets filesLoaded. Refresh and the email command
 * both check filesLoaded.
 */
using BeltadorMessaging;
using static BeltadorMessaging.Theme;
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml;

namespace AlveZa
{
    public partial class LogForm
    {
        /// <summary>
        /// Event types hidden from every redraw. Filter All adds them, and they are removed by
        /// unchecking their Filtered Types menu entry or by Clear All. Each type is kept in step
        /// with one menu entry under mnuFilteredTypes.
        /// </summary>
        private List<LogItem.BeltadorEvents> lstFilteredTypes = new List<LogItem.BeltadorEvents>();
        /// <summary>
        /// Individual entries hidden from every redraw. Both Clear All and Clear Specific Items
        /// empty this list.
        /// </summary>
        private List<LogItem> lstFilteredEntries = new List<LogItem>();
        /// <summary>
        /// Per-type highlight colours. ShowLog uses the first entry whose type matches, and each
        /// type is added at most once because mnuMarkAll_Click looks for an existing entry before
        /// adding one.
        /// </summary>
        private List<MarkedEvent> lstMarkedTypes = new List<MarkedEvent>();
        /// <summary>
        /// Per-entry highlight colours, matched by reference. ShowLog applies them after the type
        /// colours, so an entry mark wins over a type mark.
        /// </summary>
        private List<MarkedItem> lstMarkedItems = new List<MarkedItem>();
        /// <summary>
        /// Pairs a log entry with its highlight colour. The colour is a mutable field, so
        /// highlighting the entry again recolours the existing pair instead of adding a second one.
        /// </summary>
        private class MarkedItem
        {
            public LogItem LogItem;
            public Color MarkColor;
            public MarkedItem(LogItem li, Color markColor)
            {
                LogItem = li;
                MarkColor = markColor;
            }
        }
        /// <summary>
        /// Pairs an event type with its highlight colour. The colour is mutable so that
        /// re-highlighting a type updates it in place.
        /// </summary>
        private class MarkedEvent
        {
            public LogItem.BeltadorEvents EventType;
            public Color MarkColor;
            public MarkedEvent(LogItem.BeltadorEvents eventType, Color markColor)
            {
                EventType = eventType;
                MarkColor = markColor;
            }
        }
        private string searchString;
        /// <summary>
        /// The log being shown. Its LogItems list is the source for every full redraw, and
        /// LoadLogFiles clears and refills it in place.
        /// </summary>
        private Log localLog;
        /// <summary>
        /// Null means the log folder is local. Once SetAddress sets it, date discovery and instance
        /// loading go through HTTP requests to this address, and the date range command is refused.
        /// </summary>
        private string address;
        /// <summary>
        /// Copy of the log's path taken in DisplayForm. Load This Instance and the email
        /// attachments use it.
        /// </summary>
        private string sLogPath;
        /// <summary>
        /// Set by LoadLogFiles and cleared by Refresh. While it is set, Refresh asks before
        /// continuing and the email attaches loadedFiles instead of the current instance files.
        /// </summary>
        private bool filesLoaded;
        private string[] loadedFiles;
        /// <summary>
        /// Written into the email subject and body.
        /// </summary>
        public string SerialNumber { get; set; } = "S1111111";

        /// <summary>
        /// Indexed by the selected row of the severity list, so its order must match that list's
        /// six rows (All, Trace, Debug, Info, Error, Fatal). LogLevel.None at index 0 stands for
        /// All and disables the severity filter.
        /// </summary>
        private readonly LogLevel[] _severities = new LogLevel[] { LogLevel.None, LogLevel.Trace, LogLevel.Debug, LogLevel.Info, LogLevel.Error, LogLevel.Fatal };

        /// <summary>
        /// Builds the date menus first and then the icon list. The order of the images fixes the
        /// ImageIndex values used in ShowLog: 0 success, 1 warn, 2 error, 3 lightning, 4 debug, 5
        /// search, 6 fatal.
        /// </summary>
        private void frmLog_Load(object sender, EventArgs e)
        {
            PopulateMenus();

            lvLog.SmallImageList = new ImageList();
            lvLog.SmallImageList.Images.AddRange(new System.Drawing.Image[] { Properties.Resources.success, Properties.Resources.warn_icon, Properties.Resources.error, Properties.Resources.lightning, Properties.Resources.debug, Properties.Resources.search, Properties.Resources.fatal });
            ShowLog(localLog.LogItems);
        }
        /// <summary>
        /// Switches the form to a remote source and shows the otherwise hidden email menu item.
        /// </summary>
        public void SetAddress(string address)
        {
            this.address = address;
            emailThisEntryToolStripMenuItem.Visible = true;
        }
        /// <summary>
        /// Sorts each saved-log date into the first matching bucket, in this order: this week, this
        /// month, this quarter, this year, then ∞. Each pass removes the dates it placed, so later
        /// passes see only the rest. The loops walk backwards so that removing the current element
        /// does not shift any index still to be visited. Only the first four submenus are cleared
        /// before they are filled.
        /// </summary>
        private void PopulateMenus()
        {
            Array.ForEach(new ToolStripMenuItem[] { mnuThisWeek, mnuThisMonth, mnuThisQuarter, mnuThisYear }, mnu => mnu.DropDownItems.Clear());
            DateTime dtmToday = DateTime.Now;
            List<DateTime> uniqueDates = LoggingUtility.GetUniqueDates(address == null ? localLog.LogPath : address);
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                DateTime uniqueDate = uniqueDates[i];
                // Week numbers repeat every year, so the year must match too. Weeks start on
                // Sunday and use the system's first-week rule. A date in the final days of last
                // year that falls in the current Sunday week fails the year test and lands in ∞.
                if (uniqueDate.Year == dtmToday.Year && Microsoft.VisualBasic.DateAndTime.DatePart(Microsoft.VisualBasic.DateInterval.WeekOfYear, uniqueDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.System) == DateAndTime.DatePart(DateInterval.WeekOfYear, dtmToday, FirstDayOfWeek.Sunday, FirstWeekOfYear.System))
                {
                    AddDateMenu(uniqueDate, mnuThisWeek);
                    uniqueDates.Remove(uniqueDate);
                }
            }
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                DateTime uniqueDate = uniqueDates[i];
                if (uniqueDate.Year == dtmToday.Year && uniqueDate.Month == dtmToday.Month)
                {
                    AddDateMenu(uniqueDate, mnuThisMonth);
                    uniqueDates.Remove(uniqueDate);
                }
            }
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                DateTime uniqueDate = uniqueDates[i];
                // The quarter is compared within the same year, so a date in February and today's
                // date in March both give quarter 1 and match. Dates already taken by the week and
                // month passes are no longer in the list.
                if (uniqueDate.Year == dtmToday.Year && DateAndTime.DatePart(DateInterval.Quarter, uniqueDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) == DateAndTime.DatePart(DateInterval.Quarter, dtmToday, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1))
                {
                    AddDateMenu(uniqueDate, mnuThisQuarter);
                    uniqueDates.Remove(uniqueDate);
                }
            }
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                DateTime uniqueDate = uniqueDates[i];
                if (uniqueDate.Year == dtmToday.Year)
                {
                    AddDateMenu(uniqueDate, mnuThisYear);
                    uniqueDates.Remove(uniqueDate);
                }
            }
            // Whatever the four earlier passes left, including every date from earlier years, goes
            // under ∞.
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                DateTime uniqueDate = uniqueDates[i];
                AddDateMenu(uniqueDate, mnuInfinity);
                uniqueDates.Remove(uniqueDate);
            }
        }
        /// <summary>
        /// The caption is the long date plus the long time. The DateTime itself is kept in Tag,
        /// where LoadSpecificInstance reads it back when the item is clicked.
        /// </summary>
        private void AddDateMenu(DateTime dateTime, ToolStripDropDownItem parent)
        {
            if (parent == null)
                throw new ArgumentNullException(nameof(parent));
            var mnu = new ToolStripMenuItem(dateTime.ToLongDateString() + " " + dateTime.ToLongTimeString(), null, LoadSpecificInstance) { Tag = dateTime };
            parent.DropDownItems.Add(mnu);
        }

        /// <summary>
        /// Rebuilds the list view from list. It applies the severity selection first, then the type
        /// and entry filters, then the icon and colours by severity or event type, and finally any
        /// highlight colours. SuspendLayout and ResumeLayout wrap the rebuild so the rows are not
        /// laid out one by one.
        /// </summary>
        private void ShowLog(List<LogItem> list)
        {
            if (listView1.SelectedIndices.Count > 0)
            {
                int selectedIndex = listView1.SelectedIndices[0];
                LogLevel chosenLogLevel = _severities[selectedIndex];
                // FindAll returns a new list, so only this local copy is narrowed and the caller's
                // list is unchanged. With All (None) selected, every item passes.
                list = list.FindAll(item => chosenLogLevel == LogLevel.None || item.Severity == chosenLogLevel);
            }
            lvLog.SuspendLayout();
            lvLog.Items.Clear();
            for (int i = 0, loopTo = list.Count - 1; i <= loopTo; i++)
            {
                // An entry is skipped if its type is filtered or the entry itself is filtered.
                if (!lstFilteredTypes.Contains(list[i].BeltadorEvent) && !lstFilteredEntries.Contains(list[i]))
                {
                    string logType = list[i].BeltadorEvent.ToString();
                    var itemRow = lvLog.Items.Add(logType);
                    itemRow.Tag = list[i];
                    itemRow.SubItems.Add(list[i].Message);
                    // Columns follow the designer order: Type, Message, Event Date. The date is
                    // formatted in the current culture.
                    itemRow.SubItems.Add(list[i].LogDate.ToString(System.Globalization.CultureInfo.CurrentCulture));
                    // First, set manually the ones mapped to a LogLevel
                    if (list[i].Severity == LogLevel.Fatal)
                    {
                        itemRow.ImageIndex = 6;
                        itemRow.BackColor = ControlPaint.LightLight(Color.DarkRed);
                        itemRow.ForeColor = Color.White;
                    }
                    else if (list[i].Severity == LogLevel.Debug)
                    {
                        itemRow.ImageIndex = 4;
                        itemRow.BackColor = ControlPaint.LightLight(ControlPaint.LightLight(Color.LightSteelBlue));
                        itemRow.ForeColor = Color.Black;
                    }
                    else if (list[i].Severity == LogLevel.Trace)
                    {
                        itemRow.ImageIndex = 5;
                        itemRow.BackColor = ControlPaint.LightLight(ControlPaint.LightLight(Color.DarkCyan));
                        itemRow.ForeColor = Color.Black;
                    }
                    // Second, ignore these Beltador events, iterate others
                    else if (!(list[i].BeltadorEvent == LogItem.BeltadorEvents.RecipeFieldValueAssigned || list[i].BeltadorEvent == LogItem.BeltadorEvents.CustomizationCheckpoint) && (new string[] { "Fail", "Invalid", "Error", "Exception" }.Any(c => logType.Contains(c)) || list[i].Message.Contains("Error") || list[i].Severity == LogLevel.Error))
                    {
                        // Apart from the two exempt event types, an entry counts as an error when
                        // its type name contains Fail, Invalid, Error or Exception, or its message
                        // contains "Error". The match is case sensitive, so "error" does not
                        // count. Its Severity is then set to Error on the item itself. For
                        // example, an Info entry whose message is "Error reading file" becomes an
                        // Error entry, and choosing Error in the severity list will include it on
                        // later redraws.
                        list[i].Severity = LogLevel.Error;
                        itemRow.ImageIndex = 2;
                        itemRow.ForeColor = Color.Black;
                        itemRow.BackColor = ControlPaint.LightLight(ControlPaint.LightLight(Color.IndianRed));
                    }
                    else if (new string[] { "Unrecognized", "Malformed", "Missing" }.Any(c => logType.Contains(c)) || list[i].Severity == LogLevel.Warn)
                    {
                        // The two types exempt from the error rule can still reach this branch. A
                        // match writes Warn into the item's Severity, just as the error branch
                        // writes Error.
                        list[i].Severity = LogLevel.Warn;
                        itemRow.ImageIndex = 1;
                        itemRow.ForeColor = Color.Black;
                        itemRow.BackColor = ControlPaint.Light(Color.LightGoldenrodYellow);
                    }
                    // Iterate the rest
                    else if (list[i].BeltadorEvent == LogItem.BeltadorEvents.PluginMessage)
                    {
                        itemRow.ImageIndex = 3;
                        itemRow.ForeColor = Color.Black;
                        itemRow.BackColor = ControlPaint.LightLight(ControlPaint.LightLight(Color.CornflowerBlue));
                    }
                    else
                    {
                        itemRow.ImageIndex = 0;
                        itemRow.ForeColor = Color.Black;
                        itemRow.BackColor = Color.White;
                    }

                    // Only the first matching type mark is used. It replaces the background only,
                    // and the severity foreground colour stays.
                    for (int j = 0, loopTo1 = lstMarkedTypes.Count - 1; j <= loopTo1; j++)
                    {
                        if (lstMarkedTypes[j].EventType == list[i].BeltadorEvent)
                        {
                            itemRow.BackColor = lstMarkedTypes[j].MarkColor;
                            break;
                        }
                    }
                    // There is no break here, so if several marks referred to the same entry the
                    // last one would win. Because this loop runs after the type loop, an entry
                    // mark overrides a type mark.
                    for (int j = 0, loopTo2 = lstMarkedItems.Count - 1; j <= loopTo2; j++)
                    {
                        if (ReferenceEquals(lstMarkedItems[j].LogItem, list[i]))
                        {
                            itemRow.BackColor = lstMarkedItems[j].MarkColor;
                        }
                    }
                }
            }
            lvLog.ResumeLayout();
        }
        /// <summary>
        /// Clears the search box before redrawing the full item list. When files loaded from disk
        /// are shown, answering No leaves everything as it is, including filesLoaded.
        /// </summary>
        private void cmdRefresh_Click(object sender, EventArgs e)
        {
            SearchText.Text = "";
            if (filesLoaded && new MessageDisplay("Clear current entries?", "You are currently viewing log entries loaded from disk.  Refreshing the live log will clear the list of loaded entries.", Themes.Informative, ButtonType.YesNo).DialogResult == DialogResult.No)
            {
                return;
            }

            filesLoaded = false;
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Opens the context menu only on a right click with at least one row selected. The
        /// captions are reworded for single or multiple selection. Highlight All and the Previous
        /// and Subsequent items are hidden when several rows are selected, because they act on one
        /// entry.
        /// </summary>
        private void lvLog_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && lvLog.SelectedItems.Count > 0)
            {
                if (lvLog.SelectedItems.Count == 1)
                {
                    string type = ((LogItem)lvLog.SelectedItems[0].Tag).BeltadorEvent.ToString();
                    mnuFilterAll.Text = "Filter all '" + type + "' items";
                    mnuFilterThis.Text = "Filter this item";
                    mnuMarkAll.Text = "Highlight all '" + type + "' items";
                    mnuMarkAll.Visible = true;
                    mnuMarkThis.Text = "Highlight this entry";
                    mnuUnHighlight.Text = "Un-Highlight this entry";
                    mnuFilterPrevious.Visible = true;
                    mnuFilterSubsequent.Visible = true;
                }
                else
                {
                    mnuFilterAll.Text = "Filter all logs of these types";
                    mnuFilterThis.Text = "Filter these items";
                    mnuMarkAll.Visible = false;
                    mnuMarkThis.Text = "Highlight these entries";
                    mnuUnHighlight.Text = "Un-Highlight these enries";
                    mnuFilterPrevious.Visible = false;
                    mnuFilterSubsequent.Visible = false;
                }
                mnuPopUp.Show(lvLog, e.Location);
            }
        }

        /// <summary>
        /// The three detail boxes show Message, Error Message and Stack Trace only when exactly one
        /// row is selected. They are emptied for no selection or for several.
        /// </summary>
        private void lvLog_SelectedIndexChanged(object sender, EventArgs e)
        {
            bool oneSelection = lvLog.SelectedItems.Count == 1;
            txtERR.Text = oneSelection ? ((LogItem)lvLog.SelectedItems[0].Tag).ErrorMessage : "";
            txtMSG.Text = oneSelection ? ((LogItem)lvLog.SelectedItems[0].Tag).Message : "";
            txtTrace.Text = oneSelection ? ((LogItem)lvLog.SelectedItems[0].Tag).StackTrace : "";
        }

        /// <summary>
        /// Adds each selected entry to the hidden set at most once. The redraw then starts from the
        /// full log, so any search results on screen are replaced.
        /// </summary>
        private void mnuFilterThis_Click(object sender, EventArgs e)
        {
            for (int i = 0, loopTo = lvLog.SelectedItems.Count - 1; i <= loopTo; i++)
            {
                if (!lstFilteredEntries.Contains((LogItem)lvLog.SelectedItems[i].Tag))
                {
                    lstFilteredEntries.Add((LogItem)lvLog.SelectedItems[i].Tag);
                }
            }
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Each selected entry's type is added once, together with its checked entry in the
        /// Filtered Types menu, so the list and the menu stay in step. Selecting two rows of the
        /// same type adds a single filter.
        /// </summary>
        private void mnuFilterAll_Click(object sender, EventArgs e)
        {
            for (int i = 0, loopTo = lvLog.SelectedItems.Count - 1; i <= loopTo; i++)
            {
                if (!lstFilteredTypes.Contains(((LogItem)lvLog.SelectedItems[i].Tag).BeltadorEvent))
                {
                    lstFilteredTypes.Add(((LogItem)lvLog.SelectedItems[i].Tag).BeltadorEvent);
                    AddTypeFilterMenuItem(((LogItem)lvLog.SelectedItems[i].Tag).BeltadorEvent);
                }
            }
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// CheckOnClick lets one click uncheck the entry, which raises CheckedChanged and runs
        /// RemoveFilter. Tag carries the type back.
        /// </summary>
        private void AddTypeFilterMenuItem(LogItem.BeltadorEvents de)
        {
            var mnu = new ToolStripMenuItem(de.ToString()) { Tag = de, Checked = true, CheckOnClick = true };
            mnu.CheckedChanged += RemoveFilter;
            mnuFilteredTypes.DropDownItems.Add(mnu);
        }

        /// <summary>
        /// Acts only on uncheck. It removes the type from the filter list and drops the menu entry
        /// itself, so the entry cannot be checked again.
        /// </summary>
        private void RemoveFilter(object sender, EventArgs e)
        {
            var mnu = (ToolStripMenuItem)sender;
            if (!mnu.Checked)
            {
                lstFilteredTypes.Remove((LogItem.BeltadorEvents)mnu.Tag);
                mnuFilteredTypes.DropDownItems.Remove(mnu);
                ShowLog(localLog.LogItems);
            }
        }

        /// <summary>
        /// Shows every entry again by emptying both the type filter list and the entry filter list.
        /// </summary>
        private void mnuClearAllFilter_Click(object sender, EventArgs e)
        {
            lstFilteredEntries.Clear();
            lstFilteredTypes.Clear();
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Removes only the per-entry filters. Type filters stay in force.
        /// </summary>
        private void mnuClearSpecificFilter_Click(object sender, EventArgs e)
        {
            lstFilteredEntries.Clear();
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Works on the first selected row only; the menu item is shown only for a single
        /// selection. If the type already has a mark, that mark object is reused. Cancelling the
        /// colour dialog changes nothing and skips the redraw.
        /// </summary>
        private void mnuMarkAll_Click(object sender, EventArgs e)
        {
            LogItem li = (LogItem)lvLog.SelectedItems[0].Tag;
            MarkedEvent me = null;
            for (int i = 0, loopTo = lstMarkedTypes.Count - 1; i <= loopTo; i++)
            {
                if (lstMarkedTypes[i].EventType == li.BeltadorEvent)
                {
                    me = lstMarkedTypes[i];
                    break;
                }
            }
            var frm = Global.Functions.GetColorDialog();
            frm.AllowFullOpen = true;
            frm.FullOpen = true;
            frm.SolidColorOnly = false;
            if (frm.ShowDialog() == DialogResult.OK)
            {
                if (me == null)
                {
                    // A new mark adds a Highlighted Types menu entry, while an existing mark only
                    // gets its colour changed, so each type has at most one menu entry.
                    lstMarkedTypes.Add(new MarkedEvent(li.BeltadorEvent, frm.Color));
                    AddHighlightMenuItem(li.BeltadorEvent);
                }
                else
                {
                    me.MarkColor = frm.Color;
                }
                ShowLog(localLog.LogItems);
            }
        }

        /// <summary>
        /// Mirrors AddTypeFilterMenuItem for highlights. Unchecking the entry raises
        /// CheckedChanged, which runs RemoveHighlight.
        /// </summary>
        private void AddHighlightMenuItem(LogItem.BeltadorEvents de)
        {
            var mnu = new ToolStripMenuItem(de.ToString()) { Tag = de, Checked = true, CheckOnClick = true };
            mnu.CheckedChanged += RemoveHighlight;
            mnuHighlightedTypes.DropDownItems.Add(mnu);
        }

        /// <summary>
        /// On uncheck, removes the first mark for the tagged type and the menu entry, then redraws.
        /// </summary>
        private void RemoveHighlight(object sender, EventArgs e)
        {
            var mnu = (ToolStripMenuItem)sender;
            if (!mnu.Checked)
            {
                for (int i = 0, loopTo = lstMarkedTypes.Count - 1; i <= loopTo; i++)
                {
                    if (lstMarkedTypes[i].EventType == (LogItem.BeltadorEvents)mnu.Tag)
                    {
                        lstMarkedTypes.RemoveAt(i);
                        break;
                    }
                }
                mnuHighlightedTypes.DropDownItems.Remove(mnu);
                ShowLog(localLog.LogItems);
            }
        }

        /// <summary>
        /// One chosen colour applies to every selected entry. Entries that are already marked are
        /// recoloured rather than added twice. The redraw also runs after a cancelled dialog.
        /// </summary>
        private void mnuMarkThis_Click(object sender, EventArgs e)
        {
            var frm = Global.Functions.GetColorDialog();
            frm.AllowFullOpen = true;
            frm.FullOpen = true;
            frm.SolidColorOnly = false;
            if (frm.ShowDialog() == DialogResult.OK)
            {
                for (int i = 0, loopTo = lvLog.SelectedItems.Count - 1; i <= loopTo; i++)
                {
                    LogItem li = (LogItem)lvLog.SelectedItems[i].Tag;
                    MarkedItem mi = null;
                    for (int j = 0, loopTo1 = lstMarkedItems.Count - 1; j <= loopTo1; j++)
                    {
                        if (ReferenceEquals(lstMarkedItems[j].LogItem, li))
                        {
                            mi = lstMarkedItems[j];
                            break;
                        }
                    }
                    if (mi == null)
                    {
                        lstMarkedItems.Add(new MarkedItem(li, frm.Color));
                    }
                    else
                    {
                        mi.MarkColor = frm.Color;
                    }
                }
            }
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// For each selected row, a type highlight on its event type triggers a Yes/No question.
        /// Answering No keeps the type mark, so selecting three rows of that type asks up to three
        /// times; after a Yes, the later rows no longer find the mark and are not asked. The row's
        /// own entry mark is removed without asking.
        /// </summary>
        private void mnuUnHighlight_Click(object sender, EventArgs e)
        {
            for (int i = 0, loopTo = lvLog.SelectedItems.Count - 1; i <= loopTo; i++)
            {
                LogItem.BeltadorEvents eventType = ((LogItem)lvLog.SelectedItems[i].Tag).BeltadorEvent;
                for (int j = 0, loopTo1 = lstMarkedTypes.Count - 1; j <= loopTo1; j++)
                {
                    if (lstMarkedTypes[j].EventType == eventType)
                    {
                        var result = new MessageDisplay("Remove Highlight?", "Un-Highlight all '" + eventType.ToString() + "' events?  Choosing 'No' will leave all events of this type highlighted.", Themes.Question, ButtonType.YesNo).DialogResult;
                        if (result == DialogResult.Yes)
                        {
                            lstMarkedTypes.RemoveAt(j);
                        }
                        break;
                    }
                }
                for (int j = 0, loopTo2 = lstMarkedItems.Count - 1; j <= loopTo2; j++)
                {
                    if (ReferenceEquals(lstMarkedItems[j].LogItem, lvLog.SelectedItems[i].Tag))
                    {
                        lstMarkedItems.RemoveAt(j);
                        break;
                    }
                }
            }
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Removes both the per-entry and the per-type highlight colours, then redraws.
        /// </summary>
        private void mnuClearAllMarks_Click(object sender, EventArgs e)
        {
            lstMarkedItems.Clear();
            lstMarkedTypes.Clear();
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Removes only the per-entry colours. Type highlights stay in force.
        /// </summary>
        private void mnuClearSpecificItems_Click(object sender, EventArgs e)
        {
            lstMarkedItems.Clear();
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Loads every XML file in the log folder that starts with the current instance's base file
        /// name. The null sender tells LoadLogFiles there is no form to close.
        /// </summary>
        private void mnuLoadThisInstance_Click(object sender, EventArgs e)
        {
            string[] filesToOpen = Directory.GetFiles(sLogPath, localLog.BaseFileName() + "*.xml");
            LoadLogFiles(null, filesToOpen);
        }

        /// <summary>
        /// The selection form reports its files through FilesSelected. LoadLogFiles treats the
        /// non-null sender as that form and closes it.
        /// </summary>
        private void mnuLoadAllInstances_Click(object sender, EventArgs e)
        {
            var frmSelector = new FileSelectionForm();
            frmSelector.FilesSelected += LoadLogFiles;
            frmSelector.DisplayDialog(localLog.LogPath, "Log_" + localLog.Component);
        }

        /// <summary>
        /// Makes a web request with a 120-second timeout and reads the XML response into a DataSet
        /// shaped by the response schema. It then base64-deserializes the OBJECTDATA field of the
        /// first row and casts the result to a byte array. A caller-supplied DataSet skips loading
        /// the schema.
        /// </summary>
        public byte[] FetchFile(string sRetreivalCommand, DataSet dsGetFile = null)
        {
            if (dsGetFile == null)
            {
                dsGetFile = new DataSet();
                dsGetFile.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            }
            var wrtRequest = WebRequest.Create(sRetreivalCommand);
            wrtRequest.Timeout = 120000;
            using (var rdrResponse = XmlReader.Create(wrtRequest.GetResponse().GetResponseStream()))
            {
                dsGetFile.ReadXml(rdrResponse);
                return (byte[])Global.Functions.DeserializeFromBase64(dsGetFile.Tables[0].Rows[0]["OBJECTDATA"] as string);
            }
        }

        /// <summary>
        /// Turns the clicked date into the base file name for that date. Locally it loads every XML
        /// file whose name contains it. For a remote address it lists the remote Log folder,
        /// downloads the matching files into a local folder, and loads those copies. The date menus
        /// are rebuilt afterwards either way.
        /// </summary>
        private void LoadSpecificInstance(object sender, EventArgs e)
        {
            DateTime dtmToLoad = (DateTime)((ToolStripMenuItem)sender).Tag;
            string fileDate = Log.BaseFileNameFromDate(dtmToLoad);
            string filter = "*" + fileDate + "*.xml";
            if (address != null)
            {
                try
                {
                    fileDate = Log.BaseFileNameFromDate(dtmToLoad);
                    var toUse = new List<string>();
                    // The remote folder comes from the configuration path the address reports plus
                    // a Log subfolder. The answer is a serialized list of FileInfo that is
                    // filtered by name below.
                    string directoryInfoRequestUrl = address + "/GETDIRECTORYINFO?PATH=" + LoggingUtility.GetConfigurationDataPath(address) + "\\Log\\&TYPE=System";
                    DataSet dsDirInfo = new DataSet();
                    dsDirInfo.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                    dsDirInfo.ReadXml(directoryInfoRequestUrl);
                    var filesWithSameDate = (List<FileInfo>)Global.Functions.DeserializeFromBase64(dsDirInfo.Tables[0].Rows[0]["OBJECTDATA"] as string);
                    filesWithSameDate.FindAll(fi => fi.Name.Contains(fileDate)).ForEach(datedFile =>
                    {
                        byte[] dataBytes;
                        dataBytes = FetchFile(address + "/GETFILE?PATH=" + LoggingUtility.GetConfigurationDataPath(address) + "\\Log\\" + datedFile.Name + "&TYPE=byte");
                        string nodePath = address.Replace("http://", "").Replace(":", "_");
                        string logFolder = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory + "Files\\" + nodePath + "\\Log\\");
                        string fileName = Path.GetFullPath(logFolder + datedFile.Name);
                        // A file is skipped if its name resolves to a path outside logFolder or to
                        // the folder itself. Only files that pass are recorded, and only then is
                        // the folder created and the file written.
                        if (!fileName.StartsWith(logFolder, StringComparison.OrdinalIgnoreCase) || fileName.Length == logFolder.Length)
                            return;
                        toUse.Add(fileName);
                        Directory.CreateDirectory(logFolder);
                        File.WriteAllBytes(fileName, dataBytes);
                    });
                    // Whatever files were saved are loaded together. Any exception in the remote
                    // steps is caught here, nothing more is loaded, and PopulateMenus still runs.
                    LoadLogFiles(null, toUse.ToArray());
                }
                catch (System.Exception)
                {

                }
            }
            else
            {
                string[] fileList = Directory.GetFiles(localLog.LogPath, filter);
                LoadLogFiles(null, fileList);
            }
            PopulateMenus();
        }

        /// <summary>
        /// Merges every given file into one DataSet, reading each file's inline schema. It needs at
        /// least one file that holds a LOGITEM table. Rows are sorted by LogDate and then Sequence,
        /// so entries from several files interleave in time order.
        /// </summary>
        public void LoadLogFiles(object sender, string[] sFiles)
        {
            ToolStripMenuItem tsmiMenuSelection;

            if (sender != null)
            {
                ((Form)sender).Close();
            }

            DataSet dsLoadedLogs = new DataSet();
            for (int i = 0; i <= sFiles.Length - 1; i++)
            {
                // Reading files one after another into the same DataSet appends their rows to the
                // same tables.
                dsLoadedLogs.ReadXml(sFiles[i], XmlReadMode.ReadSchema);
            }

            var rows = dsLoadedLogs.Tables["LOGITEM"].Select("", "LogDate ASC, Sequence ASC");

            //Re-initialize the LogItems collecton, so as not to duplicate items
            localLog.LogItems.Clear();

            for (int i = 0, loopTo = rows.Length - 1; i <= loopTo; i++)
            {
                // Each of these columns must hold a value of the cast type. LogDate is assigned
                // after construction, to the item just added at the end of the list.
                localLog.LogItems.Add(new LogItem(
                    EventSequence: (int)rows[i]["Sequence"],
                    EventID: (LogItem.BeltadorEvents)rows[i]["BeltadorEvent"],
                    EventMessage: (string)rows[i]["Message"],
                    EventErrorMessage: (string)rows[i]["ErrorMessage"],
                    EventStackTrace: (string)rows[i]["StackTrace"],
                    EventArgs: null
                    ));
                localLog.LogItems[localLog.LogItems.Count - 1].LogDate = (DateTime)rows[i]["LogDate"];
            }

            // Records that the view now shows files from disk and which files they were. Refresh
            // and the email attachments rely on both.
            filesLoaded = true;
            loadedFiles = sFiles;
            ShowLog(localLog.LogItems);
        }

        private void mnuFilterPrevious_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Only available for a local log folder. With an address set, it shows a message and
        /// returns.
        /// </summary>
        private void mnuDateRange_Click(object sender, EventArgs e)
        {
            if (address != null)
            {
                Interaction.MsgBox("Not supported on dashboard.");
                return;
            }
            var frm = new DateTimePickerForm();
            frm.DatesChosen += LoadDates;
            frm.ShowDialog();
        }

        /// <summary>
        /// Keeps the saved-log dates between dtStart and dtStop inclusive. For each, it collects
        /// the files whose names start with the component-prefixed base name for that date, and
        /// loads them all at once. If no date falls in the range it returns without loading
        /// anything.
        /// </summary>
        private void LoadDates(object sender, DateTime dtStart, DateTime dtStop)
        {
            ((Form)sender)?.Close();
            var uniqueDates = LoggingUtility.GetUniqueDates(address == null ? localLog.LogPath : address);
            for (int i = uniqueDates.Count - 1; i >= 0; i += -1)
            {
                if (!(uniqueDates[i] >= dtStart && uniqueDates[i] <= dtStop))
                {
                    uniqueDates.RemoveAt(i);
                }
            }
            string[] fileList = null;
            for (int i = 0, loopTo = uniqueDates.Count - 1; i <= loopTo; i++)
            {
                DateTime date = uniqueDates[i];
                string prefix = localLog.Component;
                string fileDate = Log.BaseFileNameFromDateAndComponent(date, prefix);
                string filter = fileDate + "*.xml";
                string[] filesOnThisDate = Directory.GetFiles(localLog.LogPath, filter);
                if (fileList == null)
                {
                    fileList = filesOnThisDate;
                }
                else
                {
                    // This is the old length, the first free slot after resizing. For example,
                    // with 3 files so far and 2 new ones the array grows to 5 and the new files
                    // are copied in starting at index 3.
                    int intInsert = fileList.Length - 1 + 1;
                    Array.Resize(ref fileList, fileList.Length + filesOnThisDate.Length);
                    filesOnThisDate.CopyTo(fileList, intInsert);
                }
            }
            if (fileList == null)
                return;
            LoadLogFiles(null, fileList);
        }

        /// <summary>
        /// Matches the text case-insensitively against Message or ErrorMessage. An empty search
        /// matches every entry. ShowLog still applies the severity choice and the filters to the
        /// results.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            string searchText = SearchText.Text.ToLower();
            var searchResults = localLog.LogItems.FindAll(item => item.Message.ToLower().Contains(searchText) || item.ErrorMessage.ToLower().Contains(searchText));
            ShowLog(searchResults);
        }

        /// <summary>
        /// Clears the search and shows the full item list again.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {

            SearchText.Text = "";
            ShowLog(localLog.LogItems);
        }

        /// <summary>
        /// Builds a mail from the first selected entry and opens it in Outlook for the user to edit
        /// and send. If files from disk are being shown, those files are attached; otherwise the
        /// current instance's files from sLogPath are attached. Any failure on the way shows a
        /// single error box.
        /// </summary>
        private void emailThisEntryToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvLog.SelectedItems.Count > 0)
                {
                    var selectedItem = (LogItem)lvLog.SelectedItems[0].Tag;
                    string EmailBody = "Auto-Generated Message, SIQ Serial Number: " + SerialNumber + "\r\nMessage: " + ((LogItem)lvLog.SelectedItems[0].Tag).Message + "\r\nError Message: " + ((LogItem)lvLog.SelectedItems[0].Tag).ErrorMessage + "\r\nStack Trace: " + ((LogItem)lvLog.SelectedItems[0].Tag).StackTrace;
                    Type outlookAppType = Type.GetTypeFromCLSID(new Guid("0006F03A-0000-0000-C000-000000000046"));
                    // Mono has no COM: there the lookup yields no class, only a placeholder whose creation ends the process, so the
                    // class whose ProgId fits (Outlook.Application) is created by name.
                    if (Type.GetType("Mono.Runtime") != null)
                        outlookAppType = Type.GetType("Outlook.Application, Outlook");
                    Microsoft.Office.Interop.Outlook.Application oApp = (Microsoft.Office.Interop.Outlook.Application)Activator.CreateInstance(outlookAppType);
                    Microsoft.Office.Interop.Outlook._MailItem oMsg = (Microsoft.Office.Interop.Outlook._MailItem)oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem);
                    oMsg.Subject = "BrideVia - " + SerialNumber;
                    oMsg.BodyFormat = Microsoft.Office.Interop.Outlook.OlBodyFormat.olFormatHTML;
                    oMsg.Body = EmailBody;
                    foreach (string logFile in filesLoaded ? loadedFiles : Directory.GetFiles(sLogPath, localLog.BaseFileName() + "*.xml"))
                        oMsg.Attachments.Add(logFile, Microsoft.Office.Interop.Outlook.OlAttachmentType.olByValue);
                    // Display(false) opens the draft without blocking the form, so the mail is not
                    // sent from here.
                    oMsg.Display(false);
                }
            }
            catch (System.Exception)
            {
                MessageBox.Show("Error opening Outlook! Could not send mail!");
            }
        }

        private void daysToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DeleteLogs(30);
        }

        private void daysToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            DeleteLogs(90);
        }

        private void allLogsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // -1 asks DeleteLogs to remove every file regardless of age.
            DeleteLogs(-1);
        }

        /// <summary>
        /// Runs on a background task that is not awaited, over every file in the log folder,
        /// whatever its extension. Days counts whole days since creation: a file created 30 days
        /// and 23 hours ago gives 30, which is kept with a limit of 30, while one 31 days old is
        /// deleted. The list view is not refreshed afterwards.
        /// </summary>
        private void DeleteLogs(int days)
        {
            Task.Run(() =>
            {
                Array.ForEach(new DirectoryInfo(localLog.LogPath).GetFiles(), info =>
                {
                    if (DateTime.Now.Subtract(info.CreationTime).Days > days || days == -1)
                        info.Delete();
                });
            });
        }

        /// <summary>
        /// Changing the severity selection redraws from the full item list, so any search results
        /// on screen are replaced.
        /// </summary>
        private void listView1_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShowLog(localLog.LogItems);
        }
    }
}
