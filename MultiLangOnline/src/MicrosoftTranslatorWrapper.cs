/*
 * Calls the Microsoft Translator v3 REST interface directly with HttpClient and Json.NET, filling
 * in the TranslatorWrapper hooks. Connect must run before LoadLanguages and Translate, since both
 * use the client it builds with the key and optional region headers. Translate posts one batch as
 * a JSON array and reads back one translation per text.
 */
namespace MultiLangOnline
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Net.Http;
    using System.Text;
    using System.Threading.Tasks;
    using MultiLangServices;
    using Newtonsoft.Json.Linq;
    //------------------------------------------------------------------------

    /// <summary>
    /// Microsoft Translator, called over HTTP in its v3 protocol with the Azure services key and region
    /// of the options.
    /// </summary>
    public class MicrosoftTranslatorWrapper : TranslatorWrapper
    {
        /// <summary>Address of the service.</summary>
        static public string Address { get; set; } = "https://api.cognitive.microsofttranslator.com";

        private HttpClient _client;

        public override string Name { get { return "Microsoft Translator"; } }
        public override enumOnlineTranslator ID { get { return enumOnlineTranslator.otMicrosoft; } }
        public override int MaxTextsInRequest { get { return 1000; } }
        public override int MaxCharactersInRequest { get { return 50000; } }
        protected override string Key { get { return SettingsService.GeneralSettings?.AzureServicesKey; } }

        protected override void Connect(string key)
        {
            _client = new HttpClient { BaseAddress = new Uri(Address.TrimEnd('/') + "/") };
            _client.DefaultRequestHeaders.Add("Ocp-Apim-Subscription-Key", key);
            if (!string.IsNullOrEmpty(SettingsService.GeneralSettings.AzureServicesRegion))
                _client.DefaultRequestHeaders.Add("Ocp-Apim-Subscription-Region", SettingsService.GeneralSettings.AzureServicesRegion);
        }

        protected override async Task LoadLanguages()
        {
            var Languages = JObject.Parse(await _client.GetStringAsync("languages?api-version=3.0&scope=translation"));
            // The property names of the translation object are the language codes, and one list
            // serves both directions.
            SourceCodes = TargetCodes = ((JObject)Languages["translation"]).Properties().Select(p => p.Name).ToList();
        }

        protected override async Task<IEnumerable<string>> Translate(List<string> texts, string from, string to)
        {
            // Each text becomes an object with a Text property, for example [{"Text":"abc"}].
            var Body = new JArray(texts.Select(t => new JObject { ["Text"] = t })).ToString();
            var Response = await _client.PostAsync($"translate?api-version=3.0&from={from}&to={to}", new StringContent(Body, Encoding.UTF8, "application/json"));
            // A non-success status throws here before the body is parsed.
            Response.EnsureSuccessStatusCode();
            // Each response element holds a translations array; only one target is sent, so the
            // first entry's text is taken.
            return JArray.Parse(await Response.Content.ReadAsStringAsync()).Select(r => (string)r["translations"][0]["text"]);
        }
    }
}
