/*
 * Checks, with xUnit, the string and collection extension helpers, the culture display-name
 * converter, change notification through BindableBase, the relay commands and the MAPI sender.
 * Each test builds its inputs inline and shares no state. Many rows pass null or empty strings to
 * pin down how the extension methods treat them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Xunit;

namespace MultiLangBase.Tests
{
    public class ExtensionMethodsBaseTests
    {
        /// <summary>
        /// Null and empty count as no content, while blank text counts as content but not as real
        /// content, so HasContent and HasRealContent differ only there; the IsNull… helpers are
        /// checked as their exact negations.
        /// </summary>
        [Theory]
        [InlineData(null, false, false)]
        [InlineData("", false, false)]
        [InlineData(" \t", true, false)]
        [InlineData("a", true, true)]
        public void ContentTestsTreatNullEmptyAndBlankApart(string s, bool content, bool realContent)
        {
            Assert.Equal(content, s.HasContent());
            Assert.Equal(!content, s.IsNullOrEmpty());
            Assert.Equal(realContent, s.HasRealContent());
            Assert.Equal(!realContent, s.IsNullOrWhiteSpace());
        }

        [Fact]
        public void NoCaseComparisonsIgnoreCaseAndAcceptNull()
        {
            Assert.True("Windows".EqualsNoCase("WINDOWS"));
            // Two nulls compare equal, a string against null compares unequal, and a null receiver
            // in ContainsNoCase gives false instead of throwing.
            Assert.True(((string)null).EqualsNoCase(null));
            Assert.True("MLRuntime".NotEqualsNoCase(null));
            Assert.True(@"C:\x\Form1.Designer.vb".ContainsNoCase(".designer."));
            Assert.False(((string)null).ContainsNoCase("x"));
            Assert.True("// mlhidefile".ContainsNoCase("MLHIDEFILE"));
        }

        /// <summary>
        /// The second row has digits, a comma and a percent sign but no letter, so it counts as
        /// letterless, as empty and null do.
        /// </summary>
        [Theory]
        [InlineData("Hello", true)]
        [InlineData("12,5 %", false)]
        [InlineData("", false)]
        [InlineData(null, false)]
        public void ContainsLettersSkipsTextsWithoutLetters(string s, bool expected)
        {
            Assert.Equal(expected, s.ContainsLetters());
        }

        /// <summary>
        /// Case is ignored in the first two rows, and both differently cased paths in the second
        /// row are replaced; "ab" becomes "aab" because inserted text is not searched again; the
        /// ordinal fourth row keeps "Ab"; an empty oldValue leaves the text as is.
        /// </summary>
        [Theory]
        [InlineData(@"%multilangroot%\T\a.vb", "%MultiLangRoot%", @"C:\ML", StringComparison.InvariantCultureIgnoreCase, @"C:\ML\T\a.vb")]
        [InlineData(@"c:\ml\a;C:\ML\b", @"C:\ML", "%R%", StringComparison.OrdinalIgnoreCase, @"%R%\a;%R%\b")]
        [InlineData("ab", "a", "aa", StringComparison.Ordinal, "aab")]
        [InlineData("Ab", "a", "x", StringComparison.Ordinal, "Ab")]
        [InlineData(@"C:\x", "", "%MultiLangRoot%", StringComparison.OrdinalIgnoreCase, @"C:\x")]
        public void ReplaceNoCaseReplacesEveryMatchOnce(string s, string oldValue, string newValue, StringComparison cmp, string expected)
        {
            Assert.Equal(expected, s.ReplaceNoCase(oldValue, newValue, cmp));
        }

        [Fact]
        public void FileExtensionAndCollectionHelpers()
        {
            // The extension comes without its dot and upper-cased, so "Strings.de.resx" gives only
            // "RESX"; a name with no dot gives an empty string.
            Assert.Equal("RESX", @"C:\p\Strings.de.resx".FileExtension_nodot_uc());
            Assert.Equal("", "Makefile".FileExtension_nodot_uc());
            var set = new HashSet<string>();
            // AddNonNull returns false and adds nothing for null, so the set ends up with just
            // "a".
            Assert.False(set.AddNonNull(null));
            Assert.True(set.AddNonNull("a"));
            Assert.Single(set);

            // new string builds two equal but distinct instances, so the reference comparer finds
            // only the very object that is in the list.
            string a = new string('x', 2), b = new string('x', 2);
            var handled = new List<object> { a };
            Assert.False(handled.Contains(b, ReferenceEqualityComparer.Default));
            Assert.True(handled.Contains(a, ReferenceEqualityComparer.Default));
        }

        [Fact]
        public void CultureConverterShowsDisplayNamesAndReadsNamesOrDisplayNames()
        {
            // ConvertTo shows DisplayName, or a fixed text for null; ConvertFrom takes either the
            // culture name or the display name, and gives null for any other text.
            var conv = new CultureDisplayNameConverter();
            var de = CultureInfo.GetCultureInfo("de-DE");
            Assert.Equal(de.DisplayName, conv.ConvertTo(de, typeof(string)));
            Assert.Equal("Not a CultureInfo", conv.ConvertTo(null, typeof(string)));
            Assert.Equal(de, conv.ConvertFrom("de-DE"));
            Assert.Equal(de, conv.ConvertFrom(de.DisplayName));
            Assert.Null(conv.ConvertFrom("no such culture"));
        }
    }

    public class CommandAndBindingTests
    {
        private class Vm : BindableBase
        {
            private int _n;
            public int N { get => _n; set => Changed = SetProperty(ref _n, value); }
            public bool Changed;
        }

        [Fact]
        public void SetPropertyNotifiesOnlyOnChangeUnderThePropertyName()
        {
            var vm = new Vm();
            var names = new List<string>();
            vm.PropertyChanged += (s, e) => names.Add(e.PropertyName);
            // Assigning the same value again makes SetProperty return false and raise no event, so
            // only one notification, "N", is collected.
            vm.N = 1;
            Assert.True(vm.Changed);
            vm.N = 1;
            Assert.False(vm.Changed);
            Assert.Equal(new[] { "N" }, names);
        }

        [Fact]
        public void RelayCommandsRunTheirActionAndHonourCanExecute()
        {
            int runs = 0;
            bool allowed = false;
            // The predicate is asked on each CanExecute call, so changing the captured flag
            // changes the answer.
            var cmd = new RelayCommand(() => runs++, () => allowed);
            Assert.False(cmd.CanExecute(null));
            allowed = true;
            Assert.True(cmd.CanExecute(null));
            cmd.Execute(null);
            Assert.True(new RelayCommand(() => { }).CanExecute(null));
            Assert.Equal(1, runs);

            string got = null;
            var typed = new RelayCommand<string>(s => got = s);
            Assert.True(typed.CanExecute("x"));
            typed.Execute("x");
            Assert.Equal("x", got);
            // The typed command casts its parameter, so passing an int throws
            // InvalidCastException; a null action is rejected when the command is constructed.
            Assert.Throws<InvalidCastException>(() => typed.Execute(42));
            Assert.Throws<ArgumentNullException>(() => new RelayCommand((Action)null));
        }

        [Fact]
        public void SendMailWithoutAMailClientThrowsForTheCallerToReport()
        {
            var mapi = new MAPI();
            mapi.AddRecipientTo("someone@example.invalid");
            mapi.AddAttachment(typeof(MAPI).Assembly.Location);
            // Any exception type passes; the attachment is the file of the assembly that holds
            // MAPI.
            Assert.ThrowsAny<Exception>(() => mapi.SendMailPopup("Subject", "Body"));
        }
    }
}
