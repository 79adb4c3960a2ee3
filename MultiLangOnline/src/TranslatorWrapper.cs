namespace MultiLangOnline
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Threading.Tasks;
    //------------------------------------------------------------------------

    /// <summary>
    /// What the three online translators share: the status, the language lists the service reports
    /// and the translation calls. A wrapper without a key in the options reports the option not selected, so the tool window
    /// checks it again once the options change.
    /// </summary>
    public abstract class TranslatorWrapper : ITranslatorService
    {
        protected List<string> SourceCodes = new List<string>();
        protected List<string> TargetCodes = new List<string>();
        private string ConnectedKey;                             // the key the service's client was made with

        public abstract string Name { get; }
        public abstract enumOnlineTranslator ID { get; }
        public enumTranslatorStatus Status { get; set; }
        public abstract int MaxTextsInRequest { get; }
        public abstract int MaxCharactersInRequest { get; }

        protected abstract string Key { get; }                  // key (or credentials file) from the options
        protected abstract void Connect(string key);            // creates the service's client
        protected abstract Task LoadLanguages();                // fills SourceCodes and TargetCodes
        protected abstract Task<IEnumerable<string>> Translate(List<string> texts, string from, string to);

        //---------
        public bool OpenConnection()
        {
            if (string.IsNullOrEmpty(Key))
            {
                Status = enumTranslatorStatus.tsOptionNotSelected;
                return false;
            }
            if (Key != ConnectedKey) Connect(ConnectedKey = Key);
            return true;
        }

        public async Task<bool> GetLanguages()
        {
            if (!OpenConnection()) return false;
            Status = enumTranslatorStatus.tsStatusCheckInProgress;
            try
            {
                await LoadLanguages();
            }
            catch (Exception)
            {
                Status = enumTranslatorStatus.tsServiceNotAvailable;
                throw;
            }
            Status = enumTranslatorStatus.tsServiceAvailable;
            return true;
        }

        public bool SupportedAsSource(CultureInfo SourceLanguage) { return Code(SourceCodes, SourceLanguage) != null; }
        public bool SupportedAsTarget(CultureInfo TargetLanguage) { return Code(TargetCodes, TargetLanguage) != null; }

        public async Task<bool> ProcessTranslations(List<string> InputList, List<string> OutputList, CultureInfo SourceLanguage, CultureInfo TargetLanguage)
        {
            if (!OpenConnection()) return false;
            OutputList.AddRange(await Translate(InputList, Code(SourceCodes, SourceLanguage) ?? SourceLanguage.Name,
                                                           Code(TargetCodes, TargetLanguage) ?? TargetLanguage.Name));
            return true;
        }

        public async Task<string> TranslateSingleText(string InputText, CultureInfo SourceLanguage, CultureInfo TargetLanguage)
        {
            var OutputList = new List<string>();
            return await ProcessTranslations(new List<string> { InputText }, OutputList, SourceLanguage, TargetLanguage) ? OutputList[0] : string.Empty;
        }

        /// <summary>
        /// The service's code for a culture: the one naming the culture itself ("en-US", "zh-Hans"),
        /// else the first one of its language ("en" or "EN-GB" for "en"); null if the service has none.
        /// </summary>
        private static string Code(List<string> Codes, CultureInfo Culture)
        {
            return Codes.FirstOrDefault(c => string.Equals(c, Culture.Name, StringComparison.OrdinalIgnoreCase)) ??
                   Codes.FirstOrDefault(c => string.Equals(c.Split('-')[0], Culture.TwoLetterISOLanguageName, StringComparison.OrdinalIgnoreCase));
        }
    }
}
