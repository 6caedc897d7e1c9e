/*
 * Builds a calibration window for the tools listed in a file. The constructor deserializes the
 * tool list from the file's bytes, fetches every calibration record once, and gives each ToolPanel
 * the records whose ToolNumber text equals the tool's Number. The panels call back into
 * ShowHistory and ShowCalibration. A calibration writes to the engine through EngineCommand,
 * fetches the records again and puts a new panel in the old one's place. Host and Port form the
 * base address of every engine request.
 */
using AlveZa;
using AlveZa.Components.Tags;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using TormeMex;

namespace MeldeNor.HMI.Calibration
{
    /// <summary>The form of AlveZa.Global.Functions.GetTableDataFromDataservEngine: a GetData address in, its rows out.</summary>
    public delegate DataSet GetTableData(string getDataCommand, ref string message);

    /// <summary>
    /// Shows a ToolPanel for each tool of FluidCalibration.xml (a serialized ToolConfiguration list), with that
    /// tool's records of the engine's AdvancedFluidCalibration table, newest first.
    /// </summary>
    public class FluidCalibration : Form
    {
        private readonly TagList TagList;
        private readonly string Host;
        private readonly string Port;
        /// <summary>
        /// The caller supplies the delegate, so record queries go through it, while EngineCommand
        /// reads the engine directly.
        /// </summary>
        private readonly GetTableData GetTableData;

        public FluidCalibration(string host, string port, BeltaDorFile file, TagList tagList, GetTableData getTableData)
        {
            TagList = tagList;
            Host = host;
            Port = port;
            GetTableData = getTableData;
            Text = "Fluid Calibration";
            ClientSize = new System.Drawing.Size(1000, 600);
            // Malformed XML makes Deserialize throw, so the form is never built.
            var tools = (List<ToolConfiguration>)new XmlSerializer(typeof(List<ToolConfiguration>)).Deserialize(new MemoryStream(file.FileBytes));

            // Records are fetched once and filtered per tool in memory, with no query per tool.
            var records = Records();
            var toolsPanel = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoScroll = true };
            // Matching compares ToolNumber's string form with Number as text; a Number of "01"
            // does not match a ToolNumber of 1.
            foreach (ToolConfiguration tool in tools)
                toolsPanel.Controls.Add(new ToolPanel(tool, tagList, records.Where(record => record.ToolNumber.ToString() == tool.Number).ToList(), ShowHistory, ShowCalibration));
            Controls.Add(toolsPanel);
        }

        // The engine's AdvancedFluidCalibration records, newest first.
        private List<CalibrationRecord> Records()
        {
            string message = null;
            // A null DataSet short-circuits the whole ?. chain to the empty list; a non-null
            // DataSet must hold at least one table.
            return GetTableData($"http://{Host}:{Port}/GetData?Table=AdvancedFluidCalibration", ref message)?.Tables[0].Rows
                .Cast<DataRow>().Select(row => new CalibrationRecord(row)).OrderByDescending(record => record.Date).ToList()
                ?? new List<CalibrationRecord>();
        }

        // Opens the tool's history over this form.
        private void ShowHistory(ToolPanel toolPanel)
        {
            // The dialog's ClientSize is taken from the panel's own size before docking stretches
            // it.
            var history = new ToolHistoryPanel(toolPanel.ToolConfiguration, TagList, toolPanel.CalibrationData) { Dock = DockStyle.Fill };
            // Disposing the dialog after ShowDialog returns also disposes the history panel it
            // contains.
            using (var form = new Form { Text = toolPanel.ToolConfiguration.Description, ClientSize = history.Size })
            {
                form.Controls.Add(history);
                form.ShowDialog(this);
            }
        }

        // Opens the tool's calibration over this form: the values of its Requested, Displayed and KFactor tags and
        // the measured amount (its Measured tag's value until the operator enters the amount measured). Calibrate
        // writes the new K-factor, previous K-factor x displayed / measured, to the KFactor tag, adds the record to
        // the engine's AdvancedFluidCalibration table and shows the tool's panel anew.
        private void ShowCalibration(ToolPanel toolPanel)
        {
            ToolConfiguration tool = toolPanel.ToolConfiguration;
            var layout = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(10) };
            // Each call adds a label and a box to the two-column layout, so it fills one row; the
            // box's Name becomes its key in the values dictionary.
            TextBox Field(string name, string text, bool readOnly = true)
            {
                var box = new TextBox { Name = name, Text = text, ReadOnly = readOnly, Width = 200 };
                layout.Controls.Add(new Label { Text = name, AutoSize = true, Anchor = AnchorStyles.Left });
                layout.Controls.Add(box);
                return box;
            }
            // Values are written as invariant-culture text so Calibrate can parse them back the
            // same way; a missing tag list or tag gives an empty box.
            string Value(string tag) => Convert.ToString(TagList?.Tag(tag)?.Value, CultureInfo.InvariantCulture);
            TextBox requested = Field("Requested", Value(tool.RequestedTag));
            TextBox displayed = Field("Displayed", Value(tool.DisplayedTag));
            TextBox kFactor = Field("K-Factor", Value(tool.KFactorTag));
            TextBox measured = Field("Measured", Value(tool.MeasuredTag), false);
            TextBox operatorName = Field("Operator", SecurityManager.getInstance().CurrentUser?.Username, false);
            TextBox comment = Field("Comment", "", false);
            var calibrate = new Button { Text = "Calibrate", AutoSize = true };
            layout.Controls.Add(calibrate);

