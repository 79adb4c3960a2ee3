namespace MultiLangOnline
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading.Tasks;
    using DeepL;
    using MultiLangServices;
    //------------------------------------------------------------------------

    /// <summary>
    /// DeepL through its client, with the authentication key of the options.
    /// </summary>
    public class DeepLTranslatorWrapper : TranslatorWrapper
    {
        /// <summary>Address of the service; null for the client's own (chosen by the kind of key).</summary>
        static public string Address { get; set; }

        private Translator _client;

        public override string Name { get { return "DeepL Translator"; } }
        public override enumOnlineTranslator ID { get { return enumOnlineTranslator.otDeepL; } }
        public override int MaxTextsInRequest { get { return 50; } }
        public override int MaxCharactersInRequest { get { return 128 * 1024; } }  // the request size limit
        protected override string Key { get { return SettingsService.GeneralSettings?.DeepLAuthenticationKey; } }

        protected override void Connect(string key)
        {
            _client = new Translator(key, new TranslatorOptions { ServerUrl = Address });
        }

        protected override async Task LoadLanguages()
        {
            SourceCodes = (await _client.GetSourceLanguagesAsync()).Select(l => l.Code).ToList();
            TargetCodes = (await _client.GetTargetLanguagesAsync()).Select(l => l.Code).ToList();
        }

        protected override async Task<IEnumerable<string>> Translate(List<string> texts, string from, string to)
        {
            return (await _client.TranslateTextAsync(texts, from, to)).Select(r => r.Text);
        }
    }
}
