/*
 * Tests the shared services. EnumDescConverter shows and reads English descriptions but plain
 * member names under the invariant culture, and lists only described values. LoggingService writes
 * timestamped, plain and exception lines to its log file. TraceBufferService is one shared buffer
 * that drops its oldest items.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangServices
{
    [Collection("MultiLangServices")]
    public class ServiceTests
    {
        [Theory]
        [InlineData(enumProjectStorage.SingleXML, "XML")]
        [InlineData(enumProjectStorage.SolutionLevelXML, "XML files at project and solution level")]
        [InlineData(enumGbdConnectionMode.SQLite, "SQLite Database")]
        public void EnumDescConverterShowsAndReadsDescriptions(Enum value, string text)
        {
            // The converter is built for the enum type of each value, so one theory covers two
            // enum types.
            var conv = new global::MultiLangServices.EnumDescConverter(value.GetType());
            var en = CultureInfo.GetCultureInfo("en");

            Assert.Equal(text, conv.ConvertTo(null, en, value, typeof(string)));
            Assert.Equal(value, conv.ConvertFrom(null, en, text));
            // Under the invariant culture the text is the member name, e.g. SingleXML, in both
            // directions.
            Assert.Equal(value.ToString(), conv.ConvertTo(null, CultureInfo.InvariantCulture, value, typeof(string)));
            Assert.Equal(value, conv.ConvertFrom(null, CultureInfo.InvariantCulture, value.ToString()));
        }

        [Fact]
        public void EnumDescConverterListsOnlyDescribedValues()
        {
            var values = new global::MultiLangServices.EnumDescConverter(typeof(enumGbdConnectionMode)).GetStandardValues(null).Cast<object>().ToList();

            Assert.Equal(4, values.Count);
            // TypeDescriptor returns this converter for enumColourConfig without being told, so
            // the converter is attached to that enum type itself.
            Assert.Same(typeof(global::MultiLangServices.EnumDescConverter), TypeDescriptor.GetConverter(typeof(enumColourConfig)).GetType());
        }

        [Fact]
        public void LoggingServiceWritesItsLog()
        {
            var log = LoggingService.InitServiceForUnitTests();
            log.Log("Value {0}", 42);
            log.LogWithoutTimestamp("plain line");
            log.LogException(new InvalidOperationException("broken"));

            Assert.True(log.IsInitialised);
            string text;
            // FileShare.ReadWrite lets the file be opened while the logger may still hold it open
            // for writing.
            using (var s = new FileStream(log.LogName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                text = new StreamReader(s).ReadToEnd();
            Assert.StartsWith("MultiLang.NET Version Unit tests", text);
            // Expects a time with six fractional digits, then a two-digit field in brackets, then
            // the formatted message.
            Assert.Matches(@"\d\d:\d\d:\d\d\.\d{6} \[\d\d\] Value 42", text);
            Assert.Contains(Environment.NewLine + "plain line" + Environment.NewLine, text);
            // The exception entry names the method that logged it, here this test.
            Assert.Contains("Unhandled error in LoggingServiceWritesItsLog", text);
            Assert.Contains("broken", text);
        }

        [Fact]
        public void TraceBufferKeepsTheNewestItems()
        {
            var trace = TraceBufferService.GetService();
            // A unique tag keeps items added by other tests to the shared buffer from matching.
            string tag = Guid.NewGuid().ToString("N");
            // 20005 items are added, 5 more than the 20000 the buffer is expected to keep.
            for (int i = 0; i < 20005; i++)
                trace.Add(tag + i);

            Assert.Same(trace, TraceBufferService.GetService());
            // Either 20000 or 20001 items are accepted, so the exact point of trimming is left
            // open.
            Assert.InRange(trace.Items.Count, 20000, 20001);
            Assert.Equal(tag + 20004, trace.Items.Last().Description);
            // The first item added must have been dropped.
            Assert.DoesNotContain(trace.Items, t => t.Description == tag + 0);
            Assert.True((DateTime.Now - trace.Items.Last().TimeStamp).TotalMinutes < 1);
        }
    }
}
