/*
 * Unit tests for the tag model: Tag value conversion, defaults and change events; building a
 * TagGroup from database rows; lookups and merges in TagList and TagGroupCollection; and TagUtils
 * turning old tag tables and regex matches into tag lists. ListWith builds a list holding one
 * group with the given tags. OldTagTable builds a Tags table of string columns, and its column set
 * picks the conversion: Name, Block, Order and Scope for the block-based layout, or Name, FileAddr
 * and Size for address ranges. Tag.ValueChanged is static, so the first test filters on the sender
 * and unsubscribes in finally.
 */
using System;
using System.Collections.Generic;
using System.Data;
using AlveZa.Components.Tags;
using Xunit;

public class TagTests
{
    static TagList ListWith(string group, params Tag[] tags)
    {
        TagList list = new TagList();
        list.TagGroups.Add(new TagGroup(group, "", 0, ""));
        foreach (Tag t in tags) list.TagGroups[group].Tags.Add(t);
        return list;
    }

    static DataSet OldTagTable(string[] columns, params object[][] rows)
    {
        DataSet ds = new DataSet();
        DataTable dt = ds.Tables.Add("Tags");
        foreach (string c in columns) dt.Columns.Add(c, typeof(string));
        // A null cell in a row is stored as DBNull, which is how the SLC rows without a Size are
        // written.
        foreach (object[] r in rows) dt.Rows.Add(r);
        return ds;
    }

    [Fact]
    public void Value_ConvertsToTagTypeAndRaisesChangeOnlyWhenDifferent()
    {
        Tag tag = new Tag("Speed", "G", "", Tag.Tag_Type.DInt, 0, "");
        List<TagEventArgs> changes = new List<TagEventArgs>();
        // ValueChanged is static and shared by every tag, so only events whose sender is this tag
        // are counted.
        EventHandler handler = (s, e) => { if (s == tag) changes.Add((TagEventArgs)e); };
        Tag.ValueChanged += handler;
        try
        {
            // The string "42" is converted to an int for the DInt tag and raises one change with a
            // null Previous. Setting int 42 afterwards is equal to the stored value, so there is
            // no second event.
            tag.Value = "42";
            tag.Value = 42;
        }
        finally { Tag.ValueChanged -= handler; }

        Assert.IsType<int>(tag.Value);
        Assert.Equal(42, tag.Value);
        Assert.Single(changes);
        Assert.Null(changes[0].Previous);
        // A string that cannot be converted throws InvalidCastException instead of being stored.
        Assert.Throws<InvalidCastException>(() => tag.Value = "abc");
    }

    [Fact]
    public void UnsetValue_ReadsAsTypeDefault()
    {
        // The expected value is cast to short because an Int tag's default is a short, and a boxed
        // int -999 would not be Equal to it.
        Assert.Equal((short)-999, new Tag("T", "G", "", Tag.Tag_Type.Int, 0, "").Value);
        Assert.Equal("[NULL]", new Tag("T", "G", "", Tag.Tag_Type.STR, 0, "").Value);
        Assert.Equal(-999.9f, Tag.GetDefaultValue(Tag.Tag_Type.Real));
    }

    [Fact]
    public void DriverTypeCodes_DifferPerPlc()
    {
        Tag real = new Tag("T", "G", "", Tag.Tag_Type.Real, 0, "");
        // The same Real tag gets a different type code from each PLC driver, so the codes cannot
        // be swapped between Logix, S7 and SLC.
        Assert.Equal(new[] { 4, 7, 3 }, new[] { real.ToLogixType(), real.ToSiemensS7Type(), real.ToSLCType() });
    }

