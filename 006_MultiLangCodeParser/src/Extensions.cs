using System;
using System.Collections.Generic;
using System.Linq;

namespace MultiLangCodeParser
{
    internal static class Extensions
    {      
        internal static bool ContainsLine(this List<Tuple<int, int>> ClosedIntervals, int lineNumber)
        {
            return (ClosedIntervals.Any(x => (lineNumber >= x.Item1 && lineNumber <= x.Item2)));
        }

        internal static bool ContainsCaseInsensitive(this List<string> NameList, string Name)
        {
            return NameList.Any(x => x.Equals(Name, StringComparison.InvariantCultureIgnoreCase));
        }
    }
}
