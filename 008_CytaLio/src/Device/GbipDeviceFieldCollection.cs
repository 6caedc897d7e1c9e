/*
 * A serializable collection of fields that can be reached by position or by tag name. Every member
 * takes the same private lock, so adds, lookups and replacements made through this class from
 * several threads do not overlap.
 */
using System.Collections;

namespace CytaLio.Device
{
    [System.Serializable()]
    public class GbipDeviceFieldCollection : CollectionBase
    {
        private object objSyncLock = new object();

        // Add objects to the collection.
        public virtual int Add(GbipDeviceField value)
        {
            lock (objSyncLock)
            {
                // Returns the index at which the field was stored.
                return List.Add(value);
            }
        }

        public virtual GbipDeviceField this[int index]
        {
            get
            {
                lock (objSyncLock)
                {
                    return (GbipDeviceField)List[index];
                }
            }
            set
            {
                lock (objSyncLock)
                {
                    List[index] = value;
                }
            }
        }

        public virtual GbipDeviceField this[string sTag]
        {
            get
            {
                lock (objSyncLock)
                {
                    // The first field with a matching TagName is returned. When no tag matches,
                    // the getter returns null.
                    foreach (GbipDeviceField field in List)
                    {
                        if (field.TagName == sTag)
                        {
                            return field;
                        }
                    }
                }
                return null;
            }
            set
            {
                lock (objSyncLock)
                {
                    // Every field with the tag is replaced, not just the first. If no field
                    // matches, nothing is added.
                    for (int iLoop = 0; iLoop < Count; iLoop++)
                    {
                        if (((GbipDeviceField)List[iLoop]).TagName == sTag)
                        {
                            List[iLoop] = value;
                        }
                    }
                }
            }
        }
    }
}
