using MultiLangCommon;
using Xunit;
using L = MultiLangCommon.enumProgrammingLanguage;

namespace MultiLang.Tests.MultiLangCommon
{
    public class EscapeUtilTests
    {
        [Theory]
        [InlineData(L.clVisualBasic, false, "a\"b\n", "a\"\"b\n")]
        [InlineData(L.clCSharp, false, "a\"b\\\n\t\0", "a\\\"b\\\\\\n\\t\\0")]
        [InlineData(L.clCSharp, true, "a\"b\\", "a\"\"b\\")]
        [InlineData(L.clCpp, false, "\x0007\x000B", "\\a\\v")]
        [InlineData(L.clRCFile, false, "a\"b\\\r\n", "a\"\"b\\\\\\r\\n")]
        [InlineData(L.clExcelExport, false, "a\"b\n", "a\"b\\n")]
        [InlineData(L.clJavascript, false, "a\"b\n", "a\"b\n")]
        public void EscapesPerLanguage(L lang, bool verbatim, string plain, string escaped)
        {
            Assert.Equal(escaped, EscapeUtil.Escape(plain, lang, verbatim));
        }

        [Theory]
        [InlineData(L.clVisualBasic, false, "a\"\"\"\"b", "a\"\"b")]
        [InlineData(L.clCSharp, true, "a\"\"b\\n", "a\"b\\n")]
        [InlineData(L.clCSharp, false, "\\x41\\u0042\\t\\'\\q", "AB\t'")]
        [InlineData(L.clCSharp, false, "\\x41424", "\x4142\x0004")]
        [InlineData(L.clCSharp, false, "\\U0001F600", "\U0001F600")]
        [InlineData(L.clCSharp, false, "\\u12G4", "\\u12G4")]
        [InlineData(L.clCSharp, false, "ab\\", "ab")]
        [InlineData(L.clCpp, false, "\\101\\1010\\X41\\x42", "AA0AB")]
        [InlineData(L.clRCFile, false, "\"\"q\"\"\\101", "\"q\"A")]
        [InlineData(L.clExcelExport, false, "a\"b\\n\\101", "a\"b\nA")]
        [InlineData(L.clJavascript, false, "a\\n", "a\\n")]
        public void UnEscapesPerLanguage(L lang, bool verbatim, string escaped, string plain)
        {
            Assert.Equal(plain, EscapeUtil.UnEscape(escaped, lang, verbatim));
        }

        [Theory]
        [InlineData(L.clVisualBasic, false)]
        [InlineData(L.clCSharp, false)]
        [InlineData(L.clCSharp, true)]
        [InlineData(L.clCpp, false)]
        [InlineData(L.clRCFile, false)]
        [InlineData(L.clExcelExport, false)]
        public void EscapeThenUnEscapeGivesTheTextBack(L lang, bool verbatim)
        {
            const string text = "Say \"Hi\"\r\n\t\\ 'x' \x0007\0 é";
            Assert.Equal(text, EscapeUtil.UnEscape(EscapeUtil.Escape(text, lang, verbatim), lang, verbatim));
        }

        // C++ reads up to three octal digits after a backslash, so a null before a digit must not take the digit in.
        [Theory]
        [InlineData(L.clCpp)]
        [InlineData(L.clRCFile)]
        [InlineData(L.clExcelExport)]
        public void ANullBeforeADigitComesBack(L lang)
        {
            const string text = "a\0" + "12";
            Assert.Equal(text, EscapeUtil.UnEscape(EscapeUtil.Escape(text, lang), lang));
        }

        [Fact]
        public void NullAndEmptyPassThrough()
        {
            Assert.Null(EscapeUtil.Escape(null, L.clCSharp));
            Assert.Null(EscapeUtil.UnEscape(null, L.clCpp));
            Assert.Null(EscapeUtil.EscapeRc(null));
            Assert.Equal("", EscapeUtil.UnEscape("", L.clCSharp));
        }
    }
}
