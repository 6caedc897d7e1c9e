/*
 * Describes one polled group of tags: its name, source, poll interval and prefix, plus a
 * TagCollection holding its tags. The DataRow constructor builds the tags from their rows. For
 * every Lookup tag it also adds two Raw companion tags with the _ForegroundColor and
 * _BackgroundColor suffixes.
 */
using System;
using System.Data;

namespace AlveZa.Components.Tags
{

    [Serializable]
    public class TagGroup
    {
        public string GroupName { get; set; }
        public string GroupSource { get; set; }
        /// <summary>
        /// Not serialized; after deserialization the field holds default(DateTime), which equals
        /// DateTime.MinValue, so a restored group looks as if it was never polled.
        /// </summary>
        [NonSerialized] private DateTime dtLastPollTime = DateTime.MinValue;
        public DateTime LastPollTime
        {
            get
            {
                return dtLastPollTime;
            }
            set
            {
                dtLastPollTime = value;
            }
        }
        public long PollFrequency { get; set; } = 150;
        public string DesignatorPrefix { get; set; } = "";
        public TagCollection Tags { get; set; } = new TagCollection();
        public TagGroup(DataRow dr, DataRow[] drTags)
        {
            this.GroupName = (string)dr["GroupName"];
            this.GroupSource = (string)dr["GroupSource"];
            this.PollFrequency = (long)dr["PollFrequency"];
            // A stored interval of 0 becomes 1000, and the column must hold an Int64 for the cast.
            // The other constructor keeps a 0 as given.
            if (this.PollFrequency == 0) this.PollFrequency = 1000;
            for (int x = 0; x <= drTags.Length - 1; x++)
            {
                Tags.Add(new Tag(drTags[x]));

                if ((Tag.Tag_Type)drTags[x]["TagType"] == Tag.Tag_Type.Lookup)
                {
                    // The companion rows come from NewRow on the tags' own table, so they have
                    // every column the Tag constructor reads. They are never added to that table,
                    // and Alias and InitialValue keep their column defaults.
                    DataRow foregroundRow = drTags[x].Table.NewRow();
                    DataRow backgroundRow = drTags[x].Table.NewRow();
                    foregroundRow["Name"] = drTags[x]["Name"]?.ToString() + "_ForegroundColor";
                    backgroundRow["Name"] = drTags[x]["Name"]?.ToString() + "_BackgroundColor";
                    foregroundRow["GroupName"] = drTags[x]["GroupName"];
                    backgroundRow["GroupName"] = drTags[x]["GroupName"];
                    foregroundRow["Source"] = "N/A";
                    backgroundRow["Source"] = "N/A";
                    foregroundRow["TagType"] = Tag.Tag_Type.Raw;
                    backgroundRow["TagType"] = Tag.Tag_Type.Raw;
                    foregroundRow["BitPos"] = 0;
                    backgroundRow["BitPos"] = 0;
                    Tags.Add(new Tag(foregroundRow));
                    Tags.Add(new Tag(backgroundRow));
                }
            }
        }
        public TagGroup(string sNewGroupName, string sNewGroupSource, long lNewPollFrequency, string sNewDesignatorPrefix)
        {
            this.GroupName = sNewGroupName;
            this.GroupSource = sNewGroupSource;
            this.PollFrequency = lNewPollFrequency;
            this.DesignatorPrefix = sNewDesignatorPrefix;
        }
    }

}
