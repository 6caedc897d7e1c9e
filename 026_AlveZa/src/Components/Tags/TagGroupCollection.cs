using System;
using System.Collections;
using System.Collections.Generic;

namespace AlveZa.Components.Tags
{

    /// <summary>
    /// Keeps a name index beside the list so lookups by group name are constant time.
    /// </summary>
    [Serializable]
    public class TagGroupCollection : CollectionBase
    {
        private object ObjSyncLock = new object();
        private Dictionary<string, TagGroup> _groups = new Dictionary<string, TagGroup>();

        public virtual int Add(TagGroup value)
        {
            lock (ObjSyncLock)
            {
                // A repeated group name replaces the index entry but both groups stay in the list,
                // so name lookup finds the latest one.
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
                    // Setting by index does not update the name index.
                    base.List[index] = value;
                }
            }
        }

        public virtual TagGroup this[string sGroupName]
        {
            get
            {
                TagGroup g = null;

                // Read without the lock; a null name throws from the dictionary.
                if (!_groups.TryGetValue(sGroupName, out g))
                {
                    return null;
                }
                return g;
            }
        }
    }

}