    [Fact]
    public void TagGroup_FromRows_BuildsTagsAndLookupColorCompanions()
    {
        DataTable tags = new DataTable("TAG");
        foreach (string c in new[] { "Name", "GroupName", "Source", "Alias" }) tags.Columns.Add(c, typeof(string));
        tags.Columns.Add("TagType", typeof(int));
        tags.Columns.Add("BitPos", typeof(int));
        tags.Columns.Add("InitialValue", typeof(object));
        // The InitialValue "7" must come back as int 7 on the DInt tag. The Lookup row has null
        // Alias and null InitialValue.
        tags.Rows.Add("Pump", "G", "PLC", "P1", (int)Tag.Tag_Type.DInt, 0, "7");
        tags.Rows.Add("Status", "G", "PLC", DBNull.Value, (int)Tag.Tag_Type.Lookup, 0, DBNull.Value);
        DataTable groups = new DataTable("TAGGROUP");
        groups.Columns.Add("GroupName", typeof(string));
        groups.Columns.Add("GroupSource", typeof(string));
        groups.Columns.Add("PollFrequency", typeof(long));
        groups.Rows.Add("G", "PLC::Line", 0L);

        // The group is built from its TAGGROUP row plus all TAG rows. A PollFrequency of 0 in the
        // row comes out as 1000, and the Lookup tag adds background and foreground colour
        // companions, which is how two rows give four tags.
        TagGroup group = new TagGroup(groups.Rows[0], tags.Select());

        Assert.Equal(1000, group.PollFrequency);
        Assert.Equal(4, group.Tags.Count);
        Assert.Equal(7, group.Tags["Pump"].Value);
        Assert.Equal("P1", group.Tags["Pump"].Alias);
        // A null Alias becomes N/A.
        Assert.Equal("N/A", group.Tags["Status"].Alias);
        Assert.Equal(Tag.Tag_Type.Raw, group.Tags["Status_BackgroundColor"].Type);
        Assert.NotNull(group.Tags["Status_ForegroundColor"]);
    }

    [Fact]
    public void TagList_FindsTagsByFullNameAndPrefix()
    {
        Tag t = new Tag("T", "G", "", Tag.Tag_Type.DInt, 0, "");
        TagList list = ListWith("G", t);

        // Full names take the form TAGGROUP::group::TAG::name. Tags.Get also accepts the shorter
        // tag:: prefix, written here in lower case.
        Assert.Same(t, list.Tag("TAGGROUP::G::TAG::T"));
        Assert.Same(t, list.TagGroups["G"].Tags.Get("tag::T"));
        // A missing group gives null rather than an exception.
        Assert.Null(list.Tag("Missing", "T"));
    }

    [Fact]
    public void AddFromList_CreatesGroupsAndCopiesValuesIntoExistingTags()
    {
        Tag existing = new Tag("T", "G", "", Tag.Tag_Type.DInt, 0, "", 1);
        TagList list = ListWith("G", existing);

        // T already exists in G, so its value is copied into the existing object. H did not exist,
        // so it is created to hold U.
        list.AddFromList(new[] { new Tag("T", "G", "", Tag.Tag_Type.DInt, 0, "", 5), new Tag("U", "H", "", Tag.Tag_Type.STR, 0, "", "x") });

        Assert.Same(existing, list.Tag("G", "T"));
        Assert.Equal(5, existing.Value);
        Assert.Equal("x", list.Tag("H", "U").Value);
    }

    [Fact]
    public void AddOrUpdateIfNew_AsksForSaveOnlyForNewTags()
    {
        TagList list = ListWith("G", new Tag("T", "G", "", Tag.Tag_Type.DInt, 0, "", 1));
        int saves = 0;
        list.TaglistSaveRequestEvent += (s, e) => saves++;

        // AddOrUpdateIfNew returns true for updating T and for adding V, and false for a group
        // that does not exist. Only the new V asks for a save, which gives one save in all.
        Assert.True(list.AddOrUpdateIfNew(new Tag("T", "G", "", Tag.Tag_Type.DInt, 0, "", 2)));
        Assert.True(list.AddOrUpdateIfNew(new Tag("V", "G", "", Tag.Tag_Type.DInt, 0, "", 3)));
        Assert.False(list.AddOrUpdateIfNew(new Tag("W", "Nowhere", "", Tag.Tag_Type.DInt, 0, "")));

        Assert.Equal(1, saves);
        Assert.Equal(2, list.Tag("G", "T").Value);
        Assert.Equal(3, list.Tag("G", "V").Value);
    }

    [Fact]
    public void ConvertOldLogix_GroupsByBlockAndSplitsBitTags()
    {
        DataSet ds = OldTagTable(new[] { "Name", "Block", "Order", "Scope" },
            new object[] { "Speed", "Block1", "1", "" },
            new object[] { "Count", "Block1", "2", "Main" },
            new object[] { "Word.3", "Block2", "3", "" });

        // A Scope prefixes the name, so Count with scope Main becomes Main.Count. A name with a
        // bit suffix, Word.3, gives a Real word tag Word in its block plus a bit tag in
        // DATASERVFORCETAGS with Source Word and BitPosition 3.
        TagList list = TagUtils.Convert_DSEOldToTaglist(ds, "PLC1");

        Assert.Equal("PLC::PLC1", list.TagGroups["Block1"].GroupSource);
        Assert.Equal("1", list.TagGroups["Block1"].DesignatorPrefix);
        Assert.NotNull(list.Tag("Block1", "Speed"));
        Assert.NotNull(list.Tag("Block1", "Main.Count"));
        Assert.Equal(Tag.Tag_Type.Real, list.Tag("Block2", "Word").Type);
        Tag bit = list.Tag("DATASERVFORCETAGS", "Word.3");
        Assert.Equal("Word", bit.Source);
        Assert.Equal(3, bit.BitPosition);
    }

