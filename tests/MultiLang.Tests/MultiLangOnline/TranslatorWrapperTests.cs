using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using MultiLangOnline;
using MultiLangServices;
using TranslatorStandIn;
using Xunit;

namespace MultiLang.Tests.MultiLangOnline
{
    [Collection("MultiLangServices")]   // sets SettingsService.GeneralSettings
    public class TranslatorWrapperTests
    {
        private static ITranslatorService Wrapper(string name)
        {
            OnlineService.InitializeService();
            return name == "Microsoft" ? OnlineService.MTWrapper : name.StartsWith("Google") ? OnlineService.GTWrapper : OnlineService.DLWrapper;
        }

        [Theory]
        [InlineData("Microsoft")]
        [InlineData("Google")]
        [InlineData("GoogleApiKey")]
        [InlineData("DeepL")]
        public async System.Threading.Tasks.Task TranslatesThroughTheService(string name)
        {
            using (var server = new TranslatorServer())
            {
                MicrosoftTranslatorWrapper.Address = DeepLTranslatorWrapper.Address = server.Address;
                GoogleTranslatorWrapper.Address = server.Address + "/language/translate/";
                SettingsService.GeneralSettings = new GeneralOptions
                {
                    AzureServicesKey = "key", DeepLAuthenticationKey = "key", GoogleApiKey = "key", GoogleCredentialsFile = name == "Google" ? GoogleCredentials() : ""
                };
                var ts = Wrapper(name);
                Assert.True(await ts.GetLanguages());
                Assert.Equal(enumTranslatorStatus.tsServiceAvailable, ts.Status);
                Assert.True(ts.SupportedAsSource(new CultureInfo("en-US")) && ts.SupportedAsTarget(new CultureInfo("de")));
                Assert.False(ts.SupportedAsTarget(new CultureInfo("ja")));

                var output = new List<string>();
                Assert.True(await ts.ProcessTranslations(new List<string> { "Hello world!", "Open the file" }, output, new CultureInfo("en"), new CultureInfo("de-DE")));
                Assert.Equal(new[] { "Hallo welt!", "Öffnen the datei" }, output);
                Assert.Equal("Enregistrer", await ts.TranslateSingleText("Save", new CultureInfo("en"), new CultureInfo("fr")));
            }
        }

        // A key corrected in the options is used from the next call on.
        [Theory]
        [InlineData("Microsoft")]
        [InlineData("GoogleApiKey")]
        [InlineData("DeepL")]
        public async System.Threading.Tasks.Task ACorrectedKeyIsUsed(string name)
        {
            using (var server = new TranslatorServer { Key = "key" })
            {
                MicrosoftTranslatorWrapper.Address = DeepLTranslatorWrapper.Address = server.Address;
                GoogleTranslatorWrapper.Address = server.Address + "/language/translate/";
                var options = SettingsService.GeneralSettings = new GeneralOptions { AzureServicesKey = "wrong", DeepLAuthenticationKey = "wrong", GoogleApiKey = "wrong" };
                var ts = Wrapper(name);
                await Assert.ThrowsAnyAsync<System.Exception>(ts.GetLanguages);
                Assert.Equal(enumTranslatorStatus.tsServiceNotAvailable, ts.Status);

                options.AzureServicesKey = options.DeepLAuthenticationKey = options.GoogleApiKey = "key";
                Assert.True(await ts.GetLanguages());
                Assert.Equal(enumTranslatorStatus.tsServiceAvailable, ts.Status);
            }
        }

        [Theory]
        [InlineData("Microsoft")]
        [InlineData("Google")]
        [InlineData("DeepL")]
        public async System.Threading.Tasks.Task WithoutKeyTheServiceIsNotAvailable(string name)
        {
            SettingsService.GeneralSettings = new GeneralOptions();
            var ts = Wrapper(name);
            Assert.False(await ts.GetLanguages());
            Assert.Equal(enumTranslatorStatus.tsOptionNotSelected, ts.Status);
            Assert.Equal(string.Empty, await ts.TranslateSingleText("Save", new CultureInfo("en"), new CultureInfo("fr")));
        }

        /// <summary>A service account file with a new key.</summary>
        private static string GoogleCredentials()
        {
            var p = new RSACryptoServiceProvider(2048).ExportParameters(true);
            byte[] Der(byte tag, params byte[][] parts)
            {
                var c = parts.SelectMany(x => x).ToArray();
                return new[] { tag, (byte)0x82, (byte)(c.Length >> 8), (byte)c.Length }.Concat(c).ToArray();
            }
            byte[] Int(byte[] v) => Der(2, new byte[] { 0 }, v);
            var rsa = Der(0x30, Int(new byte[0]), Int(p.Modulus), Int(p.Exponent), Int(p.D), Int(p.P), Int(p.Q), Int(p.DP), Int(p.DQ), Int(p.InverseQ));
            var pkcs8 = Der(0x30, Int(new byte[0]), Der(0x30, new byte[] { 6, 9, 42, 134, 72, 134, 247, 13, 1, 1, 1, 5, 0 }), Der(4, rsa));
            var file = Path.GetTempFileName();
            File.WriteAllText(file, new Newtonsoft.Json.Linq.JObject
            {
                ["type"] = "service_account", ["client_email"] = "test@example.invalid", ["private_key_id"] = "1",
                ["private_key"] = "-----BEGIN PRIVATE KEY-----\n" + System.Convert.ToBase64String(pkcs8) + "\n-----END PRIVATE KEY-----\n",
            }.ToString());
            return file;
        }
    }
}
