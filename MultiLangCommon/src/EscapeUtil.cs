/*
 * Converts strings to and from the escaped form used inside string literals of several target
 * formats: Visual Basic, C# (normal and verbatim), C++, resource scripts and an Excel export.
 * Escape and UnEscape are the entry points; each switches on the language and hands the whole
 * string to one routine, and any language not in the switch gets the input back unchanged. The
 * quote-doubling formats need a single Replace, while the backslash formats walk the string once
 * and build the result in a StringBuilder. The Excel export has no decoder of its own and is read
 * back with the C++ one. No state is kept between calls.
 */
using System;
using System.Linq;
using System.Text;

namespace MultiLangCommon
{
    public static class EscapeUtil
    {
        /// <summary>
        /// Escape Input string so that it is compatible with the input programming language
        /// </summary>
        /// <param name="InputString"></param>
        /// <param name="ProgLang"></param>
        /// <param name="IsVerbatim"></param>
        /// <returns></returns>
        public static string Escape(string InputString, enumProgrammingLanguage ProgLang, bool IsVerbatim = false)
        {
            // Null and empty input are returned as they are, so the private escape routines below
            // never receive null.
            if (string.IsNullOrEmpty(InputString))
            {
                return InputString;
            }

            switch (ProgLang)
            {
                case enumProgrammingLanguage.clVisualBasic:
                    return EscapeVB(InputString);
                case enumProgrammingLanguage.clCSharp:
                    if (IsVerbatim)
                    {
                        return EscapeCSVerbatim(InputString);
                    }
                    else
                    {
                        return EscapeCS(InputString);
                    }
                case enumProgrammingLanguage.clCpp:
                    return EscapeCPP(InputString);
                case enumProgrammingLanguage.clRCFile:
                    return EscapeRc(InputString);
                case enumProgrammingLanguage.clExcelExport:
                    return EscapeExcelExport(InputString);
                // Languages with no case here, such as clJavascript, pass through unescaped.
                default:
                    return InputString;
            }
        }


        /// <summary>
        /// Evaluate input string which is escaped based on programming language
        /// </summary>
        /// <param name="InputString"></param>
        /// <param name="ProgLang"></param>
        /// <param name="IsVerbatim"></param>
        /// <returns></returns>
        public static string UnEscape(string InputString, enumProgrammingLanguage ProgLang, bool IsVerbatim = false)
        {
            // Only null is short-circuited; an empty string goes through the chosen routine and
            // comes back empty.
            if (InputString == null)
            {
                return null;
            }

            switch (ProgLang)
            {
                case enumProgrammingLanguage.clVisualBasic:
                    return UnEscapeVB(InputString);
                case enumProgrammingLanguage.clCSharp:
                    if (IsVerbatim)
                    {
                        return UnEscapeCSVerbatim(InputString);
                    }
                    else
                    {
                        return UnEscapeCS(InputString);
                    }
                case enumProgrammingLanguage.clCpp:
                    return UnEscapeCPP(InputString);
                case enumProgrammingLanguage.clRCFile:
                    return UnEscapeRC(InputString);
                case enumProgrammingLanguage.clExcelExport:
                    // Excel export text is decoded with the C++ routine, which reads back every
                    // backslash sequence EscapeExcelExport writes; a bare double quote is not
                    // preceded by a backslash and so passes through unchanged.
                    return UnEscapeCPP(InputString);
                default:
                    return InputString;
            }
        }

        #region Unescape

        /// <summary>
        /// Reverses EscapeVB: each pair of double quotes becomes one, so say ""hi"" gives say "hi".
        /// </summary>
        private static string UnEscapeVB(string InputString)
        {
            // Replace "" with "
            InputString = InputString.Replace("\"\"", "\"");
            return InputString;
        }

        /// <summary>
        /// Same quote-pair reversal as UnEscapeVB, matching EscapeCSVerbatim; backslashes are left
        /// alone because a verbatim literal does not treat them as escapes.
        /// </summary>
        private static string UnEscapeCSVerbatim(string InputString)
        {
            // Replace "" with "
            InputString = InputString.Replace("\"\"", "\"");
            return InputString;
        }

