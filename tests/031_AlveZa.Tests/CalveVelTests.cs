/*
 * Tests that environment items turn their Value into the type named in DataType, and that the item
 * collection looks items up by index or by name. The tests also check that both default
 * environments convert every value, and that Directories creates its reserved folders under the
 * configured XMLPATH. Item builds an item from the first row whose Name matches.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using AlveZa;
using Xunit;

public class CalveVelTests
{
    /// <summary>
    /// The match is exact and case-sensitive. The string cast throws if Name is DBNull, and null is
    /// returned when no row matches.
    /// </summary>
    static CalveVelItem Item(DataSet ds, string name)
    {
        foreach (DataRow dr in ds.Tables["ENVIRONMENTITEM"].Rows)
            if ((string)dr["Name"] == name) return new CalveVelItem(dr);
        return null;
    }

    [Fact]
    public void Item_ValueIsConvertedToItsDataTypeAndLocationDefaults()
    {
        var dt = new DataTable("ENVIRONMENTITEM");
        dt.Columns.Add("Name"); dt.Columns.Add("Value"); dt.Columns.Add("Display"); dt.Columns.Add("DataType");
        // The table has no Location column, and Location is still "Generic".
        var item = new CalveVelItem(dt.Rows.Add("LiveFPS", "4", "Frames", "System.Int32"));
        Assert.Equal("Generic", item.Location);
        item.Value = "10";
        // Assigning the string "10" to a System.Int32 item stores the int 10.
        Assert.Equal(10, item.Value);
    }

    [Fact]
    public void Item_EnumValueIsTakenFromItsNumberText()
    {
        var ds = CalveVelItem.GetDefaultEnvironment();
        var dr = ds.Tables["ENVIRONMENTITEM"].Rows[0];
        // DataType is read from an assembly-qualified type name, here an enum.
        dr["DataType"] = typeof(DayOfWeek).AssemblyQualifiedName;
        var item = new CalveVelItem(dr);
        item.Value = "2";
        // The value must equal a boxed int 2, not DayOfWeek.Tuesday, because object equality
        // between the two is false.
        Assert.Equal(2, item.Value);
        item.Value = "Tuesday";
        // An enum member name is not parsed and gives null.
        Assert.Null(item.Value);
    }

    [Fact]
    public void Collection_ByIndexAndByNameLastMatchWins()
    {
        var ds = CalveVelItem.GetDefaultEnvironment();
        var col = new CalveVelItemCollection();
        var first = Item(ds, "SIQSerial");
        var second = Item(ds, "SIQSerial");
        col.Add(first);
        col.Add(Item(ds, "ControlHMI"));
        col.Add(second);
        Assert.Same(first, col[0]);
        Assert.Same(second, col["SIQSerial"]);
        // The name lookup is case-sensitive, and with duplicate names the one added last is
        // returned.
        Assert.Null(col["siqserial"]);
    }

    static void AssertEveryValueConverts(DataSet ds)
    {
        foreach (DataRow dr in ds.Tables["ENVIRONMENTITEM"].Rows)
        {
            var item = new CalveVelItem(dr);
            // Feeding the raw cell back through the setter runs the conversion. IsType then
            // requires the exact DataType, not a subtype.
            item.Value = dr["Value"];
            Assert.IsType(item.DataType, item.Value);
        }
    }

    [Fact]
    public void EngineDefaults_EveryItemTakesItsValue()
    {
        var ds = CalveVelItem.GetDefaultEnvironment();
        AssertEveryValueConverts(ds);
        Assert.Equal("S1015XXX", Item(ds, "SIQSerial").ToString());
    }

    [Fact]
    public void DashboardDefaults_EveryItemTakesItsValue()
    {
        var ds = CalveVelItem.GetDefaultDashboardEnvironment();
        AssertEveryValueConverts(ds);
        Assert.Equal(typeof(int), Item(ds, "UnitSkipTime").DataType);
    }

    [Fact]
    public void Directories_CreatesReservedFoldersUnderConfigPath()
    {
        string root = Path.Combine(Path.GetTempPath(), "cfg" + Guid.NewGuid().ToString("N"));
        // Replaces the whole shared Mappings dictionary, so later code in the same process sees
        // this root.
        AlveZa.Global.Args.Mappings = new Dictionary<string, string> { { "XMLPATH", root } };
        AlveZa.Global.Configuration.ClearDataPath();
        try
        {
            // In a root that does not exist yet, every reserved folder is missing and is reported
            // in RESERVED order.
            Assert.Equal(Directories.RESERVED, Directories.GetNonExistent());
            Assert.True(Directories.CreateAll());
            Assert.Empty(Directories.GetNonExistent());
            Assert.True(Directory.Exists(Path.Combine(root, "LOG")));
        }
        finally { Directory.Delete(root, true); }
    }
}
