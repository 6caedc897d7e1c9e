/*
 * Lists the XML files in a folder whose names begin with a base name, grouped under coloured run
 * heading rows, and raises FilesSelected with the paths of the file rows the user selects.
 * DisplayDialog stores the folder and base name, rebuilds the list, then shows the form modally,
 * so every call starts from a fresh list. Heading rows are told apart from file rows only by their
 * dark blue background. File rows carry their path in Tag; heading rows carry nothing.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace AlveZa
{
    public partial class FileSelectionForm
    {
        public FileSelectionForm()
        {
            InitializeComponent();
        }

        public delegate void FilesSelectedEventHandler(object sender, string[] sFiles);

        public event FilesSelectedEventHandler FilesSelected;

        private string sFilePath = "";
        private string sBaseFileName = "";
        /// <summary>
        /// Run dates already given a heading row; cleared on each fill.
        /// </summary>
        private List<DateTime> dtDates = new List<DateTime>();

        public void DisplayDialog(string sPath, string sBaseName)
        {
            sFilePath = sPath;
            sBaseFileName = sBaseName;
            FillListView();
            ShowDialog();
        }

        private void FillListView()
        {
            string[] sFiles;
            System.DateTime runDate;

            lvFiles.Items.Clear();
            dtDates.Clear();
            // The pattern matches the base name followed by any text and ending in .xml. The
            // returned entries include the folder prefix, and that is what ends up in each row's
            // Tag.
            sFiles = System.IO.Directory.GetFiles(sFilePath, sBaseFileName + "*.xml");
            for (int i = 0, loopTo1 = sFiles.Length - 1; i <= loopTo1; i++)
            {
                var fiThis = new System.IO.FileInfo(sFiles[i]);
                runDate = LoggingUtility.GetOriginDateFromLogFileName(fiThis.Name);
                // A heading is inserted only for the first file seen with a given run date,
                // directly above that file's row.
                if (!dtDates.Contains(runDate))
                {
                    dtDates.Add(runDate);
                    AddNewRun(runDate);
                }

                var fileItem = lvFiles.Items.Add(runDate.ToString());
                fileItem.SubItems.Add(fiThis.Name);
                fileItem.Tag = sFiles[i];
            }
        }

        private void AddNewRun(DateTime runDate)
        {
            var headingItem = lvFiles.Items.Add("New Run");
            headingItem.SubItems.Add(runDate.ToLongDateString() + " " + runDate.ToLongTimeString());
            headingItem.BackColor = Color.DarkBlue;
            headingItem.ForeColor = Color.Yellow;
        }

        private void cmdSelectTheseFiles_Click(object sender, EventArgs e)
        {
            int i;

            // Walks backward because deselecting an item removes it from SelectedItems, so a
            // forward loop would skip the entry that shifts into the freed position.
            for (i = lvFiles.SelectedItems.Count - 1; i >= 0; i += -1)
            {
                if (lvFiles.SelectedItems[i].BackColor == Color.DarkBlue)
                {
                    // make it unselected
                    lvFiles.Items[lvFiles.SelectedItems[i].Index].Selected = false;
                }
            }

            // Nothing is raised when only headings, or nothing at all, were selected.
            if (lvFiles.SelectedItems.Count > 0)
            {
                string[] sFiles = new string[lvFiles.SelectedItems.Count];
                for (i = 0; i <= lvFiles.SelectedItems.Count - 1; i++)
                {
                    // Only file rows remain selected at this point, so every Tag here is the path
                    // stored in FillListView.
                    sFiles[i] = lvFiles.SelectedItems[i].Tag.ToString();
                }

                if (FilesSelected != null)
                {
                    FilesSelected(this, sFiles);
                }
            }
        }
    }
}