        /// <summary>
        /// Decodes C# backslash escapes in one left-to-right pass; index always points at the next
        /// unread character, and each case advances it past whatever digits it consumes.
        /// </summary>
        private static string UnEscapeCS(string InputString)
        {
            StringBuilder sb = new StringBuilder();

            // Turn Escape characters into Actual characters
            int index = 0;
            while (index < InputString.Length)
            {
                var c = InputString[index];
                index++;
                // A backslash as the last character has nothing after it and is dropped from the
                // output.
                if (c == '\\')
                {
                    // Second char is Escape character

                    if (index < InputString.Length)
                    {
                        // Get the Escaped character
                        c = InputString[index];
                        index++;

                        // The switch has no default, so an escape letter not listed here, such as
                        // \q, appends neither the backslash nor the letter.
                        switch (c)
                        {
                            case '\'':
                                sb.Append(c);
                                break;
                            case '\"':
                                sb.Append(c);
                                break;
                            case '\\':
                                sb.Append(c);
                                break;
                            case 'a':
                                sb.Append((char)7);
                                break;
                            case 'b':
                                sb.Append((char)8);
                                break;
                            case 'f':
                                sb.Append((char)0xC);
                                break;
                            case 'n':
                                sb.Append('\n');
                                break;
                            case 'r':
                                sb.Append('\r');
                                break;
                            case 't':
                                sb.Append('\t');
                                break;
                            case 'v':
                                sb.Append((char)0xB);
                                break;
                            // Only the null itself is produced; digits after \0 are left for the
                            // main loop, so \01 gives a null followed by the character 1.
                            case '0':
                                sb.Append((char)0);
                                break;
                            case 'x':
                                {
                                    // Hex digits are consumed in groups of up to four for as long
                                    // as they continue, each group becoming one char: \x41424
                                    // gives char 0x4142 and then char 0x4. A \x with no hex digit
                                    // after it appends nothing.
                                    while (index < InputString.Length && Uri.IsHexDigit(InputString[index]))
                                    {
                                        // Convert up to 4 Hex characters into a character
                                        int cnt = 1;
                                        while (cnt < 4 && index + cnt < InputString.Length && Uri.IsHexDigit(InputString[index + cnt])) { cnt++; }
                                        string hexstr = InputString.Substring(index, cnt);
                                        index += cnt;

                                        sb.Append((char)Convert.ToInt32(hexstr, 16));
                                    }
                                }
                                break;
                            case 'u':
                                if (index + 3 < InputString.Length)
                                {
                                    // Convert 4 Hex characters into a Unicode character
                                    bool ok = true;
                                    for (int i = 0; i <= 3; i++)
                                    {
                                        if (!Uri.IsHexDigit(InputString[index + i]))
                                        {
                                            ok = false;
                                        }
                                    }
                                    if (ok)
                                    {
                                        string hexstr = InputString.Substring(index, 4);
                                        index += 4;

                                        sb.Append((char)Convert.ToInt32(hexstr, 16));
                                    }
                                    else
                                    {
                                        // Invalid \u, treat as normal slash u
                                        sb.Append("\\u");
                                    }
                                }
                                break;
                            case 'U':
                                // Eight characters must remain after \U, otherwise nothing is
                                // appended for it and the rest is copied as normal text.
                                if (index + 7 < InputString.Length)
                                {
                                    // To represent a unicode character just 16 bits are used. To cover the full
                                    // range of unicode characters ( using surrogate pairs ), you need to escape
                                    // the value with \U, which takes 8 hex values rather than 4.

                                    // Convert 8 Hex characters into a character or a surrogate pair
                                    bool ok = true;
                                    for (int i = 0; i <= 7; i++)
                                    {
                                        if (!Uri.IsHexDigit(InputString[index + i]))
                                        {
                                            ok = false;
                                        }
                                    }
                                    if (ok)
                                    {
                                        string hexstr = InputString.Substring(index, 8);
                                        int codePoint = Convert.ToInt32(hexstr, 16);
                                        // Eight hex digits can exceed int range: FFFFFFFF converts
                                        // to -1, which this check rejects along with anything
                                        // above 0x10FFFF, the top Unicode code point.
                                        ok = codePoint >= 0 && codePoint <= 0x10FFFF;
                                        if (ok)
                                        {
                                            index += 8;
                                            // Code points above 0xFFFF need two UTF-16 chars:
                                            // 0001F600 becomes the surrogate pair D83D DE00 via
                                            // ConvertFromUtf32; smaller values fit in one char.
                                            sb.Append(codePoint > char.MaxValue ? char.ConvertFromUtf32(codePoint) : ((char)codePoint).ToString());
                                        }
                                    }
                                    // When the digits fail or the value is out of range, index
                                    // stays at the first digit, so those characters follow the
                                    // literal \U as plain text.
                                    if (!ok)
                                    {
                                        // Invalid \U, treat as normal slash u
                                        sb.Append("\\U");
                                    }
                                }
                                break;
                        }
                    }
                }
                else
                {
                    // Normal character
                    sb.Append(c);
                }
            }
            return sb.ToString();
        }

