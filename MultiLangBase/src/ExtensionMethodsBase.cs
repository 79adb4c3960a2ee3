using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace MultiLangBase
{
    /// <summary>
    /// String and collection helpers, called as extensions or, through "using static", unqualified.
    /// Every string test accepts null.
    /// </summary>
    public static class ExtensionMethodsBase
    {
        /// <summary>
        /// True when s is neither null nor empty. White space counts as content.
        /// </summary>
        public static bool HasContent(this string s)
        {
            return !string.IsNullOrEmpty(s);
        }

        /// <summary>
        /// True when s holds at least one character that is not white space.
        /// </summary>
        public static bool HasRealContent(this string s)
        {
            return !string.IsNullOrWhiteSpace(s);
        }

        public static bool IsNullOrEmpty(this string s)
        {
            return string.IsNullOrEmpty(s);
        }

        public static bool IsNullOrWhiteSpace(this string s)
        {
            return string.IsNullOrWhiteSpace(s);
        }

        /// <summary>
        /// Ordinal comparison ignoring case; two nulls are equal, null never equals a string.
        /// </summary>
        public static bool EqualsNoCase(this string s, string other)
        {
            return string.Equals(s, other, StringComparison.OrdinalIgnoreCase);
        }

        public static bool NotEqualsNoCase(this string s, string other)
        {
            return !EqualsNoCase(s, other);
        }

        /// <summary>
        /// True when value occurs in s, ignoring case (ordinal). A null s contains nothing.
        /// </summary>
        public static bool ContainsNoCase(this string s, string value)
        {
            return s != null && s.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        /// <summary>
        /// True when s has at least one letter; strings of digits, punctuation or blanks have none.
        /// </summary>
        public static bool ContainsLetters(this string s)
        {
            return s != null && s.Any(char.IsLetter);
        }

        /// <summary>
        /// Replaces every oldValue in originalString by newValue, matching with comparisonType
        /// (String.Replace with a chosen comparison). Searching resumes after the inserted text, so
        /// a replacement that contains oldValue is not matched again. An empty oldValue matches
        /// nothing.
        /// </summary>
        public static string ReplaceNoCase(this string originalString, string oldValue, string newValue, StringComparison comparisonType)
        {
            if (string.IsNullOrEmpty(originalString) || string.IsNullOrEmpty(oldValue))
            {
                return originalString;
            }
            newValue = newValue ?? "";
            int lastPos = 0;
            while ((lastPos = originalString.IndexOf(oldValue, lastPos, comparisonType)) != -1)
            {
                originalString = originalString.Substring(0, lastPos) + newValue + originalString.Substring(lastPos + oldValue.Length);
                lastPos += newValue.Length;
            }
            return originalString;
        }

        /// <summary>
        /// The extension of a file name without its dot, in upper case ("a.resx" gives "RESX");
        /// no extension gives "".
        /// </summary>
        public static string FileExtension_nodot_uc(this string fileName)
        {
            return Path.GetExtension(fileName ?? "").TrimStart('.').ToUpperInvariant();
        }

        /// <summary>
        /// Adds item unless it is null. Returns true when it was added.
        /// </summary>
        public static bool AddNonNull<T>(this HashSet<T> set, T item)
        {
            return item != null && set.Add(item);
        }
    }
}
