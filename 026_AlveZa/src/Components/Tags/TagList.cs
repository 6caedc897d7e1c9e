/*
 * Holds all tag groups and finds a tag either by group and name or by its FullName string.
 * AddFromList and AddOrUpdateIfNew merge incoming tags: a new tag is added to its group, and an
 * existing one receives the incoming Value through the Tag setter, which converts it and may raise
 * Tag.ValueChanged. TaglistSaveRequestEvent is raised only by AddOrUpdateIfNew, and only when it
 * added a tag.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Microsoft.VisualBasic;

namespace AlveZa.Components.Tags
{

    [Serializable]
    public class TagList
    {

        private object ObjSyncLock;
        private TagGroupCollection colTagGroups;
        public TagGroupCollection TagGroups
        {
            get
            {
                lock (ObjSyncLock)
                {
                    return colTagGroups;
                }
            }
            set
            {
                lock (ObjSyncLock)
                {
                    colTagGroups = value;
                }
            }
        }

        public Tag Tag(string TagGroup, string TagName)
        {
            if (this.TagGroups[TagGroup] == null) return null;
            return this.TagGroups[TagGroup].Tags.Get(TagName);
        }

        /// <summary>
        /// Walks the "::" parts as key/value pairs: "TAGGROUP::Line1::TAG::Speed" gives group Line1
        /// and tag Speed. Unknown keys are skipped, a trailing unpaired part is ignored, and a
        /// missing key leaves an empty string for that lookup.
        /// </summary>
        public Tag Tag(string FullTagName)
        {
            string tagname = "";
            string taggroup = "";

            string[] parts = Strings.Split(FullTagName, "::");
            for (int x = 0; x <= parts.Length - 2; x += 2)
            {
                switch (parts[x])
                {
                    case "TAGGROUP":
                        taggroup = parts[x + 1];
                        continue;
                    case "TAG":
                        tagname = parts[x + 1];
                        break;
                }
            }
            return this.Tag(taggroup, tagname);
        }

        public TagList()
        {
            ObjSyncLock = new object();
            colTagGroups = new TagGroupCollection();
        }

        public void AddFromList(IEnumerable<Tag> InputTags)
        {
            foreach (Tag t in InputTags)
            {
                TagGroup group = TagGroups[t.GroupName];
                if (group == null)
                {
                    // An unknown group is created on the spot with an empty source and a poll
                    // frequency of 0, which this constructor keeps as 0.
                    group = new TagGroup(t.GroupName, "", 0, "");
                    TagGroups.Add(group);
                }
                Tag existing = group.Tags[t.Name];
                if (existing == null)
                {
                    group.Tags.Add(t);
                }
                else
                {
                    // An incoming tag that was never assigned passes its type default here, such
                    // as -999 for a DInt.
                    existing.Value = t.Value;
                }
            }
        }

        public override string ToString()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (TagGroup tg in TagGroups)
            {
                foreach (DictionaryEntry t in tg.Tags)
                {
                    Tag tag = (Tag)t.Value;
                    sb.Append(string.Format("{0} : {1}" + "\n", t.Key, tag.Value));
                }
                sb.Append("\n");
            }
            return sb.ToString();
        }
        public class TaglistSaveRequestArgs : EventArgs
        {

            public TaglistSaveRequestArgs()
            {
            }
        }
        public event EventHandler<TaglistSaveRequestArgs> TaglistSaveRequestEvent;
        /// <summary>
        /// Returns false only when the tag's group is missing, and then adds nothing; updating an
        /// existing tag returns true without a save request.
        /// </summary>
        public bool AddOrUpdateIfNew(Tag t)
        {
            bool Successful = true;
            bool DoSave = false;
            if (TagGroups[t.GroupName] == null)
            {
                Successful = false;
                return Successful;
            }
            if (TagGroups[t.GroupName].Tags[t.Name] == null)
            {
                TagGroups[t.GroupName].Tags.Add(t);
                DoSave = true;
            }
            else
            {
                TagGroups[t.GroupName].Tags[t.Name].Value = t.Value;
            }
            // The event is raised with null arguments, so handlers must not read members of e.
            if (DoSave) TaglistSaveRequestEvent?.Invoke(this, null);
            return Successful;
        }
    }
}
