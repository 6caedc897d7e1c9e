/*
 * Stores tag groups in a list for index access and mirrors them in a dictionary keyed by group
 * name for lookups. Add writes to both under one lock, and the index setter also takes that lock.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace AlveZa.Components.Tags
{

    [Serializable]
    public class TagGroupCollection : CollectionBase
    {
        private object ObjSyncLock = new object();
        private Dictionary<string, TagGroup> _groups = new Dictionary<string, TagGroup>();

        public virtual int Add(TagGroup value)
        {
            lock (ObjSyncLock)
            {
                // A second group with the same name stays in the list next to the first, but the
                // name index then points at the newer group.
                _groups[value.GroupName] = value;
                return base.List.Add(value);
            }
        }
        public virtual TagGroup this[int index]
        {
            get
            {
                lock (ObjSyncLock)
                {
                    return (TagGroup)base.List[index];
                }
            }
            set
            {
                lock (ObjSyncLock)
                {
                    base.List[index] = value;
                }
            }
        }

        // Replacing, removing and clearing through the list keep the name index in step.
        protected override void OnSetComplete(int index, object oldValue, object newValue) { _groups.Remove(((TagGroup)oldValue).GroupName); _groups[((TagGroup)newValue).GroupName] = (TagGroup)newValue; }
        protected override void OnRemoveComplete(int index, object value) { _groups.Remove(((TagGroup)value).GroupName); }
        protected override void OnClearComplete() { _groups.Clear(); }

        /// <summary>
        /// Reads the dictionary without taking the lock and returns null for an unknown name; a
        /// null name throws ArgumentNullException from the dictionary.
        /// </summary>
        public virtual TagGroup this[string sGroupName]
        {
            get
            {
                TagGroup g = null;

                if (!_groups.TryGetValue(sGroupName, out g))
                {
                    return null;
                }
                return g;
            }
        }
    }

}
