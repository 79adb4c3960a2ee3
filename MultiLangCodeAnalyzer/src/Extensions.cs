/*
 * Two list-lookup helpers: inclusive line-range membership and ordinal case-insensitive name
 * membership.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace MultiLangCodeAnalyzer
{
	//---------------------------
	//note: must be internal
	internal static class Extensions
	{
		internal static bool ContainsLine(this List<Tuple<int, int>> ClosedIntervals, int lineNumber)
		{
			// Both ends are inclusive, so (3, 5) contains 3, 4 and 5; an empty list gives false.
			return ClosedIntervals.Any(x => lineNumber >= x.Item1 && lineNumber <= x.Item2);
		}

		internal static bool ContainsCaseInsensitive(this List<string> NameList, string Name)
		{
			return NameList.Any(x => x.Equals(Name, StringComparison.OrdinalIgnoreCase));
		}
	}
}
