/*
 * Defines the three online translators, their status values, a static holder that creates one
 * wrapper per translator, and the interface every wrapper implements. InitializeService must run
 * before the wrapper properties are read, since they return null until then. Each wrapper reports
 * its own per-request limits on text count and combined characters.
 */
namespace MultiLangOnline
{
    using System.Collections.Generic;
    using System.Globalization;
    using System.Threading.Tasks;
    //------------------------------------------------------------------------

    public enum enumOnlineTranslator
    { otMicrosoft = 0, otGoogle = 1, otDeepL = 2}

    public enum enumTranslatorStatus
    { tsStatusCheckPending = 0, tsStatusCheckInProgress = 1, tsServiceNotAvailable = 2, tsServiceAvailable = 3, tsOptionNotSelected = 4 }

    //------------------------------------------------------------------------
    public class OnlineService
    {
        /// <summary>
        /// These fields are exposed only as ITranslatorService through the properties below.
        /// </summary>
        static private MicrosoftTranslatorWrapper _mtWrapper = null;
        static private GoogleTranslatorWrapper _gtWrapper = null;
        static private DeepLTranslatorWrapper _dlWrapper = null;

        static public ITranslatorService MTWrapper { get { return _mtWrapper; } }
        static public ITranslatorService GTWrapper { get { return _gtWrapper; } }
        static public ITranslatorService DLWrapper { get { return _dlWrapper; } }

        //-----------
        static public void InitializeService()
        {
            // Calling this again replaces all three wrappers, so references read earlier from the
            // properties keep pointing at the old instances.
            _mtWrapper = new MicrosoftTranslatorWrapper();
            _gtWrapper = new GoogleTranslatorWrapper();
            _dlWrapper = new DeepLTranslatorWrapper();
        }
        //---------------------------------------------------------------------
    }
    //------------------------------------------------------------------------

    public interface ITranslatorService
    {
        string Name { get; }
        enumOnlineTranslator ID { get; }
        /// <summary>
        /// Unlike the other properties, this one can be set by callers.
        /// </summary>
        enumTranslatorStatus Status { get; set; }
        int MaxTextsInRequest { get; }              // Maximum number of Items (of type String,,,) than can be submitted in one Request
        int MaxCharactersInRequest { get; }         // Maximum number of Characters combined that may be present in one Request.

        //---------
        bool OpenConnection();
        Task<bool> GetLanguages();
        bool SupportedAsSource(CultureInfo SourceLanguage);
        bool SupportedAsTarget(CultureInfo TargetLanguage);

        /// <summary>
        /// Returns only a bool, so translated texts must reach the caller through the
        /// caller-supplied OutputList.
        /// </summary>
        Task <bool> ProcessTranslations(List<string> InputList, List<string> OutputList, CultureInfo SourceLanguage, CultureInfo TargetLanguage);
        Task<string> TranslateSingleText(string InputText, CultureInfo SourceLanguage, CultureInfo TargetLanguage);
    }
}
