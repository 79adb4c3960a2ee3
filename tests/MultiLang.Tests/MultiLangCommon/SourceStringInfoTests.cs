using MultiLangCommon;
using Xunit;
using L = MultiLangCommon.enumProgrammingLanguage;

namespace MultiLang.Tests.MultiLangCommon
{
    public class SourceStringInfoTests
    {
        [Fact]
        public void OuterSpanTakesInTheQuotes()
        {
            var s = new SourceStringInfo("a\"b", false, 3, 10, 3, 12, L.clCSharp);

            Assert.Equal(new[] { 3, 10, 3, 9, 3, 13 }, new[] { s.InnerLine, s.InnerChar, s.OuterLine, s.OuterChar, s.OuterEndLine, s.OuterEndChar });
            Assert.Equal("a\\\"b", s.EscapedText);
            Assert.Equal("a\"b", s.Text);
            Assert.Equal(-1, s.StringID);
        }

        [Fact]
        public void ParserConstructorKeepsTheTextEscaped()
        {
            var s = new SourceStringInfo("x\\ty", 1, 5, 1, 8, L.clCSharp, '\'');

            Assert.Equal("x\\ty", s.EscapedText);
            Assert.Equal("x\ty", s.Text);
            Assert.Equal("'x\\ty'", s.OuterText);
            Assert.Equal(4, s.OuterChar);
        }

        [Fact]
        public void InterpolationWidensTheOuterSpanOnce()
        {
            var s = new SourceStringInfo("a{b}", true, 1, 5, 1, 8, L.clVisualBasic);

            s.IsInterpolatedString = true;
            s.IsInterpolatedString = true;

            Assert.Equal("$\"a{b}\"", s.OuterText);
            Assert.Equal(3, s.OuterChar);
        }

        [Fact]
        public void ShiftRightOnLineMovesOnlyThatLine()
        {
            var s = new SourceStringInfo("ab", true, 2, 5, 4, 3, L.clCSharp)
            {
                ScriptPos = new PosLineCol(40, 2, 4),
                ScriptEnd = new PosLineCol(60, 4, 4),
            };

            s.ShiftRightOnLine(2, 3);

            Assert.Equal(new[] { 8, 7, 4 }, new[] { s.InnerChar, s.OuterChar, s.OuterEndChar });
            Assert.Equal(new PosLineCol(43, 2, 7), s.ScriptPos);
            Assert.Equal(new PosLineCol(60, 4, 4), s.ScriptEnd);
        }

        [Theory]
        [InlineData(L.clVisualBasic, false, 12, "ml_string(12, \"a\"\"b\")")]
        [InlineData(L.clCSharp, false, 12, "ml.ml_string(12, \"a\\\"b\")")]
        [InlineData(L.clCSharp, true, 7, "ml.ml_string(7, @\"a\"\"b\")")]
        [InlineData(L.clCpp, false, 3, "ML_STRING(3, \"a\\\"b\")")]
        [InlineData(L.clCSharp, false, -1, "\"a\\\"b\"")]
        public void FabricatesTheLookupCall(L lang, bool verbatim, int id, string expected)
        {
            var s = new SourceStringInfo("a\"b", false, 1, 2, 1, 5, lang, verbatim) { StringID = id };

            Assert.Equal(expected, s.FabricateOuterString());
        }
    }
}
