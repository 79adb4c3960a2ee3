using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace MultiLangBase
{
    /// <summary>
    /// Compares objects by reference, never by Equals, so two distinct objects that compare equal
    /// stay distinct.
    /// </summary>
    public sealed class ReferenceEqualityComparer : IEqualityComparer<object>
    {
        public static ReferenceEqualityComparer Default { get; } = new ReferenceEqualityComparer();

        private ReferenceEqualityComparer()
        {
        }

        public new bool Equals(object x, object y)
        {
            return ReferenceEquals(x, y);
        }

        public int GetHashCode(object obj)
        {
            return RuntimeHelpers.GetHashCode(obj);
        }
    }
}
