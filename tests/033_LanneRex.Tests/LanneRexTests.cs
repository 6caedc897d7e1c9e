/*
 * Tests the flowmeter tools and forms against a Meter that listens on a loopback TCP port.
 * FlowmeterTools is static: PortName, Open and Close decide which link every read and write uses,
 * so tests run one at a time. The constructor seeds the meter's registers and coil before each
 * test. The FTDisplay and RegisterSpy forms are driven by reflection on their private controls and
 * handlers, and the tests check both the meter's registers and what the rows show.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using FlowmeterDevice;
using LanneRex;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class LanneRexTests
{
    // The meter stand-in, reached through the port name as an RTU link over TCP; Scaling Method (38) and
    // Pulses/Unit (1100, a float) differ from their defaults.
    private readonly Meter _meter = new Meter();

    public LanneRexTests()
    {
        // Each entry is address=value. An f suffix marks a float across two registers, and a c
        // prefix marks a coil. By the later tests, 365 is Update Rate, 313 is Modbus Address and
        // coil 5 is Zero Calibration.
        foreach (var value in new[] {"1100=1600.5f", "1107=1", "38=75", "365=100", "1132=2", "313=1", "c5=true"})
            _meter.Set(value);
        // Port 0 lets the meter choose a free port, and Listen returns the port it chose.
        FlowmeterTools.PortName = "127.0.0.1:" + _meter.Listen(0);
    }

    /// <summary>
    /// Throws a NullReferenceException if no private instance field has that name.
    /// </summary>
    private static T Get<T>(object form, string name) =>
        (T) form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);

    private static void Call(object form, string name, params object[] args) =>
        form.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, args);

    private static ListViewItem Row(FTDisplay form, string description) =>
        Get<ListView>(form, "DataView").Items.Cast<ListViewItem>().First(i => i.Text == description);

    /// <summary>
    /// Selects only the target row, then double-clicks 5 px inside its value column (SubItems[1])
    /// so the handler sees a click in the value cell.
    /// </summary>
    private static void DoubleClick(FTDisplay form, string description)
    {
        Get<ListView>(form, "DataView").SelectedItems.Clear();
        Row(form, description).Selected = true;
        var cell = Row(form, description).SubItems[1].Bounds;
        Call(form, "DataView_MouseDoubleClick", null, new MouseEventArgs(MouseButtons.Left, 2, cell.X + 5, cell.Y + 5, 0));
    }

    private static void WaitFor(Func<bool> condition)
    {
        // Tries up to 60 times, 100 ms apart (about 6 s), and pumps messages so form timers can
        // run. The final assertion fails if the condition never holds.
        for (var i = 0; i < 60 && !condition(); i++) { Application.DoEvents(); Thread.Sleep(100); }
        Assert.True(condition());
    }

    [Fact]
    public void OpenReachesTheMeterAndCloseEndsTheLink()
    {
        Assert.True(FlowmeterTools.Open(9600));
        Assert.True(FlowmeterTools.ReadCoil(5));
        FlowmeterTools.Close();
        // After Close, every read on the link must throw.
        Assert.ThrowsAny<Exception>(() => FlowmeterTools.ReadCoil(5));
    }

    [Fact]
    public void RegistersFloatsAndCoilsAreWrittenAndReadBack()
    {
        FlowmeterTools.Open(9600);
        FlowmeterTools.WriteElement(365, (ushort) 250);
        FlowmeterTools.WriteElement(1100, 1600.0f, true);
        FlowmeterTools.WriteCoil(5, false);
        Assert.Equal(new ushort[] {250}, FlowmeterTools.ReadElement(365));
        // The float takes registers 1100 and 1101, low word first. 1600.0f has the IEEE 754 bits
        // 0x44C80000, so the words are {0x0000, 0x44C8}.
        Assert.Equal(new ushort[] {0x0000, 0x44C8}, _meter.Holding.Skip(1100).Take(2));
        Assert.Equal(1600.0f, FlowmeterTools.ToFloat(FlowmeterTools.ReadElement(1100, true)));
        Assert.False(FlowmeterTools.ReadCoil(5));
        FlowmeterTools.Close();
    }

    [Fact]
    public void LoadShowsTheMetersSettingsColouredAgainstTheirDefaults()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            Assert.Equal("1600.5", Row(form, "Pulses/Unit").SubItems[1].Text);
            // Rows that differ from their default are Tomato and a matching row is White. The
            // seeded coil row (true) shows SeaGreen.
            Assert.Equal(Color.Tomato, Row(form, "Pulses/Unit").BackColor);
            Assert.Equal(Color.Tomato, Row(form, "Scaling Method").BackColor);
            Assert.Equal(Color.White, Row(form, "Update Rate").BackColor);
            Assert.Equal(Color.SeaGreen, Row(form, "Zero Calibration").BackColor);
            form.Close();
        }
    }

    [Fact]
    public void PollingShowsValuesChangedOnTheMeter()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            // The change is made on the meter after the form has loaded, so only polling can bring
            // it to the row.
            _meter.Set("313=7");
            WaitFor(() => Row(form, "Modbus Address").SubItems[1].Text == "7");
            Assert.Equal(Color.Tomato, Row(form, "Modbus Address").BackColor);
            form.Close();
        }
    }

    [Fact]
    public void InlineEditWritesTheTypedNumberAndDoubleClickTogglesACoil()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            // Double-clicking the coil row flips coil 5 from its seeded true to false.
            DoubleClick(form, "Zero Calibration");
            Assert.False(_meter.Coils[5]);
            DoubleClick(form, "Update Rate");
            Get<TextBox>(form, "TxtEdit").Text = "250";
            // Return in the edit box commits the typed number to the selected row's register.
            Call(form, "TxtEdit_KeyUp", null, new KeyEventArgs(Keys.Return));
            Assert.Equal(250, _meter.Holding[365]);
            Assert.Equal(Color.Tomato, Row(form, "Update Rate").BackColor);
            form.Close();
        }
    }

    [Fact]
    public void InlineEditKeepsAWholeNumberAbove65535OutOfAWholeNumberRowOnly()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            DoubleClick(form, "Update Rate");
            Get<TextBox>(form, "TxtEdit").Text = "70000";
            Call(form, "TxtEdit_KeyUp", null, new KeyEventArgs(Keys.Return));
            // 70000 is above 65535, so the whole-number row keeps 100 in both the display and the
            // register.
            Assert.Equal(("100", 100), (Row(form, "Update Rate").SubItems[1].Text, (int) _meter.Holding[365]));
            DoubleClick(form, "Pulses/Unit");
            Get<TextBox>(form, "TxtEdit").Text = "70000";
            Call(form, "TxtEdit_KeyUp", null, new KeyEventArgs(Keys.Return));
            // On the float row, 70000 is accepted and written as a float, low word first, as at
            // 437.
            Assert.Equal(new ushort[] {0xB800, 0x4788}, _meter.Holding.Skip(1100).Take(2));
            form.Close();
        }
    }

    [Fact]
    public void SetToDefaultWithNoRowSelectedDoesNothing()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            Get<ListView>(form, "DataView").SelectedItems.Clear();
            Call(form, "setAsDefaultToolStripMenuItem_Click", null, EventArgs.Empty);
            // With nothing selected the click has no effect, and register 38 keeps its seeded 75.
            Assert.Equal(75, _meter.Holding[38]);
            form.Close();
        }
    }

    [Fact]
    public void SetToDefaultWritesTheDefaultAndShowsIt()
    {
        using (var form = new FTDisplay())
        {
            form.Show();
            Row(form, "Scaling Method").Selected = true;
            Call(form, "setAsDefaultToolStripMenuItem_Click", null, EventArgs.Empty);
            // 80 is the default for Scaling Method; once it is written, the row turns White.
            Assert.Equal(80, _meter.Holding[38]);
            Assert.Equal("80", Row(form, "Scaling Method").SubItems[1].Text);
            Assert.Equal(Color.White, Row(form, "Scaling Method").BackColor);
            form.Close();
        }
    }

    [Fact]
    public void RegisterSpyReadsARegisterAFloatAndACoil()
    {
        using (var spy = new RegisterSpy())
        {
            spy.Show();
            // Chooses the register kind by the radio button name, sets the address and float flag,
            // then clicks and returns the "address: value" label text.
            string Read(string type, string address, bool asFloat)
            {
                Get<RadioButton>(spy, type).Checked = true;
                Get<TextBox>(spy, "Address").Text = address;
                Get<CheckBox>(spy, "FloatData").Checked = asFloat;
                Get<Button>(spy, "ValueButton").PerformClick();
                return Get<Label>(spy, "RegisterValue").Text;
            }
            Assert.Equal("365: 100", Read("Holding", "365", false));
            Assert.Equal("1100: 1600.5", Read("Holding", "1100", true));
            Assert.Equal("5: True", Read("Coil", "5", false));
            spy.Close();
        }
    }
}