            using (var form = new Form { Text = tool.Description + " Calibration", ClientSize = new System.Drawing.Size(360, 240) })
            {
                calibrate.Click += (_, __) =>
                {
                    // Each box maps to its parsed number, or to null when parsing fails; under the
                    // invariant culture "1,5" does not parse.
                    var values = new[] { requested, displayed, kFactor, measured }.ToDictionary(box => box.Name, box =>
                        decimal.TryParse(box.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out decimal value) ? value : (decimal?)null);
                    // Because && binds tighter than ||, the above-zero check applies only to
                    // Measured; when every box is valid, FirstOrDefault gives a default pair whose
                    // Key is null.
                    string missing = values.FirstOrDefault(value => value.Value == null || value.Key == "Measured" && value.Value <= 0).Key;
                    if (missing != null)
                    {
                        MessageBox.Show(form, $"{missing} is not a number above 0.", form.Text);
                        return;
                    }
                    // For example, a K-factor of 1.2, Displayed 100 and Measured 96 give 1.2 × 100
                    // / 96 = 1.25; Measured was already checked to be above zero.
                    decimal kFactorNew = values["K-Factor"].Value * values["Displayed"].Value / values["Measured"].Value;
                    // Numbers are sent as invariant text and URL-escaped, so the decimal point
                    // keeps its form in the query string.
                    string Number(decimal value) => Uri.EscapeDataString(value.ToString(CultureInfo.InvariantCulture));
                    try
                    {
                        // The K-factor is written before the record is inserted; if the insert
                        // then throws, the tag already holds the new value when the error is
                        // shown.
                        EngineCommand($"WRITE?WRITESTYLE=KEYPAIR&{tool.KFactorTag}={Number(kFactorNew)}");
                        // Date_NEW is local time in the sortable "s" pattern.
                        EngineCommand("SetData?Table=AdvancedFluidCalibration&Insert=True" +
                            $"&ToolNumber_NEW={Uri.EscapeDataString(tool.Number)}&Date_NEW={DateTime.Now:s}" +
                            $"&Requested_NEW={Number(values["Requested"].Value)}&Measured_NEW={Number(values["Measured"].Value)}" +
                            $"&Displayed_NEW={Number(values["Displayed"].Value)}&KFactorPrevious_NEW={Number(values["K-Factor"].Value)}" +
                            $"&KFactorNew_NEW={Number(kFactorNew)}&Operator_NEW={Uri.EscapeDataString(operatorName.Text)}&Comment_NEW={Uri.EscapeDataString(comment.Text)}");
                    }
                    catch (Exception ex)
                    {
                        // On failure the dialog stays open, so the operator can correct the values
                        // and press Calibrate again.
                        MessageBox.Show(form, ex.Message, form.Text);
                        return;
                    }
                    // Records are fetched again so the new panel includes the record just
                    // inserted, newest first.
                    var panel = new ToolPanel(tool, TagList, Records().Where(record => record.ToolNumber.ToString() == tool.Number).ToList(), ShowHistory, ShowCalibration);
                    toolPanel.Parent.Controls.Add(panel);
                    // The new panel is added at the end, then moved to the old panel's index, so
                    // it takes the same spot in the flow layout.
                    toolPanel.Parent.Controls.SetChildIndex(panel, toolPanel.Parent.Controls.GetChildIndex(toolPanel));
                    // Disposing the old panel removes it from its parent's controls.
                    toolPanel.Dispose();
                    form.Close();
                };
                form.Controls.Add(layout);
                // ShowDialog blocks until Calibrate succeeds and closes the form, or until the
                // operator closes it.
                form.ShowDialog(this);
            }
        }

        // Sends a command to the engine; a response whose status is not 1 throws with the engine's message.
        private void EngineCommand(string command)
        {
            var response = new DataSet();
            // ReadXml fetches the URL and parses the XML reply into tables.
            response.ReadXml($"http://{Host}:{Port}/{command}");
            // Success is a ResponseStatus of "1" in the first Response row; otherwise the
            // ObjectData text becomes the exception message, which ShowCalibration displays.
            if (response.Tables["Response"].Rows[0]["ResponseStatus"].ToString() != "1")
                throw new InvalidOperationException(response.Tables["Response"].Rows[0]["ObjectData"].ToString());
        }
    }
}
