/*
 * Wraps a ConcurrentDictionary and raises a Reset collection change, plus property changes for
 * Count, the indexer, Keys and Values, after each change made through this class. Reads and
 * enumeration go straight to the inner dictionary. Events are raised synchronously, so handlers
 * run on whichever thread made the change.
 */
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;

namespace MeldeNor.SnifferTests
{
    /// <summary>
    /// A dictionary that many threads may change at once and that tells bound views of every change. Views
    /// get a Reset for each change, since a concurrent dictionary has no stable item positions.
    /// </summary>
    public class ObservableConcurrentDictionary<TKey, TValue> : IDictionary<TKey, TValue>, INotifyCollectionChanged, INotifyPropertyChanged
    {
        private readonly ConcurrentDictionary<TKey, TValue> dictionary = new ConcurrentDictionary<TKey, TValue>();

        public event NotifyCollectionChangedEventHandler CollectionChanged;
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnChanged()
        {
            // Reset tells views to reread everything; "Item[]" is the property name WPF bindings
            // watch for indexer changes.
            CollectionChanged?.Invoke(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Count)));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Item[]"));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Keys)));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Values)));
        }

        public TValue this[TKey key]
        {
            get => dictionary[key];
            // Setting either adds or overwrites, and raises the events even when the value is the
            // same.
            set { dictionary[key] = value; OnChanged(); }
        }

        public ICollection<TKey> Keys => dictionary.Keys;
        public ICollection<TValue> Values => dictionary.Values;
        public int Count => dictionary.Count;
        public bool IsReadOnly => false;

        /// <summary>Adds or replaces the value under <paramref name="key"/>.</summary>
        public void Add(TKey key, TValue value) => this[key] = value;

        public void Add(KeyValuePair<TKey, TValue> item) => Add(item.Key, item.Value);

        public bool Remove(TKey key)
        {
            // A missing key returns false and raises no events.
            if (!dictionary.TryRemove(key, out _)) return false;
            OnChanged();
            return true;
        }

        /// <summary>
        /// Removes by key only when the exact key and value pair is present; otherwise it returns
        /// false with no events.
        /// </summary>
        public bool Remove(KeyValuePair<TKey, TValue> item) =>
            ((ICollection<KeyValuePair<TKey, TValue>>)dictionary).Contains(item) && Remove(item.Key);

        public void Clear()
        {
            // The events are raised even when the dictionary was already empty.
            dictionary.Clear();
            OnChanged();
        }

        public bool ContainsKey(TKey key) => dictionary.ContainsKey(key);
        public bool Contains(KeyValuePair<TKey, TValue> item) => ((ICollection<KeyValuePair<TKey, TValue>>)dictionary).Contains(item);
        public bool TryGetValue(TKey key, out TValue value) => dictionary.TryGetValue(key, out value);
        public void CopyTo(KeyValuePair<TKey, TValue>[] array, int arrayIndex) => ((ICollection<KeyValuePair<TKey, TValue>>)dictionary).CopyTo(array, arrayIndex);
        /// <summary>
        /// The ConcurrentDictionary enumerator does not throw when the dictionary changes during
        /// enumeration, and it may or may not show those changes.
        /// </summary>
        public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator() => dictionary.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
