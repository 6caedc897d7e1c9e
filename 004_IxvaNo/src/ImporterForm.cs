/*
 * Lays out every control in code, then drives two steps: Load Columns reads the chosen source
 * through Util.GetSourceFromInt and lists one grid row per column, and Import turns the fields and
 * those rows into an ImportData. Remove and rename choices come only from the grid, so an import
 * run without loading columns removes and renames nothing. Type choices travel as indexes to
 * Browse and the reader, but as type names to ProcessData.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using IxvaNo.Data;

namespace IxvaNo
{
    /// <summary>
    /// Main window: source and destination (type, file or connection string, table), the source's
    /// columns to remove or rename, merge and sort options; Import hands them to
    /// ImportDataAdapter.ProcessData.
    /// </summary>
    public class ImporterForm : Form
    {
        // Types in the index order of Util.GetSourceFromInt and Util.GetWriterFromInt (no Excel writer).
        private static readonly string[] SourceTypes = { "csv", "xml", "json", "mssql", "oracle", "excel" };
        /// <summary>
        /// Kept index for index with SourceTypes. An empty filter marks a database type: Browse
        /// then opens no dialog, and the box holds a connection string.
        /// </summary>
        private static readonly string[] FileFilters =
        {
            "CSV files|*.csv|All files|*.*", "XML files|*.xml", "JSON files|*.json|All files|*.*", "", "",
            "Excel files|*.xlsx;*.xls"
        };

        private readonly ComboBox cboSourceType = new ComboBox { Name = "cboSourceType", DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly TextBox txtSource = new TextBox { Name = "txtSource" };
        private readonly TextBox txtSourceTable = new TextBox { Name = "txtSourceTable" };
        private readonly CheckBox chkHeaders = new CheckBox { Name = "chkHeaders", Text = "First row holds headers", Checked = true, AutoSize = true };
        private readonly ComboBox cboDestinationType = new ComboBox { Name = "cboDestinationType", DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly TextBox txtDestination = new TextBox { Name = "txtDestination" };
        private readonly TextBox txtDestinationTable = new TextBox { Name = "txtDestinationTable" };
        /// <summary>
        /// Rows come only from LoadColumns, one per source column, because users can neither add
        /// nor delete them.
        /// </summary>
        private readonly DataGridView gridColumns = new DataGridView { Name = "gridColumns", AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false };
        private readonly CheckBox chkMerge = new CheckBox { Name = "chkMerge", Text = "Merge into destination on", AutoSize = true };
        private readonly TextBox txtSourceMergeColumn = new TextBox { Name = "txtSourceMergeColumn" };
        private readonly TextBox txtOutputMergeColumn = new TextBox { Name = "txtOutputMergeColumn" };
        private readonly CheckBox chkUpdateExisting = new CheckBox { Name = "chkUpdateExisting", Text = "Update existing rows", AutoSize = true };
        private readonly CheckBox chkSort = new CheckBox { Name = "chkSort", Text = "Sort by", AutoSize = true };
        private readonly TextBox txtSortColumn = new TextBox { Name = "txtSortColumn" };
        private readonly CheckBox chkSortNumeric = new CheckBox { Name = "chkSortNumeric", Text = "Numeric", AutoSize = true };
        private readonly Button btnLoadColumns = new Button { Name = "btnLoadColumns", Text = "Load Columns" };
        private readonly Button btnImport = new Button { Name = "btnImport", Text = "Import" };
        private readonly Label lblStatus = new Label { Name = "lblStatus", AutoSize = true };

        public ImporterForm()
        {
            Text = "Data Importer";
            ClientSize = new Size(760, 540);
            cboSourceType.Items.AddRange(SourceTypes);
            // Take(5) drops excel, so the destination list keeps the same indexes as the source
            // list for the first five types.
            cboDestinationType.Items.AddRange(SourceTypes.Take(5).ToArray());
            // Starting both lists on csv means SelectedItem and SelectedIndex are never empty, and
            // DropDownList lets the user pick only listed items.
            cboSourceType.SelectedIndex = 0;
            cboDestinationType.SelectedIndex = 0;

            var btnBrowseSource = new Button { Text = "...", Width = 30 };
            var btnBrowseDestination = new Button { Text = "...", Width = 30 };
            AddRow(12, "Source", cboSourceType, txtSource, btnBrowseSource, txtSourceTable);
            AddRow(44, "Destination", cboDestinationType, txtDestination, btnBrowseDestination, txtDestinationTable);
            Place(chkHeaders, 90, 76);
            Place(btnLoadColumns, 640, 72, 110);

            gridColumns.Columns.Add(new DataGridViewTextBoxColumn { Name = "Column", HeaderText = "Source column", ReadOnly = true, Width = 300 });
            gridColumns.Columns.Add(new DataGridViewCheckBoxColumn { Name = "Remove", HeaderText = "Remove", Width = 80 });
            gridColumns.Columns.Add(new DataGridViewTextBoxColumn { Name = "Rename", HeaderText = "Rename to", Width = 300 });
            Place(gridColumns, 12, 106, 736, 300);

            Place(chkMerge, 12, 420);
            Place(new Label { Text = "source column", AutoSize = true }, 200, 422);
            Place(txtSourceMergeColumn, 290, 418, 130);
            Place(new Label { Text = "= destination column", AutoSize = true }, 430, 422);
            Place(txtOutputMergeColumn, 560, 418, 130);
            Place(chkUpdateExisting, 200, 448);
            Place(chkSort, 12, 480);
            Place(txtSortColumn, 200, 478, 130);
            Place(chkSortNumeric, 340, 480);
            Place(btnImport, 640, 476, 110);
            Place(lblStatus, 12, 514);

            // SelectedIndex is read at click time, so the filter follows the current type; each
            // click makes a new dialog.
            btnBrowseSource.Click += (s, e) => Browse(new OpenFileDialog(), txtSource, cboSourceType.SelectedIndex);
            // A save dialog lets the destination name a file that does not exist yet.
            btnBrowseDestination.Click += (s, e) => Browse(new SaveFileDialog(), txtDestination, cboDestinationType.SelectedIndex);
            btnLoadColumns.Click += LoadColumns;
            btnImport.Click += Import;
        }

        private void AddRow(int top, string caption, ComboBox type, TextBox text, Button browse, TextBox table)
        {
            Place(new Label { Text = caption, AutoSize = true }, 12, top + 4);
            Place(type, 90, top, 80);
            Place(text, 180, top, 380);
            Place(browse, 564, top - 1);
            Place(new Label { Text = "Table", AutoSize = true }, 600, top + 4);
            Place(table, 640, top, 110);
        }

        /// <summary>
        /// A width or height of 0 keeps the control's own size; Place(chkMerge, 12, 420) only
        /// positions and adds the auto-sized box.
        /// </summary>
        private void Place(Control control, int left, int top, int width = 0, int height = 0)
        {
            control.Location = new Point(left, top);
            if (width > 0) control.Width = width;
            if (height > 0) control.Height = height;
            Controls.Add(control);
        }

        private static void Browse(FileDialog dialog, TextBox target, int typeIndex)
        {
            // Database types take a connection string, typed into the box.
            if (FileFilters[typeIndex] == "")
                return;
            dialog.Filter = FileFilters[typeIndex];
            // Seeding FileName opens the dialog on the current text; cancelling leaves the box as
            // it was.
            dialog.FileName = target.Text;
            if (dialog.ShowDialog() == DialogResult.OK)
                target.Text = dialog.FileName;
        }

        /// <summary>Reads the source with the chosen type and lists its columns.</summary>
        private async void LoadColumns(object sender, EventArgs e)
        {
            // The grid is cleared before the read, so a failed read leaves it empty rather than
            // showing the previous source's columns.
            gridColumns.Rows.Clear();
            try
            {
                // Type, header flag and table are taken now; changing any of them needs another
                // Load Columns to refresh the grid.
                var source = Util.GetSourceFromInt(cboSourceType.SelectedIndex, chkHeaders.Checked, txtSourceTable.Text);
                var model = await source.Read(txtSource.Text);
                foreach (var column in model.GetColumns())
                    gridColumns.Rows.Add(column.ColumnName, false, "");
                lblStatus.Text = $"{gridColumns.Rows.Count} columns in {txtSource.Text}";
            }
            catch (Exception ex)
            {
                // Catching here keeps a read failure in this async void handler from escaping to
                // the message loop; the message goes to the status label instead.
                lblStatus.Text = "Could not read the source: " + ex.Message;
            }
        }

        private async void Import(object sender, EventArgs e)
        {
            var data = new ImportData
            {
                SourceString = txtSource.Text,
                SourceTableName = txtSourceTable.Text,
                HasHeaders = chkHeaders.Checked,
                DestinationString = txtDestination.Text,
                DestinationTableName = txtDestinationTable.Text,
                ShouldMerge = chkMerge.Checked,
                UpdateExisting = chkUpdateExisting.Checked,
                SourceMergeColumn = txtSourceMergeColumn.Text,
                OutputMergeColumn = txtOutputMergeColumn.Text,
                ShouldSort = chkSort.Checked,
                SortColumn = txtSortColumn.Text,
                SortIsNumeric = chkSortNumeric.Checked
            };
            // Remove wins over Rename, so a ticked row is only removed. Equals treats a never-set
            // checkbox cell (null) as not ticked, and a blank Rename keeps the name.
            foreach (DataGridViewRow row in gridColumns.Rows)
            {
                var name = (string)row.Cells["Column"].Value;
                if (Equals(row.Cells["Remove"].Value, true))
                    data.RemovedColumns.Add(name);
                else if (!string.IsNullOrEmpty((string)row.Cells["Rename"].Value))
                    data.MappedColumns[name] = (string)row.Cells["Rename"].Value;
            }

            // The button is disabled while ProcessData runs, so a second click cannot start
            // another import; it is re-enabled whatever the result.
            btnImport.Enabled = false;
            lblStatus.Text = "Importing...";
            var model = await ImportDataAdapter.ProcessData(data, (string)cboSourceType.SelectedItem, (string)cboDestinationType.SelectedItem);
            // A null model is the only failure signal read here; otherwise the count comes from
            // the rows of the returned model.
            lblStatus.Text = model == null ? "Import failed." : $"Imported {model.GetRows().Count} rows into {data.DestinationString}";
            btnImport.Enabled = true;
        }
    }
}
