// Stand-in for Wintellect.PowerCollections OrderedDictionary<TKey, TValue> (only what the callers use).
using System.Collections.Generic;

namespace Wintellect.PowerCollections
{
    /// <summary>
    /// A dictionary kept sorted by key: enumeration, Keys and Values follow the key order, and Keys and
    /// Values can be read by position. Add throws for a key already present; the indexer replaces.
    /// </summary>
    public class OrderedDictionary<TKey, TValue> : SortedList<TKey, TValue>
    {
    }
}
