/*
 * Runs serial instrument classes with no open port: small subclasses expose their protected queues
 * and steps so each test can drive them directly. Row builds the one configuration row the
 * instrument constructors read. Quiesce is called right after construction, so the test, not the
 * poll timer, decides when messages are enqueued. The tests cover polling by read condition on the
 * leak detector, queued writes and result parsing on the hypot tester, line splitting and regex
 * validation on the ASCII device, and tag generation from the hypot setup form.
 */
using System;
using System.Data;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using AlveZa.Global;
using CytaLio.Device;
using CytaLio.Device.GenericSerial;
using CytaLio.Device.Hypot;
using INGEAR.NET.Interfaces;
using Xunit;
using Tag = AlveZa.Components.Tags.Tag;

namespace CytaLio.Tests
{
    /// <summary>
    /// Mono cannot open a pseudo-terminal as a serial port (setting DTR fails on it), so these
    /// instruments run without a port: the poll timer is stopped and the steps it takes are called
    /// in turn.
    /// </summary>
    public class SerialDeviceTests
    {
        /// <summary>
        /// Builds a one-row table whose column names are the ones the device constructors read.
        /// Each column is typed object, so enum members and the DeviceType are stored unconverted,
        /// and Optional holds DBNull. Name is the DeviceType's own name.
        /// </summary>
        private static DataRow Row(DeviceType type)
        {
            var table = new DataTable();
            foreach (var column in new[] {"PortType", "PortNumber", "BaudRate", "StopBits", "DataBits", "Parity", "Handshake", "DeviceName", "Terminator", "Name", "Optional"})
                table.Columns.Add(column, typeof(object));
            return table.Rows.Add(SharedSerialEnumerations.SerialPortType.DefaultFramework, 99, SharedSerialEnumerations.BaudRate.SerialBaudRate_19200,
                StopBits.One, 8, Parity.None, Handshake.None, type, "CR", type.ToString(), DBNull.Value);
        }

        /// <summary>Stops the poll timer; a tick under way restarts the port once more, so wait until none does.</summary>
        private static void Quiesce(AbstractGbipDevice device)
        {
            // Repeats until a whole pass leaves LastDisconnectedTime unchanged. If the value moved
            // during Shutdown or the 200 ms sleep after it, a tick has restarted the port, so the
            // device is shut down again.
            DateTime seen;
            do
            {
                seen = device.LastDisconnectedTime;
                device.Shutdown();
                Thread.Sleep(200);
            } while (seen != device.LastDisconnectedTime);
        }

        private class E3000 : InficonE3000
        {
            /// <summary>
            /// Quiesces inside the constructor, so no poll has run by the time the test makes its
            /// first call.
            /// </summary>
            public E3000(DataRow row) : base(row) => Quiesce(this);

            /// <summary>
            /// Sets InCycle, then runs the same enqueue step a poll tick would take, and returns
            /// the tag names then held in commandQueue.
            /// </summary>
            public string[] Due(bool inCycle)
            {
                InCycle = inCycle;
                EnqueueMessages();
                return commandQueue.Select(f => f.TagName).ToArray();
            }
        }

        private class Hypot : HypotDevice
        {
            public Hypot(DataRow row) : base(row) => Quiesce(this);
            /// <summary>
            /// ToArray returns a snapshot of writeQueue, so the assertions can inspect queued
            /// writes without dequeuing them.
            /// </summary>
            public GbipDeviceField[] Writes => writeQueue.ToArray();
        }

        private class Scale : ASCIISerialDevice
        {
            public Scale(DataRow device, DataRow[] validators, DataRow[] accepted) : base(device, validators, accepted) { }
            /// <summary>
            /// Converts the text to ASCII bytes, passes them through OnIncomingBinaryBlock and
            /// hands the result to PacketReceived.
            /// </summary>
            public void Receive(string text) => PacketReceived(OnIncomingBinaryBlock(Encoding.ASCII.GetBytes(text)));
        }

