/*
 * Keeps a group's tags in insertion order, keyed by tag name, with adds and name lookups
 * serialized on one private lock. Add keeps the first tag for a name and drops later ones without
 * an error, and Get accepts a name with or without a leading "TAG::" prefix.
 */
using System;
using System.Collections.Specialized;
using System.Runtime.Serialization;
using Microsoft.VisualBasic;

namespace AlveZa.Components.Tags
{
    [Serializable]
    public class TagCollection : OrderedDictionary
    {
        private object ObjSyncLock = new object();

        public TagCollection()
        {
        }

        /// <summary>
        /// Needed for OrderedDictionary's ISerializable support, so the collection can be rebuilt
        /// when it is deserialized.
        /// </summary>
        public TagCollection(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public virtual void Add(Tag value)
        {
            lock (ObjSyncLock)
            {
                // Duplicates are decided by exact key match on Name; the later tag is dropped, not
                // merged.
                if (this.Contains(value.Name))
                {
                    System.Diagnostics.Debug.Print("Rejected tag '" + value.Name + "' since it was already in the collection...");
                    return;
                }
                base.Add(value.Name, value);
            }
        }

        public virtual Tag this[string str]
        {
            get
            {
                return Get(str);
            }
        }

        public new virtual Tag this[int idx]
        {
            get
            {
                return base[idx] as Tag;
            }
        }

        public Tag Get(string name)
        {
            if (name.StartsWith("TAG::", StringComparison.OrdinalIgnoreCase))
            {
                // Removes only the first prefix and ignores case: "tag::Speed" becomes "Speed".
                name = Strings.Replace(name, "TAG::", "", 1, 1, CompareMethod.Text);
            }
            lock (ObjSyncLock)
            {
                if (name != null && this.Contains(name))
                {
                    return base[(object)name] as Tag;
                }
            }
            return null;
        }
    }
}
