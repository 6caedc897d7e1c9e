/*
 * Modal dialog that lists every tag from a deep copy of a TagList and lets the user pick one by
 * double-clicking. The constructor clones the list through BinaryFormatter, fills the view with
 * all tags and hooks up the search timer. Typing restarts the timer, and each tick rebuilds the
 * view from the tags whose name, alias, group or value contains the search text. GetSelected wraps
 * the dialog, returns the double-clicked tag or null, and disposes the form.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using AlveZa.Components.Tags;

namespace MeldeNor.Engine.ManualOperation
{
    public partial class SimpleTagSelector : Form
    {
        public SimpleTagSelector(TagList taglist)
        {
            // Working on a clone keeps the dialog from altering the caller's TagList; the tag it
            // returns belongs to the copy, not to the original list.
            taglist = (TagList)Clone(taglist);
            InitializeComponent();

            if (taglist != null)
            {
                foreach (TagGroup group in taglist.TagGroups)
                {
                    foreach(Tag tag in group.Tags.Values)
                    {
                        // The initial listing highlights column 2, the Value column, for every
                        // tag.
                        AddToTagView(tag, 2, tagView);
                    }
                }
            }

            TagList = taglist;

            // Searching runs on the timer tick rather than on each keystroke. searchBox_TextChanged
            // restarts the 500 ms interval, so only a pause in typing starts a search.
            searchTimer.Tick += TextAltered;
        }

        private Tag selected;
        public TagList TagList { get; set; }

        /// <summary>
        /// Returns null when the dialog closes without a double-click, because selected is set only
        /// in tagView_DoubleClick.
        /// </summary>
        public static Tag GetSelected(TagList tagList)
        {
            Tag ret = null;

            var selector = new SimpleTagSelector(tagList);
            selector.ShowDialog();

            ret = selector.selected;

            selector.Dispose();

            return ret;
        }

        private void tagView_DoubleClick(object sender, EventArgs e)
        {
            if (tagView.SelectedItems.Count > 0)
            {
                // Item.Tag holds the Tag object stored by AddToTagView, so the cast recovers it;
                // setting DialogResult closes the modal dialog.
                selected = (Tag)tagView.SelectedItems[0].Tag;
                DialogResult = DialogResult.OK;
            }
        }
        protected void ClearListView()
        {
            // Off the UI thread the clear is queued with BeginInvoke and runs later; TextAltered
            // runs on a WinForms Timer tick on the UI thread, so it takes the direct path.
            if (tagView.InvokeRequired)
            {
                tagView.BeginInvoke(new Action(() => tagView.Items.Clear()));
                return;
            }
            tagView.Items.Clear();
        }

        private void AddToTagView(Tag t, int matchIdx, ListView view)
        {
            // The first column shows the alias unless it is empty or "N/A", and otherwise the
            // name; the third column shows the value only if it is a string, and is null
            // otherwise.
            ListViewItem item = new ListViewItem(
                                            new[] {
                                                (!string.IsNullOrEmpty(t.Alias) && t.Alias != "N/A") ? t.Alias : t.Name,
                                                t.GroupName,
                                                t.Value as string
                                            }
                                            )
            { UseItemStyleForSubItems = false };

            // matchIdx picks the cell painted green with white text (0 name, 1 group, 2 value);
            // turning off UseItemStyleForSubItems lets that cell's colors differ from the rest of
            // the row.
            item.SubItems[matchIdx].BackColor = Color.FromArgb(39, 174, 96);
            item.SubItems[matchIdx].ForeColor = Color.White;

            item.Tag = t;
            view.Items.Add(item);
        }

        private void TextAltered(object sender, EventArgs e)
        {
            ClearListView();

            // Lowercasing both sides makes the search case-insensitive; an empty box matches on
            // the first test for any tag whose name is set, which restores the full list.
            var searchText = searchBox.Text.ToLower();

            lock (searchText)
            {
                if (TagList != null)
                {
                    foreach (TagGroup gp in TagList.TagGroups)
                    {
                        foreach (Tag t in gp.Tags.Values)
                        {
                            // An exception from a null Name, Alias, GroupName or Value is
                            // swallowed and drops that tag from this search; a null alias drops
                            // the tag unless its name matches.
                            try
                            {
                                // The tests run in order, name or alias, then group, then value,
                                // and the first match decides the highlighted column; searching
                                // "pump" for a tag named Pump1 in group Pumps highlights column 0.
                                if (t.Name.ToLower().Contains(searchText) || t.Alias.ToLower().Contains(searchText))
                                {
                                    AddToTagView(t, 0, tagView);
                                }
                                else if (t.GroupName.ToLower().Contains(searchText))
                                {
                                    AddToTagView(t, 1, tagView);
                                }
                                else if (t.Value.ToString().ToLower().Contains(searchText))
                                {
                                    AddToTagView(t, 2, tagView);
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                }
            }
            
            // Stopping here gives one search per pause in typing; searchBox_TextChanged starts the
            // timer again on the next edit.
            searchTimer.Stop();
        }

        private void searchBox_TextChanged(object sender, EventArgs e)
        {
            searchTimer.Stop();
            searchTimer.Start();
        }

        /// <summary>
        /// A single formatter shared by both helpers, created on first use by either one.
        /// </summary>
        private static BinaryFormatter GlobalBinaryFormatter;

        public static object Clone(object obj)
        {
            if (obj == null) return null;

            // Serializing and then deserializing gives a deep copy, so obj's whole object graph
            // must be serializable; the result is a new object graph.
            return DeserializeFromMemoryStream(SerializeToMemoryStream(obj));
        }

        public static MemoryStream SerializeToMemoryStream(object obj)
        {
            MemoryStream memoryStream = new MemoryStream();
            if (GlobalBinaryFormatter == null)
            {
                GlobalBinaryFormatter = new BinaryFormatter();
            }

            GlobalBinaryFormatter.Serialize(memoryStream, obj);
            // Rewinds the stream so DeserializeFromMemoryStream reads from the start.
            memoryStream.Position = 0L;
            return memoryStream;
        }

        public static object DeserializeFromMemoryStream(MemoryStream ms)
        {
            if (GlobalBinaryFormatter == null)
            {
                GlobalBinaryFormatter = new BinaryFormatter();
            }

            // Reads from the stream's current position, which SerializeToMemoryStream leaves at 0.
            return GlobalBinaryFormatter.Deserialize(ms);
        }
    }
}
