/*
 * Typed collection of PLC objects built on CollectionBase. Add and the integer indexer each take
 * the same private lock around the inner list.
 */
using System.Collections.Generic;
using System.ComponentModel;
namespace CytaLio
{
    [DesignerCategoryAttribute("")]
    public partial class PLCCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// Add and both accessors of the integer indexer share this lock, so they never run at the
        /// same time on one collection.
        /// </summary>
        private readonly object objSyncLock = new object();
        public virtual int Add(PLC value)
        {
            lock (this.objSyncLock)
            {
                return this.List.Add(value);
            }
        }
        public virtual PLC this[int index]
        {
            get
            {
                lock (this.objSyncLock)
                {
                    return (PLC)this.List[index];
                }
            }
            set
            {
                lock (this.objSyncLock)
                {
                    this.List[index] = value;
                }
            }
        }
    }

}
