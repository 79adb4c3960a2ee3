/*
 * Adds a string comparison in which null and empty count as equal, otherwise ordinal equality.
 */
namespace MultiLangCommon
{
    internal static class Extensions
    {
        internal static bool EqualsOrBothNullOrEmpty(this string a, string b)
        {
            if (string.IsNullOrEmpty(a))
                return string.IsNullOrEmpty(b);

            return string.Equals(a, b);
        }
    }
}