        private static string UnEscapeCPP(string InputString)
        {
            // Turn Escape characters into Actual characters
            StringBuilder sb = new StringBuilder();
            int index = 0;
            while (index < InputString.Length)
            {
                var c = InputString[index];
                index++;
                if (c == '\\')
                {
                    // Second char is Escape character

                    if (index < InputString.Length)
                    {
                        // Get the Escaped character
                        c = InputString[index];
                        index++;

                        // As in UnEscapeCS there is no default case, so escapes starting with 4 to
                        // 7 or any unlisted letter append nothing.
                        switch (c)
                        {
                            case '\'':
                                sb.Append(c);
                                break;
                            case '\"':
                                sb.Append(c);
                                break;
                            case '\\':
                                sb.Append(c);
                                break;
                            case 'a':
                                sb.Append((char)7);
                                break;
                            case 'b':
                                sb.Append((char)8);
                                break;
                            case 'f':
                                sb.Append((char)0xC);
                                break;
                            case 'n':
                                sb.Append('\n');
                                break;
                            case 'r':
                                sb.Append('\r');
                                break;
                            case 't':
                                sb.Append('\t');
                                break;
                            case 'v':
                                sb.Append((char)0xB);
                                break;
                            case '0':
                            case '1':
                            case '2':
                            case '3':
                                // Stepping back places index on the digit just read, making it the
                                // first of up to three octal digits: \101 is octal 101, value 65,
                                // giving A; \08 gives a null, then 8 as text.
                                index--; // Extract escaped number starting from 0
                                if (index < InputString.Length && "01234567".IndexOf(InputString[index]) != -1)
                                {
                                    // Convert up to 3 octal digits into a character
                                    int cnt = 1;
                                    while (cnt < 3 && index + cnt < InputString.Length && "01234567".IndexOf(InputString[index + cnt]) != -1) { cnt++; }
                                    string hexstr = InputString.Substring(index, cnt);
                                    index += cnt;

                                    sb.Append((char)Convert.ToInt32(hexstr, 8));
                                }
                                break;
                            case 'X':
                            case 'x':
                                // Same four-digit grouping as the C# \x case, so \x41424 again
                                // yields char 0x4142 then char 0x4.
                                while (index < InputString.Length && Uri.IsHexDigit(InputString[index]))
                                {
                                    // Convert up to 4 Hex characters into a character
                                    int cnt = 1;
                                    while (cnt < 4 && index + cnt < InputString.Length && Uri.IsHexDigit(InputString[index + cnt])) { cnt++; }
                                    string hexstr = InputString.Substring(index, cnt);
                                    index += cnt;

                                    sb.Append((char)Convert.ToInt32(hexstr, 16));
                                }

                                break;
                        }
                    }
                }
                else
                {
                    // Normal character
                    sb.Append(c);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Resource-script strings write a quote as two quotes and otherwise use C++ escapes, so
        /// the pairs are collapsed first and the result then goes through UnEscapeCPP; the escaped
        /// form \\"" decodes back to \".
        /// </summary>
        private static string UnEscapeRC(string InputString)
        {
            // Replace "" with "
            string sTemp = InputString.Replace("\"\"", "\"");

            return UnEscapeCPP(sTemp);
        }

        #endregion Unescape

        #region Escape

        /// <summary>
        /// Visual Basic literals have no backslash escapes, so doubling each quote is the only
        /// change: say "hi" becomes say ""hi"".
        /// </summary>
        private static string EscapeVB(string InputString)
        {
            // Double any dbl quotes
            return InputString.Replace("\"", "\"\"");
        }

        /// <summary>
        /// A C# verbatim literal keeps backslashes and line breaks as they are, so only quotes are
        /// doubled.
        /// </summary>
        private static string EscapeCSVerbatim(string InputString)
        {
            // Double any dbl quotes
            return InputString.Replace("\"", "\"\"");
        }

        /// <summary>
        /// NullEscape lets EscapeCPP change the text written for a null char; C# reads \0 as a null
        /// alone, so the short form is the default.
        /// </summary>
        private static string EscapeCS(string InputString, string NullEscape = "\\0")
        {
            // Escape special C# characters
            StringBuilder sb = new StringBuilder();
            // Each character is looked at once; the single quote is not escaped, since it needs no
            // escape inside a double-quoted literal.
            for (int i = 0; i <= InputString.Length - 1; i++)
            {
                switch (InputString[i])
                {
                    case '\"':
                        sb.Append("\\\"");
                        break;
                    case '\\':
                        sb.Append("\\\\");
                        break;
                    case '\a':  // Alert
                        sb.Append("\\a");
                        break;
                    case '\b': // backspace
                        sb.Append("\\b");
                        break;
                    case '\f':  // form feed
                        sb.Append("\\f");
                        break;
                    case '\n':  // New line
                        sb.Append("\\n");
                        break;
                    case '\r':  // carriage return
                        sb.Append("\\r");
                        break;
                    case '\t':  // horizontal tab
                        sb.Append("\\t");
                        break;
                    case '\v': // vertical tab
                        sb.Append("\\v");
                        break;
                    case '\0': // Null char
                        sb.Append(NullEscape);
                        break;
                    // Chars 1 to 6 and everything in default are copied unchanged, so other
                    // control chars and non-ASCII text appear raw in the result; UnEscapeCS copies
                    // them back the same way.
                    case '\x0001':
                    case '\x0002':
                    case '\x0003':
                    case '\x0004':
                    case '\x0005':
                    case '\x0006':
                        sb.Append(InputString[i]);
                        break;
                    default:
                        sb.Append(InputString[i]);
                        break;
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// C++ string literals accept the same escapes that EscapeCS writes, so the C# routine is
        /// reused, except that a null is written \000: C++ reads up to three octal digits, so \0
        /// before a digit would take the digit in.
        /// </summary>
        private static string EscapeCPP(string InputString)
        {
            // Example: a null followed by 1 is written \0001, which UnEscapeCPP reads as the octal
            // 000, a null, and then the character 1.
            return EscapeCS(InputString, "\\000");
        }

        public static string EscapeRc(string InputString)
        {
            // EscapeRc is public and reachable without going through Escape, so it checks null
            // itself; an empty string skips the loop and returns empty.
            if (InputString == null)
            {
                return null;
            }

            // Escape special Rc characters. Slightly different from C++ escaping.
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i <= InputString.Length - 1; i++)
            {
                switch (InputString[i])
                {
                    // Unlike C++, a quote is written as two quotes, which UnEscapeRC collapses
                    // before decoding the backslash escapes.
                    case '\"':
                        sb.Append("\"\"");
                        break;
                    case '\\':
                        sb.Append("\\\\");
                        break;
                    case '\a':  // Alert
                        sb.Append("\\a");
                        break;
                    case '\b': // backspace
                        sb.Append("\\b");
                        break;
                    case '\f':  // form feed
                        sb.Append("\\f");
                        break;
                    case '\n':  // New line
                        sb.Append("\\n");
                        break;
                    case '\r':  // carriage return
                        sb.Append("\\r");
                        break;
                    case '\t':  // horizontal tab
                        sb.Append("\\t");
                        break;
                    case '\v': // vertical tab
                        sb.Append("\\v");
                        break;
                    case '\0': // Null char, as three octal digits so a following digit is not read into it
                        sb.Append("\\000");
                        break;
                    // Other control chars and non-ASCII text are copied unchanged, as in EscapeCS.
                    case '\x0001':
                    case '\x0002':
                    case '\x0003':
                    case '\x0004':
                    case '\x0005':
                    case '\x0006':
                        sb.Append(InputString[i]);
                        break;
                    default:
                        sb.Append(InputString[i]);
                        break;
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Writes the C++ backslash escapes, including \000 for null, but leaves double quotes
        /// untouched; UnEscape reads the result back with UnEscapeCPP.
        /// </summary>
        private static string EscapeExcelExport(string InputString)
        {
            // Escape special Excel Export characters
            StringBuilder sb = new StringBuilder();

            for (int i = 0; i <= InputString.Length - 1; i++)
            {
                switch (InputString[i])
                {
                    // There is no quote case, so a double quote falls to default and is copied as
                    // is.
                    case '\\':
                        sb.Append("\\\\");
                        break;
                    case '\a':  // Alert
                        sb.Append("\\a");
                        break;
                    case '\b': // backspace
                        sb.Append("\\b");
                        break;
                    case '\f':  // form feed
                        sb.Append("\\f");
                        break;
                    case '\n':  // New line
                        sb.Append("\\n");
                        break;
                    case '\r':  // carriage return
                        sb.Append("\\r");
                        break;
                    case '\t':  // horizontal tab
                        sb.Append("\\t");
                        break;
                    case '\v': // vertical tab
                        sb.Append("\\v");
                        break;
                    case '\0': // Null char, as three octal digits so a following digit is not read into it
                        sb.Append("\\000");
                        break;
                    case '\x0001':
                    case '\x0002':
                    case '\x0003':
                    case '\x0004':
                    case '\x0005':
                    case '\x0006':
                        sb.Append(InputString[i]);
                        break;
                    default:
                        sb.Append(InputString[i]);
                        break;
                }
            }

            return sb.ToString();
        }
        #endregion Escape
    }
}
