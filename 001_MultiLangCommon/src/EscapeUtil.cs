namespace MultiLangCommon
{
    using System;
    using System.Text;

    /// <summary>
    /// Converts text between its plain form and the escaped form used inside string literals of
    /// each supported language. Languages without a case here pass through unchanged in both
    /// directions.
    /// </summary>
    public static class EscapeUtil
    {
        public static string Escape(string InputString, enumProgrammingLanguage ProgLang, bool IsVerbatim = false)
        {
            // Null and empty come back unchanged, so the per-language escapers never see null.
            // IsVerbatim only matters for C#.
            if (string.IsNullOrEmpty(InputString)) return InputString;

            switch (ProgLang)
            {
                case enumProgrammingLanguage.clVisualBasic:
                    return EscapeVB(InputString);
                case enumProgrammingLanguage.clCSharp:
                    return IsVerbatim ? EscapeCSVerbatim(InputString) : EscapeCS(InputString);
                case enumProgrammingLanguage.clCpp:
                    return EscapeCPP(InputString);
                case enumProgrammingLanguage.clRCFile:
                    return EscapeRc(InputString);
                case enumProgrammingLanguage.clExcelExport:
                    return EscapeExcelExport(InputString);
                default:
                    return InputString;
            }
        }

        public static string UnEscape(string InputString, enumProgrammingLanguage ProgLang, bool IsVerbatim = false)
        {
            // Only null returns early. An empty string still reaches the decoders, which return it
            // empty.
            if (InputString == null)
                return null;
            switch (ProgLang)
            {
                case enumProgrammingLanguage.clVisualBasic:
                    return UnEscapeVB(InputString);
                case enumProgrammingLanguage.clCSharp:
                    return IsVerbatim ? UnEscapeCSVerbatim(InputString) : UnEscapeCS(InputString);
                case enumProgrammingLanguage.clCpp:
                    return UnEscapeCPP(InputString);
                case enumProgrammingLanguage.clRCFile:
                    return UnEscapeRC(InputString);
                case enumProgrammingLanguage.clExcelExport:
                    // Excel export text is decoded with the C++ rules, which cover the backslash
                    // sequences EscapeExcelExport writes.
                    return UnEscapeCPP(InputString);
                default:
                    return InputString;
            }
        }

        /// <summary>
        /// VB has no backslash escapes: a quote inside a literal is written twice, and everything
        /// else is literal.
        /// </summary>
        private static string UnEscapeVB(string InputString)
        {
            // Replace works left to right without overlap, so four quotes in a row become two.
            return InputString.Replace("\"\"", "\"");
        }

        private static string UnEscapeCSVerbatim(string InputString)
        {
            return InputString.Replace("\"\"", "\"");
        }

        /// <summary>
        /// Reads the text once, left to right. Each backslash plus the following letter is replaced
        /// by the character it stands for. An escape letter with no case here is dropped together
        /// with its backslash.
        /// </summary>
        private static string UnEscapeCS(string InputString)
        {
            StringBuilder sb = new StringBuilder();

            var index = 0;
            while (index < InputString.Length)
            {
                var ch = InputString[index];
                index++;

                if (ch != '\\')
                {
                    // This does not seem to include embedded single or double quotes themselves.
                    // These are/should have been resolved by the parser, resulting in their actual
                    // characters, which do not themselves have to get unescaped again (I think).
                    sb.Append(ch);
                    continue;
                }

                // Beginnen van een ontsnapping o.i.v. backslash
                if (index >= InputString.Length)
                    continue;

                // A backslash that ends the input never gets here and is simply dropped. From here
                // on, index points past the escape letter.
                ch = InputString[index];
                index++;
                switch (ch)
                {
                    // MANAGE SINGLE-CHARACTER ESCAPES
                    case '\'':
                        sb.Append(ch);
                        break;
                    case '"':
                        sb.Append(ch);
                        break;
                    case '\\':
                        sb.Append(ch);
                        break;
                    case 'a':
                        sb.Append('\x0007');
                        break;
                    case 'b':
                        sb.Append('\x0008');
                        break;
                    case 'f':
                        sb.Append('\x000C');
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
                        sb.Append('\x000B');
                        break;
                    // Only a lone \0 is decoded. Digits after it are copied as ordinary
                    // characters.
                    case '0':
                        sb.Append('\0');
                        break;

                    // HANDLE HexCharacterEscape   \xXXXX...
                    case 'x':
                    {
                        // Takes hex digits in groups of up to four, one character per group, and
                        // repeats while hex digits follow. For example, \x41424 gives 0x4142 and
                        // then 0x4. With no hex digit after it, the \x is dropped.
                        while (index < InputString.Length && Uri.IsHexDigit(InputString[index]))
                        {
                            var y = 1;
                            while (y < 4 && index + y < InputString.Length && Uri.IsHexDigit(InputString[index + y]))
                                y++;
                            var s = InputString.Substring(index, y);
                            index += y;
                            sb.Append((char) Convert.ToInt32(s, 16));
                        }

                        break;
                    }

                    // HANDLE UnicodeEscapeSequence
                    case 'u':
                    {
                        if (index + 3 >= InputString.Length)
                            continue;

                        // check and see if it is a valid \uXXXX format
                        var valid = true;
                        for (var y = 0; y <= 3; y++)
                        {
                            if (!Uri.IsHexDigit(InputString[index + y]))
                                valid = false;
                        }

                        if (valid)
                        {
                            var s = InputString.Substring(index, 4);
                            index += 4;
                            sb.Append((char) Convert.ToInt32(s, 16));
                        }
                        else
                            sb.Append(@"\u");
                        break;
                    }

                    case 'U':
                    {
                        if (index + 7 >= InputString.Length)
                            continue;
                        // check and see if it is a valid \UXXXXXXXX format
                        var valid = true;
                        for (var y = 0; y <= 7; y++)
                        {
                            if (!Uri.IsHexDigit(InputString[index + y]))
                                valid = false;
                        }

                        if (valid)
                        {
                            // The eight digits are emitted as two characters of four hex digits
                            // each. For example, \U0001F600 gives 0x0001 and then 0xF600.
                            var s = InputString.Substring(index, 4);
                            index += 4;
                            sb.Append((char) Convert.ToInt32(s, 16));

                            s = InputString.Substring(index, 4);
                            index += 4;
                            sb.Append((char) Convert.ToInt32(s, 16));
                        }
                        else
                            sb.Append(@"\U");
                        break;
                    }
                }
            }

            return sb.ToString();
        }

        private static string UnEscapeCPP(string InputString)
        {
            var sb = new StringBuilder();

            var index = 0;
            while (index < InputString.Length)
            {
                var ch = InputString[index];
                index++;

                if (ch != '\\')
                {
                    // This does not seem to include embedded single or double quotes themselves.
                    // These are/should have been resolved by the parser, resulting in their actual
                    // characters, which do not themselves have to get unescaped again (I think).
                    sb.Append(ch);
                    continue;
                }

                // Beginnen van een ontsnapping o.i.v. backslash
                if (index >= InputString.Length)
                    continue;

                ch = InputString[index];
                index++;
                switch (ch)
                {
                    // MANAGE SINGLE-CHARACTER ESCAPES
                    case '\'':
                        sb.Append(ch);
                        break;
                    case '"':
                        sb.Append(ch);
                        break;
                    case '\\':
                        sb.Append(ch);
                        break;
                    case 'a':
                        sb.Append('\x0007');
                        break;
                    case 'b':
                        sb.Append('\x0008');
                        break;
                    case 'f':
                        sb.Append('\x000C');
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
                        sb.Append('\x000B');
                        break;
                    // octale ontsnappingen: beginnend (0,1,2,3), per teken hoogstens 3 octale cijfers
                    case '0':
                    case '1':
                    case '2':
                    case '3':
                    {
                        // Step back so the leading digit is part of the first octal group.
                        index--;
                        while (true)
                        {
                            var y = 1;
                            // Groups of up to three octal digits each become one character, and
                            // groups repeat while octal digits follow. For example, \1010 gives
                            // 0x41 and then 0.
                            while (y < 3 && index + y < InputString.Length && "01234567".IndexOf(InputString[index + y]) != -1)
                                    y++;
                            var s = InputString.Substring(index, y);
                            index += y;
                            sb.Append((char) Convert.ToInt32(s, 8));
                            if (index >= InputString.Length)
                                break;
                            if ("01234567".IndexOf(InputString[index]) == -1)
                                break;
                        }

                        break;
                    }
                    // hex ontsnappingen: X of x gevolgd door hex-cijfers, per teken tot 4
                    case 'X':
                    {
                        // Upper-case X is treated exactly like lower-case x below.
                        while (index < InputString.Length && Uri.IsHexDigit(InputString[index]))
                        {
                            var y = 1;
                            while (y < 4 && index + y < InputString.Length && Uri.IsHexDigit(InputString[index + y]))
                                y++;
                            var s = InputString.Substring(index, y);
                            index += y;
                            sb.Append((char) Convert.ToInt32(s, 16));
                        }

                        break;
                    }
                    case 'x':
                    {
                        while (index < InputString.Length && Uri.IsHexDigit(InputString[index]))
                        {
                            var y = 1;
                            while (y < 4 && index + y < InputString.Length && Uri.IsHexDigit(InputString[index + y]))
                                y++;
                            var s = InputString.Substring(index, y);
                            index += y;
                            sb.Append((char) Convert.ToInt32(s, 16));
                        }

                        break;
                    }
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Doubled quotes are collapsed first, then backslash sequences are decoded with the C++
        /// rules.
        /// </summary>
        private static string UnEscapeRC(string InputString)
        {
            // It seems dubious but the .Net VB implementation of escaping resources seems to escape pretty
            // much all punctuation marks.
            // As they are not actually escaped in the original (somehow VB still handles them like that
            // somewhere), we can't really do the same thing to unescape the string.
            // Since the only think VB actually uses as escape characters are quotes, we'll do those.
            // Handling odd-quoted strings in source files are the task of the file parser, not the escaping.
            return UnEscapeCPP(InputString.Replace("\"\"", "\""));
        }

        /// <summary>
        /// Only the quote is escaped, by doubling it, so a"b becomes a""b.
        /// </summary>
        private static string EscapeVB(string InputString)
        {
            return InputString.Replace("\"", "\"\"");
        }

        private static string EscapeCSVerbatim(string InputString)
            // for  verbatim strings: the only escape sequence that is recognized is "" for "...
        {
            return InputString.Replace("\"", "\"\"");
        }

        /// <summary>
        /// Writes the backslash form of each character that UnEscapeCS decodes from a single
        /// letter. Every other character, including single quotes and non-ASCII, is copied
        /// unchanged.
        /// </summary>
        private static string EscapeCS(string InputString)
        {
            var sb = new StringBuilder();

            for (var i = 0; i <= InputString.Length - 1; i++)
            {
                var ch = InputString[i];
                switch (ch)
                {
                    case '"':
                        sb.Append("\\\"");
                        break;
                    case '\\':
                        sb.Append(@"\\");
                        break;
                    case '\x0007':
                        sb.Append(@"\a");
                        break;
                    case '\x0008':
                        sb.Append(@"\b");
                        break;
                    case '\x000C':
                        sb.Append(@"\f");
                        break;
                    case '\n':
                        sb.Append(@"\n");
                        break;
                    case '\r':
                        sb.Append(@"\r");
                        break;
                    case '\t':
                        sb.Append(@"\t");
                        break;
                    case '\x000B':
                        sb.Append(@"\v");
                        break;
                    case '\0':
                        sb.Append(@"\0");
                        break;
                    default:
                        sb.Append(ch);
                        break;
                }
            }

            return sb.ToString();
        }

        private static string EscapeCPP(string InputString)
        {
            // this may be incorrect, but works for the moment
            return EscapeCS(InputString);
        }

        /// <summary>
        /// Same table as EscapeCS, but public and null-safe. Quotes are written as backslash-quote,
        /// not doubled.
        /// </summary>
        public static string EscapeRc(string InputString)
        {
            if (InputString == null)
                return null;
            var sb = new StringBuilder();

            for (var i = 0; i <= InputString.Length - 1; i++)
            {
                var ch = InputString[i];
                switch (ch)
                {
                    case '"':
                        sb.Append("\\\"");
                        break;
                    case '\\':
                        sb.Append(@"\\");
                        break;
                    case '\x0007':
                        sb.Append(@"\a");
                        break;
                    case '\x0008':
                        sb.Append(@"\b");
                        break;
                    case '\x000C':
                        sb.Append(@"\f");
                        break;
                    case '\n':
                        sb.Append(@"\n");
                        break;
                    case '\r':
                        sb.Append(@"\r");
                        break;
                    case '\t':
                        sb.Append(@"\t");
                        break;
                    case '\x000B':
                        sb.Append(@"\v");
                        break;
                    case '\0':
                        sb.Append(@"\0");
                        break;
                    default:
                        sb.Append(ch);
                        break;
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Like EscapeCS, but double quotes are left as they are. Line breaks and tabs become \n,
        /// \r and \t, so the output contains none of them raw.
        /// </summary>
        private static string EscapeExcelExport(string InputString)
        {
            var sb = new StringBuilder();

            for (var i = 0; i <= InputString.Length - 1; i++)
            {
                var ch = InputString[i];
                switch (ch)
                {
                    case '\\':
                        sb.Append(@"\\");
                        break;
                    case '\x0007':
                        sb.Append(@"\a");
                        break;
                    case '\x0008':
                        sb.Append(@"\b");
                        break;
                    case '\x000C':
                        sb.Append(@"\f");
                        break;
                    case '\n':
                        sb.Append(@"\n");
                        break;
                    case '\r':
                        sb.Append(@"\r");
                        break;
                    case '\t':
                        sb.Append(@"\t");
                        break;
                    case '\x000B':
                        sb.Append(@"\v");
                        break;
                    case '\0':
                        sb.Append(@"\0");
                        break;
                    default:
                        sb.Append(ch);
                        break;
                }
            }

            return sb.ToString();
        }
    }
}
