using System.Linq;
using System.Collections;

namespace LanvoVo
{

    /// <summary>
    /// This class wraps a collection of objects of a single type.  It provides methods for 
    /// adding, removing, and retrieving items from the collection by index.
    /// </summary>
    /// <typeparam name="T">The type of object stored in the collection.</typeparam>
    [System.Serializable()]
    public class RestrictedCollection<T> : CollectionBase
    {
        /// <summary>
        /// The lock is per instance and covers Add, Remove and the index accessors only; the
        /// derived name lookups run without it.
        /// </summary>
        private object ObjSyncLock = new object();

        public virtual int Add(T value)
        {
            lock (ObjSyncLock)
            {
                return List.Add(value);
            }
        }

        public virtual void Remove(T value)
        {
            lock (ObjSyncLock)
            {
                // Removal requires the same instance, not an equal one, so a copy with matching data
                // is never removed.
                if (List.Cast<T>().Any(c => ReferenceEquals(c, value)))
                {
                    List.Remove(value);
                }
            }
        }

        public virtual T this[int index]
        {
            get
            {
                lock (ObjSyncLock)
                {
                    // An out-of-range index throws ArgumentOutOfRangeException from the underlying
                    // list.
                    return (T)List[index];
                }
            }
            set
            {
                lock (ObjSyncLock)
                {
                    List[index] = value;
                }
            }
        }
    }
}
