/*
 * PLC tests build a controller from a one-row DataTable. They write a tag group, poll groups back
 * by event or direct read, list tags that do not exist and list programs. Logix tests match tags
 * by name, and SLC tests match them by their Source address over DF1.
 */
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Threading;
using AlveZa.Components.Tags;
using Xunit;

namespace CytaLio.Tests
{
    public class PlcTests
    {
        private static PLC NewPlc(string type, string address)
        {
            var table = new DataTable();
            // PLCName "Line1" matches the "PLC::Line1" source given to every TagGroup built here.
            foreach (var column in new[] {"IP", "PLCType", "DriverType", "PLCName"}) table.Columns.Add(column);
            return new PLC(table.Rows.Add(address, type, "ENET", "Line1"));
        }

        private static TagGroup Group(string name, long poll, params Tag[] tags)
        {
            var group = new TagGroup(name, "PLC::Line1", poll, "");
            foreach (var tag in tags) group.Tags.Add(tag);
            return group;
        }

        /// <summary>
        /// Each tag is built with 0 and an empty string for the remaining arguments. The value is
        /// left null for tags that are only read.
        /// </summary>
        private static Tag NewTag(string name, string source, Tag.Tag_Type type, object value = null) => new Tag(name, "G", source, type, 0, "", value);

        [Fact]
        public void LogixGroupIsWrittenAndPolledBack()
        {
            var plc = NewPlc("LOGIX", "logix-a");
            // Open returns a task whose result is 0 on success, and SetTagGroup returns 0 in the
            // same way.
            Assert.Equal(0, plc.Open().Result);
            Assert.Equal(0, plc.SetTagGroup(Group("Out", 0, NewTag("Speed", "", Tag.Tag_Type.DInt, 1200), NewTag("Ready", "", Tag.Tag_Type.Bool, true))));
            // The "In" group polls every 50 and must sit in TagList before BeginReading, which
            // hands each completed group to ReadComplete.
            plc.TagList.TagGroups.Add(Group("In", 50, NewTag("Speed", "", Tag.Tag_Type.DInt), NewTag("Ready", "", Tag.Tag_Type.Bool)));
            TagGroup read = null;
            var done = new ManualResetEventSlim();
            plc.ReadComplete += (sender, group) => { read = group; done.Set(); };
            plc.BeginReading();
            Assert.True(done.Wait(5000));
            plc.Close();
            Assert.Equal(1200, read.Tags["Speed"].Value);
            Assert.Equal(true, read.Tags["Ready"].Value);
        }

        [Fact]
        public void SlcAddressesTagsBySourceOverDf1()
        {
            var plc = NewPlc("SLC", "COM5");
            Assert.Equal(0, plc.Open().Result);
            // Setpoint and Actual differ in name but share N7:0, so reading Actual back as 5 shows
            // SLC tags are matched by Source.
            Assert.Equal(0, plc.SetTagGroup(Group("Out", 0, NewTag("Setpoint", "N7:0", Tag.Tag_Type.Int, (short) 5))));
            plc.TagList.TagGroups.Add(Group("In", 0, NewTag("Actual", "N7:0", Tag.Tag_Type.Int)));
            plc.BeginReading();
            // ReadTagGroup returns the group directly instead of through ReadComplete.
            Assert.Equal((short) 5, plc.ReadTagGroup("In", true).Tags["Actual"].Value);
        }

        [Fact]
        public void LogixListsProgramsAndMissingTags()
        {
            var plc = NewPlc("LOGIX", "logix-b");
            plc.Open().Wait();
            plc.SetTagGroup(Group("Out", 0, NewTag("Program:Main.Speed", "", Tag.Tag_Type.DInt, 1)));
            var list = new TagList();
            list.TagGroups.Add(Group("In", 0, NewTag("Program:Main.Speed", "", Tag.Tag_Type.DInt), NewTag("Program:Main.Missing", "", Tag.Tag_Type.DInt)));
            // Only the tag never written is reported. The static GetTagList lists Program:Main for
            // that address.
            Assert.Equal(new[] {"Program:Main.Missing"}, plc.GetNonExistentTags(list).Select(t => t.Name));
            Assert.Equal("Program:Main", PLC.GetTagList("logix-b").Single().Name);
        }

        [Fact]
        public void DevComLogixStopsAtTheLicenceCheck()
        {
            // Building a DevComLogix controller is expected to fail its licence check in the
            // constructor.
            Assert.Throws<LicenseException>(() => NewPlc("DevComLogix", "127.0.0.1"));
        }
    }
}