        [Fact]
        public void FieldsArePolledByTheirReadCondition()
        {
            var device = new E3000(Row(DeviceType.E3000));
            // With the cycle idle, only fields whose read condition holds outside a cycle come
            // back, such as InficonStatus.
            var idle = device.Due(false);
            Assert.Contains("InficonStatus", idle);
            Assert.DoesNotContain("InficonIGuideProgramName", idle);
            Assert.DoesNotContain("InficonStart", idle);
            // The point-indexed fields are due relative to this value. With 4, Point_5 is polled
            // and Point_6 is not.
            device.Fields["InficonIGuideCurrentPoint"].Value = "4";
            var inCycle = device.Due(true);
            Assert.Contains("InficonIGuideProgramName", inCycle);
            Assert.Contains("InficonIGuideLeakRate_Point_5", inCycle);
            Assert.DoesNotContain("InficonIGuideLeakRate_Point_6", inCycle);
        }

        [Fact]
        public void WriteTagQueuesACopyOfTheField()
        {
            var hypot = new Hypot(Row(DeviceType.HYPOT));
            // Each Tag carries a short value. A known field returns SUCCESS and queues one entry.
            Assert.Equal((int) DeviceErrorReturn.SUCCESS, hypot.WriteTag(new Tag("HypotClear", "G", "", Tag.Tag_Type.Int, 0, "", (short) 1)));
            Assert.Equal((int) DeviceErrorReturn.SUCCESS, hypot.WriteTag(new Tag("HypotSelectedStep", "G", "", Tag.Tag_Type.Int, 0, "", (short) 3)));
            // An unknown field name returns ERROR and queues nothing, so only two writes follow.
            Assert.Equal((int) DeviceErrorReturn.ERROR, hypot.WriteTag(new Tag("NoSuchField", "G", "", Tag.Tag_Type.Int, 0, "", (short) 1)));
            // The queue keeps the order of the calls, and each entry carries its field's write
            // command.
            Assert.Equal(new[] {"*CLS", "SS %%"}, hypot.Writes.Select(f => f.WriteCommand));
            Assert.Equal("3", hypot.Writes[1].Value);
            Assert.Equal(GbipDeviceField.DeviceCommandMode.CommandModeWrite, hypot.Writes[1].CommandMode);
            // The field held by the device keeps a null Value, while the queued entry holds 3, so
            // WriteTag queued a copy of the field.
            Assert.Null(hypot.Fields["HypotSelectedStep"].Value);
        }

        [Fact]
        public void HypotRunTestsThrowsOnceItsRetriesFail()
        {
            var hypot = new Hypot(Row(DeviceType.HYPOT));
            // No port is open, so every retry fails and RunTests is expected to end in an
            // exception.
            Assert.ThrowsAny<Exception>(() => hypot.RunTests());
        }

        [Fact]
        public void HypotResultsFillTheirKeysAndCodesLookUp()
        {
            // ParameterGroup members are shared static objects, so values set by one test are
            // still there for the next.
            Assert.Equal("1000,0.000,1.0,0.00", ParameterGroup.Continuity.ToString());
            // ConsumeResults fills GroundBond's Mapping from one comma-separated result line. Keys
            // the line does not supply read N/A, as LO_Limit does here.
            ParameterGroup.GroundBond.ConsumeResults("01,GND,PASS,25.00,60,6.00,1.0");
            Assert.Equal("PASS", ParameterGroup.GroundBond.Mapping["Status"]);
            Assert.Equal("60", ParameterGroup.GroundBond.Mapping["HI_Limit"]);
            Assert.Equal("N/A", ParameterGroup.GroundBond.Mapping["LO_Limit"]);
            Assert.Equal(10121, HypotCodeLookup.LookupGroundBondCode("hi-limit"));
            // An unknown name looks up as -1 rather than throwing.
            Assert.Equal(-1, HypotCodeLookup.LookupCode("Nope"));
        }

