/*
 * Checks that option pages keep their values through storage. GeneralOptions values saved by one
 * instance appear in the pages that SettingsService.InitOptionsPages creates for a package.
 * C++/MFC and WPF options survive a save and a reload into new instances. Both tests reset the
 * pages at the end, so stored values do not carry into later tests.
 */
using MultiLangServices;
using Xunit;

namespace MultiLang.Tests.MultiLangServices
{
    [Collection("MultiLangServices")]
    public class OptionPageTests
    {
        /// <summary>
        /// An empty package is all InitOptionsPages needs here.
        /// </summary>
        class TestPackage : Microsoft.VisualStudio.Shell.Package { }

        [Fact]
        public void GeneralOptionsAreSavedAndLoaded()
        {
            var page = new GeneralOptions();
            // Starting from defaults keeps values stored by an earlier run out of the checks.
            page.ResetSettings();
            page.AzureServicesKey = "key-1";
            page.ShowSelectDialog = false;
            page.DefaultProjectStorage = enumProjectStorage.SolutionLevelXML;
            page.ColourConfig = enumColourConfig.UseCustomColours;
            page.ShowDebugMessages = true;
            page.SaveSettingsToStorage();

            SettingsService.InitOptionsPages(new TestPackage());
            var loaded = SettingsService.GeneralSettings;

            Assert.Equal("key-1", loaded.AzureServicesKey);
            Assert.False(loaded.ShowSelectDialog);
            Assert.Equal(enumProjectStorage.SolutionLevelXML, loaded.DefaultProjectStorage);
            Assert.Equal(enumColourConfig.UseCustomColours, loaded.ColourConfig);
            Assert.True(loaded.ShowDebugMessages);
            // InitOptionsPages also sets up the hidden, translation memory and smart device pages,
            // and the hidden page's UI culture is expected to be en.
            Assert.Equal("en", SettingsService.HiddenSettings.UiCulture.Name);
            Assert.NotNull(SettingsService.TranslationMemorySettings);
            Assert.NotNull(SettingsService.SmartDeviceSettings);

            loaded.ResetSettings();
            Assert.Equal(string.Empty, loaded.AzureServicesKey);
            Assert.True(loaded.ShowSelectDialog);
            Assert.Equal(enumColourConfig.UseDefaults, loaded.ColourConfig);
            // A new instance loading from storage sees the empty key, which shows that
            // ResetSettings also wrote the defaults back.
            var fresh = new GeneralOptions();
            fresh.LoadSettingsFromStorage();
            Assert.Equal(string.Empty, fresh.AzureServicesKey);
        }

        [Fact]
        public void OtherPagesKeepTheirSettings()
        {
            var cpp = new CppMfcOptions();
            cpp.ResetSettings();
            cpp.mLocalizedCopyOf_PNG = false;
            cpp.Unmanaged_MlString_h = "%MultiLangRoot%\\x.h";
            cpp.SaveSettingsToStorage();
            var wpf = new WPFProjectOptions();
            wpf.ResetSettings();
            wpf.WpfGenerateUid = true;
            wpf.SaveSettingsToStorage();

            var cpp2 = new CppMfcOptions();
            cpp2.LoadSettingsFromStorage();
            var wpf2 = new WPFProjectOptions();
            wpf2.LoadSettingsFromStorage();

            Assert.False(cpp2.mLocalizedCopyOf_PNG);
            // BITMAP was not changed after the reset, so it keeps its default of true.
            Assert.True(cpp2.mLocalizedCopyOf_BITMAP);
            Assert.Equal("%MultiLangRoot%\\x.h", cpp2.Unmanaged_MlString_h);
            Assert.True(wpf2.WpfGenerateUid);
            cpp2.ResetSettings();
            wpf2.ResetSettings();
        }
    }
}
