/*
 * Keeps a list of PropertyNotifier items that raises CollectionChanged when Add, Remove or
 * RemoveAt changes it, and lets items be found by position or by Identity string. These three
 * methods run inside one lock; the indexers do not, and replacing an item through an indexer
 * raises no event.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace DorsaTia
{
    [Serializable()]
    public class NotifiableCollection<T> : CollectionBase where T : PropertyNotifier
    {
        const String ObjSyncLock = "LOCK";
        public event CollectionChangedEventHandler CollectionChanged;
        /// <summary>
        /// The sender argument is ignored; handlers always receive this collection as sender.
        /// </summary>
        protected virtual void OnCollectionChanged(Object sender, CollectionChangedEventArgs e)
        {
            CollectionChanged?.Invoke(this, e);
        }

        public virtual void Remove(T value)
        {
            lock (ObjSyncLock)
            {
                // An item that is not in the list is skipped silently, so no Remove event fires
                // for it.
                if (!List.Contains(value)) return;
                // The event fires before the removal, so handlers still find the item in the list.
                OnCollectionChanged(this, new CollectionChangedEventArgs(CollectionChangedEventArgs.ChangeEvent.Remove, value));
                List.Remove(value);
            }
        }

        public virtual int Add(T value)
        {
            lock (ObjSyncLock)
            {
                int i = List.Add(value);
                OnCollectionChanged(this, new CollectionChangedEventArgs(CollectionChangedEventArgs.ChangeEvent.Add, value));
                return i;
            }
        }

        public virtual void RemoveAt(int i)
        {
            lock (ObjSyncLock)
            {
                // An out-of-range index throws from List[i] before any event is raised.
                OnCollectionChanged(this, new CollectionChangedEventArgs(CollectionChangedEventArgs.ChangeEvent.Remove, List[i] as T));
                List.RemoveAt(i);
            }
        }

        public virtual T this[int index]
        {
            get
            {
                if (index < 0 || index >= List.Count) throw new ArgumentOutOfRangeException();
                 return (T)List[index];
            }
            set
            {
                if (index < 0 || index >= List.Count) throw new ArgumentOutOfRangeException();
                 List[index] = value;
            }
        }

        public virtual T this[string id]
        {
            get
            {
                // Returns the first item whose Identity equals id, or null when none does.
                return List.Cast<T>().FirstOrDefault(t => t.Identity == id);
            }
            set
            {
                PropertyNotifier pn = List.Cast<T>().FirstOrDefault(t => t.Identity == id);
                int i = List.IndexOf(pn);
                // For an unknown id, pn is null and IndexOf returns -1, so the setter throws
                // instead of adding the item.
                if(i < 0 || i >= List.Count) throw new ArgumentOutOfRangeException();
                List[i] = value;
            }
        }
    }
}
