using System;
using System.Collections.Generic;

namespace MultiLangCommon
{
    /// <summary>
    /// Win32 RC String Resource, backed by IETF language tags
    /// </summary>
    public class RcStringResource
    {
        /// <summary>
        /// Define a resource
        /// </summary>
        /// <param name="id"></param>
        /// <param name="symbol"></param>
        public RcStringResource(int id, string symbol)
        {
            // Starts with no translations. Texts are added per language tag through
            // AddTranslation.
            this.ResourceID = id;
            this.ResourceSymbol = symbol;
            this.Translations = new Dictionary<string, string>();
        }

        /// <summary>
        /// Win32 resource ID
        /// </summary>
        public int ResourceID
        {
            get; private set;
        }

        /// <summary>
        /// Public Symbol, e.g. IDS_FOOBAR
        /// </summary>
        public string ResourceSymbol
        {
            get; private set;
        }

        /// <summary>
        /// Language Text Dictionary keyed by IETF
        /// </summary>
        public Dictionary<string, string> Translations
        {
            get; private set;
        }

        /// <summary>
        /// Set/overwrite a language text using IETF language tag
        /// </summary>
        /// <param name="ietfTag"></param>
        /// <param name="LanguageText"></param>
        public void AddTranslation(string ietfTag, string LanguageText)
        {
            if (Translations.ContainsKey(ietfTag))
            {
                Translations[ietfTag] = LanguageText;
            }
            else
            {
                Translations.Add(ietfTag, LanguageText);
            }
        }
    }
}
