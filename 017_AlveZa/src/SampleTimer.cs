/*
 * Wraps a sample in a timer whose interval comes from that sample, and keeps such timers in a list
 * with add, remove and positional lookup.
 */
using System.Collections;
using System.Timers;
using MelmeRel;

namespace AlveZa
{
    public class SampleTimerCollection : CollectionBase
    {

        private object ObjSyncLock = new object();

        public virtual int Add(SampleTimer value)
        {
            lock (ObjSyncLock)
            {
                return (List.Add(value));
            }
        }
        public void Remove(SampleTimer value)
        {
            for (int sCount = 0; sCount < List.Count; sCount++)
            {
                // This is a reference comparison, so only the first occurrence of this exact
                // instance is removed; an absent timer leaves the list unchanged.
                if ((SampleTimer)List[sCount] == value)
                {
                    List.RemoveAt(sCount);
                    break;
                }
            }
        }

        public SampleTimer this[int index]
        {
            get { return (SampleTimer)List[index]; }
        }


 
    }
    public class SampleTimer: Timer
        {
         public BeltadorSample Sample { get; set; }
        public SampleTimer( BeltadorSample sSample) : base()
        {
                this.Sample = sSample;
                // Interval is in milliseconds, so a SampleInterval of 1000 raises Elapsed once a
                // second, but only after the timer is started, which does not happen here.
                this.Interval = this.Sample.SampleInterval;
        }

    }
}
