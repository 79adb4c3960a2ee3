// Stand-in for Wintellect.PowerCollections MultiDictionary<TKey, TValue> and OrderedMultiDictionary<TKey, TValue>
// (only what the callers use).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Wintellect.PowerCollections
{
    /// <summary>
    /// Maps each key to a collection of values. Reading a key that has no values gives an empty collection.
    /// Without duplicate values, adding a key/value pair that is already there replaces the stored value.
    /// A key goes when its last value is removed. Enumeration gives each key with its values.
    /// </summary>
    public abstract class MultiDictionaryBase<TKey, TValue> : IEnumerable<KeyValuePair<TKey, ICollection<TValue>>>
    {
        private readonly IDictionary<TKey, List<TValue>> mMap;
        private readonly bool mAllowDuplicateValues;

        protected MultiDictionaryBase(IDictionary<TKey, List<TValue>> map, bool allowDuplicateValues)
        {
            mMap = map;
            mAllowDuplicateValues = allowDuplicateValues;
        }

        /// <summary>Whether two values count as the same value.</summary>
        protected abstract bool ValuesEqual(TValue a, TValue b);

        /// <summary>The position where a new value goes among the key's values.</summary>
        protected abstract int InsertPosition(List<TValue> values, TValue value);

        public void Add(TKey key, TValue value)
        {
            if (!mMap.TryGetValue(key, out var values))
            {
                values = new List<TValue>();
                mMap.Add(key, values);
            }
            if (!mAllowDuplicateValues)
            {
                int i = values.FindIndex(v => ValuesEqual(v, value));
                if (i >= 0) { values[i] = value; return; }
            }
            values.Insert(InsertPosition(values, value), value);
        }

        public bool Remove(TKey key, TValue value)
        {
            if (!mMap.TryGetValue(key, out var values)) return false;
            int i = values.FindIndex(v => ValuesEqual(v, value));
            if (i < 0) return false;
            values.RemoveAt(i);
            if (values.Count == 0) mMap.Remove(key);
            return true;
        }

        public void Clear() => mMap.Clear();

        public bool ContainsKey(TKey key) => mMap.ContainsKey(key);

        public bool Contains(TKey key, TValue value) =>
            mMap.TryGetValue(key, out var values) && values.Exists(v => ValuesEqual(v, value));

        public ICollection<TKey> Keys => mMap.Keys;

        public ICollection<TValue> this[TKey key] =>
            mMap.TryGetValue(key, out var values) ? values.AsReadOnly() : (ICollection<TValue>)new TValue[0];

        public IEnumerator<KeyValuePair<TKey, ICollection<TValue>>> GetEnumerator() =>
            mMap.Select(kv => new KeyValuePair<TKey, ICollection<TValue>>(kv.Key, kv.Value.AsReadOnly())).GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A hashed multi-dictionary: keys in no particular order, values in the order added.</summary>
    public class MultiDictionary<TKey, TValue> : MultiDictionaryBase<TKey, TValue>
    {
        public MultiDictionary(bool allowDuplicateValues)
            : base(new Dictionary<TKey, List<TValue>>(), allowDuplicateValues) { }

        protected override bool ValuesEqual(TValue a, TValue b) => EqualityComparer<TValue>.Default.Equals(a, b);

        protected override int InsertPosition(List<TValue> values, TValue value) => values.Count;
    }

    /// <summary>
    /// A sorted multi-dictionary: keys in key order, and each key's values in value order (equal values in
    /// the order added). Without comparisons, keys and values use their natural order.
    /// </summary>
    public class OrderedMultiDictionary<TKey, TValue> : MultiDictionaryBase<TKey, TValue>
    {
        private readonly Comparison<TValue> mValueComparison;

        public OrderedMultiDictionary(bool allowDuplicateValues)
            : this(allowDuplicateValues, Comparer<TKey>.Default.Compare, Comparer<TValue>.Default.Compare) { }

        public OrderedMultiDictionary(bool allowDuplicateValues, Comparison<TKey> keyComparison, Comparison<TValue> valueComparison)
            : base(new SortedDictionary<TKey, List<TValue>>(Comparer<TKey>.Create(keyComparison)), allowDuplicateValues)
        {
            mValueComparison = valueComparison;
        }

        protected override bool ValuesEqual(TValue a, TValue b) => mValueComparison(a, b) == 0;

        protected override int InsertPosition(List<TValue> values, TValue value)
        {
            int i = values.Count;
            while (i > 0 && mValueComparison(values[i - 1], value) > 0) i--;
            return i;
        }
    }
}