    [Fact]
    public void ConvertOldSlc_PlacesAddressesInRangesAndBitsInEveryMatchingGroup()
    {
        DataSet ds = OldTagTable(new[] { "Name", "FileAddr", "Size" },
            new object[] { "GroupA", "N7:0", "10" },
            new object[] { "GroupB", "N7:5", "10" },
            new object[] { "Temp", "N7:2", null },
            new object[] { "Other", "N9:1", null },
            new object[] { "Run", "N7:6/3", null },
            new object[] { "Stop", "N7:6/4", null });

        // Each row with a Size is a group of that many addresses from its start: GroupA covers
        // N7:0 to N7:9 and GroupB covers N7:5 to N7:14. Temp at N7:2 falls only in GroupA. Other
        // at N9:1 fits no range and goes to CONVERSION. N7:6 lies in both ranges, so each group
        // gets ForceWord_N7_6, and both bits point at the same word tag.
        TagList list = TagUtils.Convert_DSEOldToTaglist(ds, "SLC1");

        Assert.Equal("N7", list.TagGroups["GroupA"].DesignatorPrefix);
        Assert.NotNull(list.Tag("GroupA", "Temp"));
        Assert.Null(list.Tag("GroupB", "Temp"));
        Assert.NotNull(list.Tag("CONVERSION", "Other"));
        Assert.NotNull(list.Tag("GroupA", "ForceWord_N7_6"));
        Assert.NotNull(list.Tag("GroupB", "ForceWord_N7_6"));
        Tag run = list.Tag("DATASERVFORCETAGS", "Run");
        Assert.Equal(Tag.Tag_Type.BitPos, run.Type);
        Assert.Equal(3, run.BitPosition);
        Assert.Same(list.Tag(run.Source), list.Tag(list.Tag("DATASERVFORCETAGS", "Stop").Source));
    }

    [Fact]
    public void ConvertOldSlc_AddressAfterARangeIsNotInIt()
    {
        DataSet ds = OldTagTable(new[] { "Name", "FileAddr", "Size" },
            new object[] { "GroupA", "N7:0", "10" },
            new object[] { "GroupB", "N7:10", "10" },
            new object[] { "First", "N7:10", null });

        // GroupA covers N7:0 to N7:9, so N7:10 is one past its end and falls only in GroupB.
        TagList list = TagUtils.Convert_DSEOldToTaglist(ds, "SLC1");

        Assert.Null(list.Tag("GroupA", "First"));
        Assert.NotNull(list.Tag("GroupB", "First"));
    }

    [Fact]
    public void TagFromRegex_MakesStringTagsFromNameValuePairs()
    {
        // Each match of the pattern becomes a string tag in group G, named by the first capture
        // and valued by the second.
        Tag[] tags = TagUtils.TagFromRegex(@"(\w+)=(\w+)", "A=1;B=two", "G");

        Assert.Equal(new[] { "A", "B" }, Array.ConvertAll(tags, t => t.Name));
        Assert.Equal("1", tags[0].Value);
        Assert.Equal("G", tags[1].GroupName);
    }

    [Fact]
    public void TagGroupCollection_NameIndexFollowsRemoveReplaceAndClear()
    {
        // The collection's name index must follow every change: a removed, replaced or cleared
        // group no longer resolves by name, and a replacement group resolves at once.
        TagList list = ListWith("G");
        list.TagGroups.Add(new TagGroup("H", "", 0, ""));
        list.TagGroups.RemoveAt(0);
        Assert.Null(list.TagGroups["G"]);

        list.TagGroups[0] = new TagGroup("I", "", 0, "");
        Assert.Null(list.TagGroups["H"]);
        Assert.Same(list.TagGroups[0], list.TagGroups["I"]);

        list.TagGroups.Clear();
        Assert.Null(list.TagGroups["I"]);
    }
}
