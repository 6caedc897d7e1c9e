/*
 * A list of devices that takes a private lock when adding a device and when reading or replacing
 * one by position. It can also find a device by its name.
 */
using System.Collections.Generic;

namespace CytaLio.Device
{
    public class GbipDeviceCollection : List<AbstractGbipDevice>
    {
        private object objSyncLock = new object();

        public virtual void Add(AbstractGbipDevice value)
        {
            lock (objSyncLock)
            {
                base.Add(value);
            }
        }

        public virtual AbstractGbipDevice this[int index]
        {
            get
            {
                lock (objSyncLock)
                {
                    return base[index];
                }
            }
            set
            {
                lock (objSyncLock)
                {
                    base[index] = value;
                }
            }
        }

        public virtual AbstractGbipDevice this[string name]
        {
            get
            {
                // Returns the first device whose Name equals the given name exactly, or null when
                // no device matches.
                return this.Find(device => device.Name == name);
            }
        }
    }
}
