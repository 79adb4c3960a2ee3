using MultiLangCommon;
using Xunit;

namespace MultiLang.Tests.MultiLangCommon
{
    public class ResourceNameUtilTests
    {
        [Theory]
        [InlineData("Press any key to continue!", null, "Press_any_key_to_continue")]
        [InlineData("Hello,  world  ", null, "Hello_world")]
        [InlineData("!?!", null, "res")]
        [InlineData("Save", "btn", "btnSave")]
        [InlineData("A very long text that will not fit the limit", "lbl", "lblA_very_long_text_that_will_")]
        public void FabricatesNamesFromText(string text, string prefix, string expected)
        {
            Assert.Equal(expected, ResourceNameUtil.FabricateNonUniqueResourceName(text, prefix));
        }

        [Theory]
        [InlineData("Name", "Other", "Name")]
        [InlineData("Name", "name,Name0", "Name1")]
        [InlineData("1st", "", "_1st")]
        [InlineData("class", "", "_class")]
        [InlineData("string", "_string", "_string0")]
        [InlineData("Class", "", "Class")]
        [InlineData("resources", "", "_resources")]
        [InlineData(" ", "res", "res0")]
        public void MakesNamesValidAndUnique(string candidate, string existing, string expected)
        {
            Assert.Equal(expected, ResourceNameUtil.CheckUniqueResourceName(candidate, existing.Split(',')));
        }

        [Fact]
        public void EditedNamesLoseRunsOfOtherCharacters()
        {
            Assert.Equal("a_b_c", ResourceNameUtil.CheckEditedResourceName("a b--c "));
        }

        [Theory]
        [InlineData(enumFormOrControl.DerivedForm, true, false, false)]
        [InlineData(enumFormOrControl.DerivedControl, true, false, false)]
        [InlineData(enumFormOrControl.Window, false, true, false)]
        [InlineData(enumFormOrControl.WpfUserControl, false, true, false)]
        [InlineData(enumFormOrControl.MasterPage, false, false, true)]
        [InlineData(enumFormOrControl.WebControl, false, false, true)]
        [InlineData(enumFormOrControl.GlobalResourceFile, false, false, false)]
        public void FormKindsGroupByTechnology(enumFormOrControl kind, bool winForms, bool wpf, bool aspx)
        {
            Assert.Equal(new[] { winForms, wpf, aspx }, new[] { kind.IsWinForms(), kind.IsWpf(), kind.IsAspx() });
        }
    }
}
