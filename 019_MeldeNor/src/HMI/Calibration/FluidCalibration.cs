using AlveZa;
using AlveZa.Components.Tags;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;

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

        public FluidCalibration(string host, string port, BeltaDorFile file, TagList tagList, GetTableData getTableData)
        {
            TagList = tagList;
            Text = "Fluid Calibration";
            ClientSize = new System.Drawing.Size(1000, 600);
            var tools = (List<ToolConfiguration>)new XmlSerializer(typeof(List<ToolConfiguration>)).Deserialize(new MemoryStream(file.FileBytes));

            string message = null;
            var records = getTableData($"http://{host}:{port}/GetData?Table=AdvancedFluidCalibration", ref message)?.Tables[0].Rows
                .Cast<DataRow>().Select(row => new CalibrationRecord(row)).OrderByDescending(record => record.Date).ToList()
                ?? new List<CalibrationRecord>();

            var toolsPanel = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoScroll = true };
            foreach (ToolConfiguration tool in tools)
                toolsPanel.Controls.Add(new ToolPanel(tool, tagList, records.Where(record => record.ToolNumber.ToString() == tool.Number).ToList(), ShowHistory, _ => { }));
            Controls.Add(toolsPanel);
        }

        // Opens the tool's history over this form.
        private void ShowHistory(ToolPanel toolPanel)
        {
            var history = new ToolHistoryPanel(toolPanel.ToolConfiguration, TagList, toolPanel.CalibrationData) { Dock = DockStyle.Fill };
            using (var form = new Form { Text = toolPanel.ToolConfiguration.Description, ClientSize = history.Size })
            {
                form.Controls.Add(history);
                form.ShowDialog(this);
            }
        }
    }
}
