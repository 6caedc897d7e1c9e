/*
 * These tests cover the fluid-calibration screens over a FluidCalibration table holding two
 * records for tool 1. They check that a ToolPanel shows the newest record and a placeholder when
 * it has none, and that the FluidCalibration form opens one panel per tool in the saved tool list
 * and asks for the AdvancedFluidCalibration table by URL. They also run a full calibration against
 * a live engine, which must write the new K-factor tag and append a record. The last test checks
 * that CalibrationRecord rejects a row missing a column.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using MeldeNor.HMI.Calibration;
using Xunit;

/// <summary>The calibration tiles over FluidCalibration rows.</summary>
public class CalibrationTests
{
    /// <summary>
    /// The newer record (Id 2, 5 March 2024, KFactorNew 1.05) is added before the older one (Id 1,
    /// 9 January 2024, KFactorNew 1.02), and both belong to ToolNumber 1.
    /// </summary>
    static DataTable FluidCalibration()
    {
        var table = new DataTable("FluidCalibration");
        table.Columns.Add("Id", typeof(long)); // as the engine's AdvancedFluidCalibration table holds it
        table.Columns.Add("ToolNumber", typeof(int));
        table.Columns.Add("Date", typeof(DateTime));
        foreach (string c in new[] { "Requested", "Measured", "Displayed", "KFactorPrevious", "KFactorNew" })
            table.Columns.Add(c, typeof(decimal));
        table.Columns.Add("Operator", typeof(string));
        table.Columns.Add("Comment", typeof(string));
        table.Rows.Add(2, 1, new DateTime(2024, 3, 5), 100m, 98.5m, 99m, 1.02m, 1.05m, "op", "");
        table.Rows.Add(1, 1, new DateTime(2024, 1, 9), 100m, 97m, 98m, 1.00m, 1.02m, "op", "");
        return table;
    }

    [Fact]
    public void ToolPanel_ShowsTheNewestRecord_AndHandsItselfToTheHistoryButton()
    {
        // Each row is wrapped in a CalibrationRecord, in table order.
        var records = FluidCalibration().Rows.Cast<DataRow>().Select(r => new CalibrationRecord(r)).ToList();
        ToolPanel shown = null;
        var tool = new ToolConfiguration("1", "Coolant meter");
        // The first callback stores whichever panel it is handed, so the history click can be
        // checked. The second callback does nothing.
        using (var panel = new ToolPanel(tool, null, records, p => shown = p, p => { }))
        {
            Assert.Equal("K-Factor: 1.05", Support.Field<Label>(panel, "KfactorLabel").Text);
            // 5 March 2024 is expected to show month first, as 03/05/2024.
            Assert.Equal("Date: 03/05/2024", Support.Field<Label>(panel, "LastCalibratedLabel").Text);
            // Clicking History hands the panel itself to the first callback.
            Support.Field<Button>(panel, "HistoryButton").PerformClick();
            Assert.Same(panel, shown);
        }
        // With no records, the K-factor label carries the placeholder text instead of a value.
        using (var empty = new ToolPanel(tool, null, new List<CalibrationRecord>(), p => { }, p => { }))
            Assert.Equal("No Calibration Records Yet!", Support.Field<Label>(empty, "KfactorLabel").Text);
    }

    [Fact]
    public void FluidCalibration_ShowsAPanelPerTool_WithItsRecords()
    {
        string path = Support.NewFolder() + "FluidCalibration.xml";
        using (var writer = new System.IO.StreamWriter(path)) // as the calibration administration saves it
            new System.Xml.Serialization.XmlSerializer(typeof(List<ToolConfiguration>)).Serialize(writer,
                new List<ToolConfiguration> { new ToolConfiguration("1", "Coolant meter"), new ToolConfiguration("2", "Oil meter") });
        // The form reads its tool list from this file, in the order it was saved.
        var file = new AlveZa.BeltaDorFile(path);
        var data = new DataSet();
        data.Tables.Add(FluidCalibration());
        string asked = null;
        // The delegate records the URL it is asked for and answers with the two-record table,
        // without reaching any engine.
        using (var form = new FluidCalibration("127.0.0.1", "19336", file, null, (string command, ref string message) => { asked = command; return data; }))
        {
            form.Show();
            // The panels sit inside the form's first control, one per configured tool, in file
            // order.
            var panels = form.Controls[0].Controls.OfType<ToolPanel>().ToList();
            Assert.Equal(new[] { "Coolant meter", "Oil meter" }, panels.Select(p => Support.Field<Label>(p, "ToolNameLabel").Text));
            Assert.Equal("K-Factor: 1.05", Support.Field<Label>(panels[0], "KfactorLabel").Text);
            // Every record belongs to ToolNumber 1, so the Oil meter tool (number 2) gets none.
            Assert.Equal("No Calibration Records Yet!", Support.Field<Label>(panels[1], "KfactorLabel").Text);
            // The URL is built from the address and port passed to the form, plus the table name
            // AdvancedFluidCalibration.
            Assert.Equal("http://127.0.0.1:19336/GetData?Table=AdvancedFluidCalibration", asked);
        }
    }

    [Fact]
    public void Calibrate_WritesTheNewKFactorToTheEngine_AndRecordsIt()
    {
        // EngineRun gives a live engine whose port the form and the checks below both use.
        using (var engine = new EngineRun())
        {
            string path = Support.NewFolder() + "FluidCalibration.xml";
            // The tool maps requested to ScaledMin, measured to ScaledMax, the K-factor to Scaled
            // and displayed to Raw, all in the Analog group.
            using (var writer = new System.IO.StreamWriter(path))
                new System.Xml.Serialization.XmlSerializer(typeof(List<ToolConfiguration>)).Serialize(writer, new List<ToolConfiguration> {
                    new ToolConfiguration("1", "Oil meter", requestedTag: "TAGGROUP::Analog::TAG::ScaledMin", measuredTag: "TAGGROUP::Analog::TAG::ScaledMax",
                        kFactorTag: "TAGGROUP::Analog::TAG::Scaled", displayedTag: "TAGGROUP::Analog::TAG::Raw") });
            // Starting values: requested 32, measured 0, K-factor 1.02, displayed 32.4.
            var tags = Support.Tags("Analog", ("ScaledMin", 32), ("ScaledMax", 0), ("Scaled", 1.02), ("Raw", 32.4));
            using (var form = new FluidCalibration("127.0.0.1", engine.Port.ToString(), new AlveZa.BeltaDorFile(path), tags, AlveZa.Global.Functions.GetTableDataFromDataservEngine))
            {
                // When the calibration overlay opens, the handler types 31.8 as the measured
                // amount and clicks the overlay's only button.
                using (Support.WhenShown<Form>(_ =>
                {
                    // An earlier test's toast may still be showing: the overlay is the form named after the tool.
                    var overlay = Application.OpenForms.Cast<Form>().Single(f => f.Text == "Oil meter Calibration");
                    overlay.Controls.Find("Measured", true)[0].Text = "31.8";
                    overlay.Controls[0].Controls.OfType<Button>().Single().PerformClick();
                }))
                    Support.Call(form, "ShowCalibration", form.Controls[0].Controls.OfType<ToolPanel>().Single()); // the panel's Calibrate

                // 1.02 x displayed 32.4 / measured 31.8
                string message = null;
                // 1.02 × 32.4 = 33.048, and 33.048 / 31.8 ≈ 1.03925, which rounds to 1.0392 at
                // four places.
                Assert.Equal(1.0392, Math.Round(double.Parse(AlveZa.Global.Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", engine.Port.ToString(), "TAGGROUP::Analog::TAG::Scaled", ref message)), 4));
                // The newest record is taken as the last row the engine returns.
                var record = new CalibrationRecord(AlveZa.Global.Functions.GetTableDataFromDataservEngine($"http://127.0.0.1:{engine.Port}/GetData?Table=AdvancedFluidCalibration", ref message).Tables[0].Rows.Cast<DataRow>().Last());
                // Requested 32 comes from the ScaledMin tag and KFactorPrevious from the K-factor
                // tag's value before the calibration.
                Assert.Equal((32m, 31.8m, 32.4m, 1.02m, 1.0392m), (record.Requested, record.Measured, record.Displayed, record.KFactorPrevious, Math.Round(record.KFactorNew, 4)));
                // The panel label shows the new K-factor to two places, so 1.0392 appears as 1.04.
                Assert.Equal("K-Factor: 1.04", Support.Field<Label>(form.Controls[0].Controls.OfType<ToolPanel>().Single(), "KfactorLabel").Text);
            }
        }
    }

    [Fact]
    public void CalibrationRecord_NeedsEveryField()
    {
        var table = FluidCalibration();
        table.Columns.Remove("Comment");
        // Without the Comment column the row cannot be read, and the constructor throws
        // InvalidConstraintException.
        Assert.Throws<InvalidConstraintException>(() => new CalibrationRecord(table.Rows[0]));
    }
}
