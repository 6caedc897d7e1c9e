/*
 * Converts a legacy tag DataSet into a TagList, picking the conversion by whether the Tags table
 * has a Scope column. The Logix path creates one group per Block and splits dotted names into a
 * Real composite tag plus a Raw bit tag in DATASERVFORCETAGS. The SLC path records address ranges
 * from multi-element rows and uses them to place later single addresses into matching groups. It
 * sends bit addresses through shared ForceWord tags. TagFromRegex separately turns regex matches
 * into string tags.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;

namespace AlveZa.Components.Tags
{

    public static class TagUtils
    {
        private const string DefaultTaggroupName = "CONVERSION";
        /// <summary>
        /// Expects a table named Tags; without it the Columns access throws before either
        /// conversion runs.
        /// </summary>
        public static TagList Convert_DSEOldToTaglist(DataSet ds, string plcname)
        {
            if (!ds.Tables["Tags"].Columns.Contains("Scope")) // old SLC
            {
                return Convert_OldSLC(ds, plcname);
            }
            else
            {
                return Convert_OldLogix(ds, plcname);
            }
        }
        /// <summary>
        /// Every row needs non-null strings in Name, Block, Order and Scope, since a DBNull fails
        /// its cast. This path has no catch, so any exception reaches the caller.
        /// </summary>
        private static TagList Convert_OldLogix(DataSet ds, string plcname)
        {
            TagList result = new TagList();
            List<string> StoredTaggroups = new List<string>();
            List<string> StoredComposites = new List<string>();
            foreach (DataRow dr in ds.Tables["Tags"].Rows)
            {
                string name = (string)dr["Name"];
                string block = (string)dr["Block"];
                string order = (string)dr["Order"];
                string scope = (string)dr["Scope"];
                if (!StoredTaggroups.Contains(block))
                {
                    StoredTaggroups.Add(block);
                    // Block "Block3" gives the prefix "3": the name is lowercased and every
                    // "block" removed. Each group gets a poll frequency of 250 and the source
                    // "PLC::" plus the plc name.
                    result.TagGroups.Add(new TagGroup(block, "PLC::" + plcname, 250, block.ToLower().Replace("block", "")));
                }
                // For "Word.5" the composite is "Word" and the bit is 5; only the first two
                // dot-separated parts are used, and a bit part that is not a number throws
                // FormatException.
                if (name.Contains("."))
                {
                    string[] parts = name.Split(new char[] { Convert.ToChar(".") }, System.StringSplitOptions.RemoveEmptyEntries);
                    string composite = parts[0];
                    string cbit = parts[1];
                    // StoredComposites is shared across blocks, so a composite name already seen
                    // in an earlier block is not created again in a later one.
                    if (!StoredComposites.Contains(composite))
                    {
                        Tag compositeTag = new Tag(composite, block, "", Tag.Tag_Type.Real, 0, ""); // FORCED TAGS ARE STILL COMPOSITE TAGS!
                        result.TagGroups[block].Tags.Add(compositeTag);
                        StoredComposites.Add(composite);
                    }
                    if (result.TagGroups["DATASERVFORCETAGS"] == null)
                    {
                        result.TagGroups.Add(new TagGroup("DATASERVFORCETAGS", "INTERNAL", 250, "INTERNAL"));
                    }
                    // The bit tag points back at its composite through Source and stores the bit
                    // number in BitPosition; it keeps the full dotted name, so the same name in
                    // two blocks collides and only the first one is kept.
                    Tag t = new Tag(name, "DATASERVFORCETAGS", composite, Tag.Tag_Type.Raw, Convert.ToInt32(cbit), "");
                    result.TagGroups["DATASERVFORCETAGS"].Tags.Add(t);
                }
                else
                {
                    string fullname = name;
                    // Scope Main and name Count give "Main.Count"; an empty scope keeps the bare
                    // name.
                    if (scope != "") fullname = scope + "." + name;
                    Tag t = new Tag(fullname, block, "", Tag.Tag_Type.Raw, 0, "");
                    result.TagGroups[block].Tags.Add(t);
                }
            }
            return result;
        }
        /// <summary>
        /// Rows are handled in table order, and a range is only known once its row has been seen,
        /// so a single address that comes before its range row lands in CONVERSION. Any exception
        /// stops the loop, shows a message box and returns what was built so far.
        /// </summary>
        private static TagList Convert_OldSLC(DataSet ds, string plcname)
        {
            TagList result = new TagList();
            try
            {
                result.TagGroups.Add(new TagGroup(DefaultTaggroupName, "PLC::" + plcname, 250, DefaultTaggroupName));
                Dictionary<string, List<object[]>> groupmap = new Dictionary<string, List<object[]>>(); // string addr, (from, to, name)
                Dictionary<string, string> ForceTagMap = new Dictionary<string, string>();
                foreach (DataRow dr in ds.Tables["Tags"].Rows)
                {
                    string name = "";
                    if (dr["Name"] != DBNull.Value) name = (string)dr["Name"];
                    string source = "";
                    if (dr["FileAddr"] != DBNull.Value) source = (string)dr["FileAddr"];
                    int size;
                    try
                    {
                        // DBNull turns into an empty string, which fails to parse, so a missing or
                        // non-numeric Size counts as 1.
                        size = Convert.ToInt32(dr["Size"]?.ToString() ?? "");
                    }
                    catch (Exception)
                    {
                        size = 1;
                    }
                    if (source != "")
                    {
                        if (size > 1)
                        {
                            string[] sourceparts = source.Split(new char[] { ':', '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
                            int ToParam, FromParam;
                            // Bit-addressed ranges are scaled to words by integer division by 16:
                            // start 32 with size 64 becomes start 2, length 4.
                            if (source.Contains("/"))
                            {
                                FromParam = Convert.ToInt32(sourceparts[1]) / 16;
                                ToParam = size / 16;
                            }
                            else
                            {
                                FromParam = Convert.ToInt32(sourceparts[1]);
                                ToParam = size;
                            }
                            if (groupmap.Keys.Contains(sourceparts[0]))
                            {
                                groupmap[sourceparts[0]].Add(new object[] { FromParam, ToParam, name });
                            }
                            else
                            {
                                groupmap.Add(sourceparts[0], new List<object[]> {
                                                new object[] { FromParam, ToParam, name }
                                            });
                            }
                            // Each range row also becomes a TagGroup named after the row, with
                            // poll frequency 1000 and the file as prefix; FindGroupName returns
                            // these names, so later lookups of result.TagGroups[tg] resolve.
                            TagGroup newGroup = new TagGroup(name, "PLC::" + plcname, 1000, sourceparts[0]);
                            result.TagGroups.Add(newGroup);
                        }
                        else
                        {
                            string[] sourceparts = source.Split(new char[] { ':', '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
                            // For "B3:2/5" the base address is "B3:2" and the bit is 5; an address
                            // without the element part has no third piece and throws at the bit
                            // number, which ends the conversion.
                            if (source.Contains("/")) // this is a BIT!
                            {
                                // File, Addr, bitnumber
                                // 25/0/5/Function = true
                                // create dseforceword_##_## and add it to the taggroup DSEFORCETAGS
                                string baseAddress = sourceparts[0] + ":" + sourceparts[1];
                                string forceWordName = "";
                                // One force word is created for each base address and matching
                                // group, named e.g. ForceWord_B3_2 with the base address as its
                                // source; later bits of the same word reuse the stored full name.
                                if (ForceTagMap.Keys.Contains(baseAddress))
                                {
                                    forceWordName = ForceTagMap[baseAddress];
                                }
                                else
                                {
                                    string[] taggroups = FindGroupName(baseAddress, groupmap);
                                    foreach (string tg in taggroups)
                                    {
                                        Tag newtag = new Tag("ForceWord_" + sourceparts[0] + "_" + sourceparts[1], tg, baseAddress, Tag.Tag_Type.Raw, 0, "");
                                        result.TagGroups[tg].Tags.Add(newtag);
                                        forceWordName = "TAGGROUP::" + tg + "::TAG::" + newtag.Name;
                                        // With several matching groups the map keeps the last
                                        // force word, the one this bit tag points at.
                                        ForceTagMap[baseAddress] = forceWordName;
                                    }
                                }
                                if (result.TagGroups["DATASERVFORCETAGS"] == null)
                                {
                                    result.TagGroups.Add(new TagGroup("DATASERVFORCETAGS", "INTERNAL", 250, "INTERNAL"));
                                }
                                // Source holds the force word's full name, e.g.
                                // "TAGGROUP::CONVERSION::TAG::ForceWord_B3_2", and BitPosition
                                // holds the bit number.
                                Tag bitTag = new Tag(name, "DATASERVFORCETAGS", forceWordName, Tag.Tag_Type.BitPos, Convert.ToInt32(sourceparts[2]), "");
                                result.TagGroups["DATASERVFORCETAGS"].Tags.Add(bitTag);
                            }
                            else
                            {
                                // A word address becomes a Real tag in every group whose range
                                // contains it, or in CONVERSION when no range does.
                                string[] taggroups = FindGroupName(source, groupmap);
                                foreach (string tg in taggroups)
                                {
                                    Tag newtag = new Tag(name, tg, source, Tag.Tag_Type.Real, 0, "");
                                    if (!result.TagGroups[tg].Tags.Contains(newtag))
                                    {
                                        result.TagGroups[tg].Tags.Add(newtag);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message + " : " + ex.StackTrace);
            }
            return result;
        }
        /// <summary>
        /// Splits only on colon and backslash, so the address must have the form file:element with
        /// a numeric element, or parsing throws; ranges are compared with their stored start and
        /// length, including the scaled values of bit ranges.
        /// </summary>
        private static string[] FindGroupName(string source, Dictionary<string, List<object[]>> groupmap)
        {
            List<string> resultGroup = new List<string>();
            string[] sourceparts = source.Split(new char[] { ':', '\\' }, StringSplitOptions.RemoveEmptyEntries);
            if (groupmap.Keys.Contains(sourceparts[0]))
            {

                List<object[]> group = groupmap[sourceparts[0]];
                // A range ends before start plus length, so start 10 length 5 matches 10
                // through 14.
                resultGroup.AddRange(group.Where(test => Convert.ToInt32(sourceparts[1]) >= Convert.ToInt32(test[0]) && Convert.ToInt32(sourceparts[1]) < (Convert.ToInt32(test[0]) + Convert.ToInt32(test[1]))).Select(test => Convert.ToString(test[2])));
            }
            // CONVERSION is created at the start of Convert_OldSLC, so falling back to it still
            // gives the caller an existing group.
            if (resultGroup.Count == 0) resultGroup.Add(DefaultTaggroupName);
            return resultGroup.ToArray();
        }

        /// <summary>
        /// Only patterns with exactly two capture groups produce tags, because Groups.Count
        /// includes the whole match: with (\w+)=(\w+) on "A=1 B=2" it returns STR tags A with value
        /// "1" and B with "2". Other patterns give an empty array, and an error while building a
        /// tag skips only that match.
        /// </summary>
        public static Tag[] TagFromRegex(string regex, string input, string resultGroupName)
        {
            List<Tag> resulttags = new List<Tag>();
            foreach (Match m in Regex.Matches(input, regex))
            {
                try
                {
                    if (m.Groups.Count == 3)
                    {
                        Tag tag = new Tag(m.Groups[1].Value, resultGroupName, "", Tag.Tag_Type.STR, 0, "", m.Groups[2].Value);
                        resulttags.Add(tag);
                    }
                }
                catch (Exception)
                {

                }
            }
            return resulttags.ToArray();
        }
    }
}