        [Fact]
        public void AsciiDeviceSplitsLinesAndValidatesValues()
        {
            var table = new DataTable();
            foreach (var column in new[] {"DeviceName", "PortName", "BaudRate", "Parity", "DataBits", "StopBits", "Handshake", "Delimiter", "TrimValue", "DefaultTagRegex"})
                table.Columns.Add(column);
            var rules = new DataTable();
            foreach (var column in new[] {"Name", "RegexMatch", "ValueRegex", "AcceptedValueRegex", "ErrorValue"}) rules.Columns.Add(column);
            // The rule matches lines starting with WT and captures the number. It accepts the
            // value only if it has exactly one decimal digit; any other value becomes the
            // ErrorValue, BAD.
            var rule = rules.Rows.Add("Weight", "^WT", @"^WT\s+([\d.]+)", @"^\d+\.\d$", "BAD");
            // Delimiter 13,10 makes CR LF the line end. TrimValue is true, and DefaultTagRegex
            // splits name=value lines that no rule matches.
            var device = new Scale(table.Rows.Add("Scale", "COM98", "9600", "0", "8", "1", "0", "13,10", "true", @"^(\w+)=(.*)$"), new[] {rule}, new[] {rule});
            device.Receive("WT 12.5\r\nTEMP= 21 \r\nWT 1");
            // This chunk completes the partial WT 1 line left by the previous call, so the buffer
            // across calls yields WT 123.
            device.Receive("23\r\n");
            device.Dispose();
            var lines = device.DataQueue.Select(Encoding.ASCII.GetString).ToArray();
            // The lines stored in DataQueue keep their spaces; trimming is applied only when they
            // are validated.
            Assert.Equal(new[] {"WT 12.5", "TEMP= 21 ", "WT 123"}, lines);
            Assert.Equal(Tuple.Create("Weight", "12.5"), device.ProcessRegexValidators(lines[0]));
            // No rule matches TEMP, so the default regex names the tag, and the trim takes the
            // spaces off 21.
            Assert.Equal(Tuple.Create("TEMP", "21"), device.ProcessRegexValidators(lines[1]));
            // WT 123 matches the rule, but 123 has no decimal part and fails the accepted pattern,
            // so BAD comes back.
            Assert.Equal(Tuple.Create("Weight", "BAD"), device.ProcessRegexValidators(lines[2]));
        }

        [Fact]
        public void HypotSetupAddsTagsForTheCheckedTests()
        {
            var path = Configuration.ConfigurationDataPath + "Tag.xml";
            // Overwrites Tag.xml in the configuration folder, so the expected list starts with
            // this single existing tag.
            File.WriteAllText(path, "<TAGS><TAG><Name>Existing</Name><GroupName>G</GroupName><Source /><TagType>7</TagType><BitPos>0</BitPos></TAG></TAGS>");
            using (var form = new HypotSetup())
            {
                form.Show();
                ((CheckBox) form.Controls.Find("ContBox", true).Single()).Checked = true;
                ((Button) form.Controls.Find("tagButton", true).Single()).PerformClick();
                // ForestGreen on the button marks the tag write as done.
                Assert.Equal(System.Drawing.Color.ForestGreen, form.Controls.Find("tagButton", true).Single().BackColor);
            }

            var names = XDocument.Load(path).Descendants("Name").Select(n => n.Value).ToList();
            // Checking only the continuity box appends its status, limit, preset, pass and run
            // tags after the existing one, followed by HipotParamFail.
            Assert.Equal(new[] {"Existing", "CONT_Status", "CONT_HI_Limit", "CONT_Dwell_Time", "PRESET_CONT_HI_Limit", "PRESET_CONT_LO_Limit",
                "PRESET_CONT_Dwell_Time", "PRESET_CONT_Offset", "CONT_Pass", "CONT_Run", "HipotParamFail"}, names);
        }
    }
}
