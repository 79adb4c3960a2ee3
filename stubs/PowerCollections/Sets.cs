// Stand-in for Wintellect.PowerCollections Set<T> and OrderedSet<T> (only what the callers use).
using System.Collections.Generic;

namespace Wintellect.PowerCollections
{
    /// <summary>A hashed set: each item once, no order.</summary>
    public class Set<T> : HashSet<T>
    {
    }

    /// <summary>A set kept sorted by the items' natural order.</summary>
    public class OrderedSet<T> : SortedSet<T>
    {
        public OrderedSet() { }
        public OrderedSet(IEnumerable<T> collection) : base(collection) { }
    }
}
