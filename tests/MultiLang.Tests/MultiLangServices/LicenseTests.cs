/*
 * Checks that LicenseService refuses made-up, malformed or refused-owner keys, leaving the program
 * unlicensed with a count of 0 but still recording the owner. It also checks that 1000 seeded
 * random keys are all refused, and that the license editor view model counts three wrong keys down
 * to zero chances and then offers the trial. All of this is static state in the service, hence the
 * shared collection.
 */
using Microsoft.VisualStudio.Shell;
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangServices
{
    [Collection("MultiLangServices")]
    public class LicenseTests
    {
        [Theory]
        [InlineData("John Smith", "12345-67890")]   // made-up key
        [InlineData("20200101 Trial", "00240-00000")] // trial owner name with a past date
        [InlineData("JaneDoe", "12345-67890")]      // owner refused whatever the key
        [InlineData("board4all", "12345-67890")]
        [InlineData("", "12345-67890")]
        [InlineData("John Smith", "not a key")]
        public void KeyIsRefusedAndTheProgramRunsAsATrial(string owner, string key)
        {
            // The outcome is read afterwards from the service's static properties, not from a
            // return value.
            LicenseService.CalcLicenseCount(owner, key);

            Assert.False(LicenseService.IsLicensed);
            Assert.Equal(0, LicenseService.LicenseCount);
            Assert.Equal(owner, LicenseService.LicenseOwner);
        }

        // Only a whole count is accepted: random keys are refused (before, about one in a hundred decoded as a count).
        [Fact]
        public void RandomKeysAreRefused()
        {
            // Seed 1 makes the 1000 keys the same on each run; each half is padded to five digits,
            // e.g. 42 gives 00042.
            var random = new System.Random(1);
            int accepted = 0;
            for (int i = 0; i < 1000; i++)
            {
                LicenseService.CalcLicenseCount("John Smith", $"{random.Next(65536):00000}-{random.Next(65536):00000}");
                if (LicenseService.IsLicensed)
                    accepted++;
            }

            Assert.Equal(0, accepted);
        }

        [Fact]
        public void ThreeWrongKeysUseUpTheChances()
        {
            ThreadHelper.UseCurrentThreadAsUIThread();
            // Set explicitly, because the static count may have been changed by an earlier test.
            LicenseService.ChancesLeft = 3;
            var vm = new LicenseEditorViewModel { LicenseOwner = "John Smith", LicenseKey = "12345-67890" };

            // i runs 2, 1, 0, so each pass expects the number of chances left after that wrong
            // key.
            for (int i = 2; i >= 0; i--)
            {
                Assert.True(vm.CheckCommand.CanExecute(null));
                vm.CheckCommand.Execute(null);
                Assert.Equal($"Invalid key. {i} chances left!", vm.LicenseText);
            }

            Assert.Equal(0, LicenseService.ChancesLeft);
            Assert.False(LicenseService.IsLicensed);
            Assert.Equal("Use Trial Version", vm.CloseCaption);
            Assert.NotNull(vm.UseTrialCommand);
        }
    }
}
