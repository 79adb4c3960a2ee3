/*
 * Connects to Google Translate v2 through Google's TranslationClient and fills in the
 * TranslatorWrapper hooks: Key picks a setting, Connect builds the client from it, LoadLanguages
 * fills the codes and Translate sends one batch. Key and Connect both use the HasCredentialsFile
 * test, so the key handed to Connect is read as a file path or as an API key to match.
 */
namespace MultiLangOnline
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading.Tasks;
    using Google.Cloud.Translation.V2;
    using MultiLangServices;
    //------------------------------------------------------------------------

    /// <summary>
    /// Google Translate (v2) through Google's client, with the credentials file of the options, else their API key.
    /// </summary>
    public class GoogleTranslatorWrapper : TranslatorWrapper
    {
        /// <summary>Address of the service; null for the client's own.</summary>
        static public string Address { get; set; }

        private TranslationClient _client;

        public override string Name { get { return "Google Translator"; } }
        public override enumOnlineTranslator ID { get { return enumOnlineTranslator.otGoogle; } }
        public override int MaxTextsInRequest { get { return 128; } }
        public override int MaxCharactersInRequest { get { return 30000; } }
        private static bool HasCredentialsFile { get { return !string.IsNullOrEmpty(SettingsService.GeneralSettings?.GoogleCredentialsFile); } }
        /// <summary>
        /// GeneralSettings is read without ?. only on the branch where HasCredentialsFile is true,
        /// and that test already shows it is not null.
        /// </summary>
        protected override string Key { get { return HasCredentialsFile ? SettingsService.GeneralSettings.GoogleCredentialsFile : SettingsService.GeneralSettings?.GoogleApiKey; } }

        protected override void Connect(string key)
        {
            _client = (HasCredentialsFile ? new TranslationClientBuilder { CredentialsPath = key, BaseUri = Address }
                                          : new TranslationClientBuilder { ApiKey = key, BaseUri = Address }).Build();
        }

        protected override async Task LoadLanguages()
        {
            // Google gives one list for both directions, so source and target codes share it.
            SourceCodes = TargetCodes = (await _client.ListLanguagesAsync()).Select(l => l.Code).ToList();
        }

        protected override async Task<IEnumerable<string>> Translate(List<string> texts, string from, string to)
        {
            // The client takes the target language before the source, hence to then from.
            return (await _client.TranslateTextAsync(texts, to, from)).Select(r => r.TranslatedText);
        }
    }
}
