' Converts between Windows-style symbolic language and sub-language names (LANG_xxx, SUBLANG_xxx)
' and the numeric locale identifier (LCID) built from them, using a fixed table of name/code
' pairs. The forward direction resolves each name through the table, through six generic SUBLANG
' names or as a decimal or "0x" hex number, then packs the two codes as SubLangCode * 1024 +
' LangCode. The reverse direction splits an LCID into the same two codes and looks them up again,
' falling back to generic names or hex text so that the result can be fed back into the forward
' direction. A third routine wraps the forward conversion and also yields a CultureInfo. All
' lookups scan the shared table in order and stop at the first match, so where codes repeat, table
' order decides the result.
Imports System.Globalization

''' <summary>
''' Module members are shared. The lookup table is a module-level field, so it is built once and
''' reused by every call, and nothing here modifies it after that.
''' </summary>
Module modWinLang
    ''' <summary>
    ''' One sub-language entry pairs a symbolic SUBLANG_ name with the numeric code that goes into
    ''' the upper part of an LCID.
    ''' </summary>
    Private Structure SubLangCode
        Public SubLang As String
        ''' <summary>
        ''' Numeric sub-language code, multiplied by 1024 when an LCID is built and compared against
        ''' Lcid \ 1024 when one is split.
        ''' </summary>
        Public lgt As Integer
        Public Sub New(Symbol As String, Code As Integer)
            SubLang = Symbol
            lgt = Code
        End Sub
    End Structure
    ''' <summary>
    ''' One language entry: the LANG_ name, its numeric code for the low 10 bits of an LCID, and the
    ''' sub-languages valid for it.
    ''' </summary>
    Private Structure LanguageCode
        Public Lang As String
        Public LangCode As Integer
        ''' <summary>
        ''' May be Nothing, as for LANG_NEUTRAL, LANG_INVARIANT, LANG_FARSI and LANG_MANIPURI, so
        ''' every loop over it checks for Nothing first. Those languages then rely on the generic
        ''' SUBLANG names or numeric text.
        ''' </summary>
        Public SubLangs() As SubLangCode
        Public Sub New(Symbol As String, Code As Integer, Subs() As SubLangCode)
            Lang = Symbol
            LangCode = Code
            SubLangs = Subs
        End Sub
    End Structure
    ''' <summary>
    ''' Entries are scanned front to back and every search stops at the first hit, so order matters
    ''' where codes repeat. Language code 26 appears for Bosnian, Croatian and Serbian, 41 for Farsi
    ''' and Persian, and 46 for Lower and Upper Sorbian, and the reverse lookup always lands on the
    ''' earlier one. Within a language, Kashmiri and Sindhi each list two names with code 2. All
    ''' language codes here are below 1024, so they fit the 10-bit language field.
    ''' </summary>
    Private LanguageCodeTable() As LanguageCode = New LanguageCode() _
        {
        New LanguageCode("LANG_NEUTRAL", 0, Nothing),
        New LanguageCode("LANG_INVARIANT", 127, Nothing),
        New LanguageCode("LANG_AFRIKAANS", 54,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_AFRIKAANS_SOUTH_AFRICA", 1)}),
        New LanguageCode("LANG_ALBANIAN", 28,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ALBANIAN_ALBANIA", 1)}),
        New LanguageCode("LANG_ALSATIAN", 132,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ALSATIAN_FRANCE", 1)}),
        New LanguageCode("LANG_AMHARIC", 94,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_AMHARIC_ETHIOPIA", 1)}),
        New LanguageCode("LANG_ARABIC", 1,
            New SubLangCode() _
                {New SubLangCode("SUBLANG_ARABIC_SAUDI_ARABIA", 1),
                 New SubLangCode("SUBLANG_ARABIC_IRAQ", 2),
                 New SubLangCode("SUBLANG_ARABIC_EGYPT", 3),
                 New SubLangCode("SUBLANG_ARABIC_LIBYA", 4),
                 New SubLangCode("SUBLANG_ARABIC_ALGERIA", 5),
                 New SubLangCode("SUBLANG_ARABIC_MOROCCO", 6),
                 New SubLangCode("SUBLANG_ARABIC_TUNISIA", 7),
                 New SubLangCode("SUBLANG_ARABIC_OMAN", 8),
                 New SubLangCode("SUBLANG_ARABIC_YEMEN", 9),
                 New SubLangCode("SUBLANG_ARABIC_SYRIA", 10),
                 New SubLangCode("SUBLANG_ARABIC_JORDAN", 11),
                 New SubLangCode("SUBLANG_ARABIC_LEBANON", 12),
                 New SubLangCode("SUBLANG_ARABIC_KUWAIT", 13),
                 New SubLangCode("SUBLANG_ARABIC_UAE", 14),
                 New SubLangCode("SUBLANG_ARABIC_BAHRAIN", 15),
                 New SubLangCode("SUBLANG_ARABIC_QATAR", 16)}),
        New LanguageCode("LANG_ARMENIAN", 43,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ARMENIAN_ARMENIA", 1)}),
        New LanguageCode("LANG_ASSAMESE", 77,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ASSAMESE_INDIA", 1)}),
        New LanguageCode("LANG_AZERI", 44,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_AZERI_LATIN", 1),
                New SubLangCode("SUBLANG_AZERI_CYRILLIC", 2)}),
        New LanguageCode("LANG_BASHKIR", 109,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BASHKIR_RUSSIA", 1)}),
        New LanguageCode("LANG_BASQUE", 45,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BASQUE_BASQUE", 1)}),
        New LanguageCode("LANG_BELARUSIAN", 35,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BELARUSIAN_BELARUS", 1)}),
        New LanguageCode("LANG_BENGALI", 69,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BENGALI_INDIA", 1),
                New SubLangCode("SUBLANG_BENGALI_BANGLADESH", 2)}),
        New LanguageCode("LANG_BOSNIAN", 26,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BOSNIAN_BOSNIA_HERZEGOVINA_LATIN", 5),
                New SubLangCode("SUBLANG_BOSNIAN_BOSNIA_HERZEGOVINA_CYRILLIC", 8)}),
        New LanguageCode("LANG_BRETON", 126,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BRETON_FRANCE", 1)}),
        New LanguageCode("LANG_BULGARIAN", 2,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_BULGARIAN_BULGARIA", 1)}),
        New LanguageCode("LANG_CATALAN", 3,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_CATALAN_CATALAN", 1)}),
        New LanguageCode("LANG_CHINESE", 4,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_CHINESE_TRADITIONAL", 1),
                New SubLangCode("SUBLANG_CHINESE_SIMPLIFIED", 2),
                New SubLangCode("SUBLANG_CHINESE_HONGKONG", 3),
                New SubLangCode("SUBLANG_CHINESE_SINGAPORE", 4),
                New SubLangCode("SUBLANG_CHINESE_MACAU", 5)}),
        New LanguageCode("LANG_CORSICAN", 131,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_CORSICAN_FRANCE", 1)}),
        New LanguageCode("LANG_CROATIAN", 26,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_CROATIAN_CROATIA", 1),
                New SubLangCode("SUBLANG_CROATIAN_BOSNIA_HERZEGOVINA_LATIN", 4)}),
        New LanguageCode("LANG_CZECH", 5,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_CZECH_CZECH_REPUBLIC", 1)}),
        New LanguageCode("LANG_DANISH", 6,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_DANISH_DENMARK", 1)}),
        New LanguageCode("LANG_DARI", 140,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_DARI_AFGHANISTAN", 1)}),
        New LanguageCode("LANG_DIVEHI", 101,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_DIVEHI_MALDIVES", 1)}),
        New LanguageCode("LANG_DUTCH", 19,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_DUTCH", 1),
                New SubLangCode("SUBLANG_DUTCH_BELGIAN", 2)}),
        New LanguageCode("LANG_ENGLISH", 9,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ENGLISH_US", 1),
                New SubLangCode("SUBLANG_ENGLISH_UK", 2),
                New SubLangCode("SUBLANG_ENGLISH_AUS", 3),
                New SubLangCode("SUBLANG_ENGLISH_CAN", 4),
                New SubLangCode("SUBLANG_ENGLISH_NZ", 5),
                New SubLangCode("SUBLANG_ENGLISH_EIRE", 6),
                New SubLangCode("SUBLANG_ENGLISH_SOUTH_AFRICA", 7),
                New SubLangCode("SUBLANG_ENGLISH_JAMAICA", 8),
                New SubLangCode("SUBLANG_ENGLISH_CARIBBEAN", 9),
                New SubLangCode("SUBLANG_ENGLISH_BELIZE", 10),
                New SubLangCode("SUBLANG_ENGLISH_TRINIDAD", 11),
                New SubLangCode("SUBLANG_ENGLISH_ZIMBABWE", 12),
                New SubLangCode("SUBLANG_ENGLISH_PHILIPPINES", 13),
                New SubLangCode("SUBLANG_ENGLISH_INDIA", 16),
                New SubLangCode("SUBLANG_ENGLISH_MALAYSIA", 17),
                New SubLangCode("SUBLANG_ENGLISH_SINGAPORE", 18)}),
        New LanguageCode("LANG_ESTONIAN", 37,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ESTONIAN_ESTONIA", 1)}),
        New LanguageCode("LANG_FAEROESE", 56,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_FAEROESE_FAROE_ISLANDS", 1)}),
        New LanguageCode("LANG_FARSI", 41,
            Nothing),
        New LanguageCode("LANG_FILIPINO", 100,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_FILIPINO_PHILIPPINES", 1)}),
        New LanguageCode("LANG_FINNISH", 11,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_FINNISH_FINLAND", 1)}),
        New LanguageCode("LANG_FRENCH", 12,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_FRENCH", 1),
                New SubLangCode("SUBLANG_FRENCH_BELGIAN", 2),
                New SubLangCode("SUBLANG_FRENCH_CANADIAN", 3),
                New SubLangCode("SUBLANG_FRENCH_SWISS", 4),
                New SubLangCode("SUBLANG_FRENCH_LUXEMBOURG", 5),
                New SubLangCode("SUBLANG_FRENCH_MONACO", 6)}),
        New LanguageCode("LANG_FRISIAN", 98,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_FRISIAN_NETHERLANDS", 1)}),
        New LanguageCode("LANG_GALICIAN", 86,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GALICIAN_GALICIAN", 1)}),
        New LanguageCode("LANG_GEORGIAN", 55,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GEORGIAN_GEORGIA", 1)}),
        New LanguageCode("LANG_GERMAN", 7,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GERMAN", 1),
                New SubLangCode("SUBLANG_GERMAN_SWISS", 2),
                New SubLangCode("SUBLANG_GERMAN_AUSTRIAN", 3),
                New SubLangCode("SUBLANG_GERMAN_LUXEMBOURG", 4),
                New SubLangCode("SUBLANG_GERMAN_LIECHTENSTEIN", 5)}),
        New LanguageCode("LANG_GREEK", 8,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GREEK_GREECE", 1)}),
        New LanguageCode("LANG_GREENLANDIC", 111,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GREENLANDIC_GREENLAND", 1)}),
        New LanguageCode("LANG_GUJARATI", 71,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_GUJARATI_INDIA", 1)}),
        New LanguageCode("LANG_HAUSA", 104,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_HAUSA_NIGERIA_LATIN", 1)}),
        New LanguageCode("LANG_HEBREW", 13,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_HEBREW_ISRAEL", 1)}),
        New LanguageCode("LANG_HINDI", 57,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_HINDI_INDIA", 1)}),
        New LanguageCode("LANG_HUNGARIAN", 14,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_HUNGARIAN_HUNGARY", 1)}),
        New LanguageCode("LANG_ICELANDIC", 15,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ICELANDIC_ICELAND", 1)}),
        New LanguageCode("LANG_IGBO", 112,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_IGBO_NIGERIA", 1)}),
        New LanguageCode("LANG_INDONESIAN", 33,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_INDONESIAN_INDONESIA", 1)}),
        New LanguageCode("LANG_INUKTITUT", 93,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_INUKTITUT_CANADA", 1),
                New SubLangCode("SUBLANG_INUKTITUT_CANADA_LATIN", 2)}),
        New LanguageCode("LANG_IRISH", 60,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_IRISH_IRELAND", 2)}),
        New LanguageCode("LANG_ITALIAN", 16,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ITALIAN", 1),
                New SubLangCode("SUBLANG_ITALIAN_SWISS", 2)}),
        New LanguageCode("LANG_JAPANESE", 17,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_JAPANESE_JAPAN", 1)}),
        New LanguageCode("LANG_KANNADA", 75,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KANNADA_INDIA", 1)}),
        New LanguageCode("LANG_KASHMIRI", 96,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KASHMIRI_SASIA", 2),
                New SubLangCode("SUBLANG_KASHMIRI_INDIA", 2)}),
        New LanguageCode("LANG_KAZAK", 63,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KAZAK_KAZAKHSTAN", 1)}),
        New LanguageCode("LANG_KHMER", 83,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KHMER_CAMBODIA", 1)}),
        New LanguageCode("LANG_KICHE", 134,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KICHE_GUATEMALA", 1)}),
        New LanguageCode("LANG_KINYARWANDA", 135,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KINYARWANDA_RWANDA", 1)}),
        New LanguageCode("LANG_KONKANI", 87,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KONKANI_INDIA", 1)}),
        New LanguageCode("LANG_KOREAN", 18,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KOREAN", 1)}),
        New LanguageCode("LANG_KYRGYZ", 64,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_KYRGYZ_KYRGYZSTAN", 1)}),
        New LanguageCode("LANG_LAO", 84,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_LAO_LAO", 1)}),
        New LanguageCode("LANG_LATVIAN", 38,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_LATVIAN_LATVIA", 1)}),
        New LanguageCode("LANG_LITHUANIAN", 39,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_LITHUANIAN", 1)}),
        New LanguageCode("LANG_LOWER_SORBIAN", 46,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_LOWER_SORBIAN_GERMANY", 2)}),
        New LanguageCode("LANG_LUXEMBOURGISH", 110,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_LUXEMBOURGISH_LUXEMBOURG", 1)}),
        New LanguageCode("LANG_MACEDONIAN", 47,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MACEDONIAN_MACEDONIA", 1)}),
        New LanguageCode("LANG_MALAY", 62,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MALAY_MALAYSIA", 1),
                New SubLangCode("SUBLANG_MALAY_BRUNEI_DARUSSALAM", 2)}),
        New LanguageCode("LANG_MALAYALAM", 76,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MALAYALAM_INDIA", 1)}),
        New LanguageCode("LANG_MALTESE", 58,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MALTESE_MALTA", 1)}),
        New LanguageCode("LANG_MANIPURI", 88,
            Nothing),
        New LanguageCode("LANG_MAORI", 129,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MAORI_NEW_ZEALAND", 1)}),
        New LanguageCode("LANG_MAPUDUNGUN", 122,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MAPUDUNGUN_CHILE", 1)}),
        New LanguageCode("LANG_MARATHI", 78,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MARATHI_INDIA", 1)}),
        New LanguageCode("LANG_MOHAWK", 124,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MOHAWK_MOHAWK", 1)}),
        New LanguageCode("LANG_MONGOLIAN", 80,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_MONGOLIAN_CYRILLIC_MONGOLIA", 1),
                New SubLangCode("SUBLANG_MONGOLIAN_PRC", 2)}),
        New LanguageCode("LANG_NEPALI", 97,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_NEPALI_NEPAL", 1),
                New SubLangCode("SUBLANG_NEPALI_INDIA", 2)}),
        New LanguageCode("LANG_NORWEGIAN", 20,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_NORWEGIAN_BOKMAL", 1),
                New SubLangCode("SUBLANG_NORWEGIAN_NYNORSK", 2)}),
        New LanguageCode("LANG_OCCITAN", 130,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_OCCITAN_FRANCE", 1)}),
        New LanguageCode("LANG_ORIYA", 72,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ORIYA_INDIA", 1)}),
        New LanguageCode("LANG_PASHTO", 99,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_PASHTO_AFGHANISTAN", 1)}),
        New LanguageCode("LANG_PERSIAN", 41,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_PERSIAN_IRAN", 1)}),
        New LanguageCode("LANG_POLISH", 21,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_POLISH_POLAND", 1)}),
        New LanguageCode("LANG_PORTUGUESE", 22,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_PORTUGUESE_BRAZILIAN", 1),
                New SubLangCode("SUBLANG_PORTUGUESE", 2)}),
        New LanguageCode("LANG_PUNJABI", 70,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_PUNJABI_INDIA", 1)}),
        New LanguageCode("LANG_QUECHUA", 107,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_QUECHUA_BOLIVIA", 1),
                New SubLangCode("SUBLANG_QUECHUA_ECUADOR", 2),
                New SubLangCode("SUBLANG_QUECHUA_PERU", 3)}),
        New LanguageCode("LANG_ROMANIAN", 24,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ROMANIAN_ROMANIA", 1)}),
        New LanguageCode("LANG_ROMANSH", 23,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ROMANSH_SWITZERLAND", 1)}),
        New LanguageCode("LANG_RUSSIAN", 25,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_RUSSIAN_RUSSIA", 1)}),
        New LanguageCode("LANG_SAMI", 59,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SAMI_NORTHERN_NORWAY", 1),
                New SubLangCode("SUBLANG_SAMI_NORTHERN_SWEDEN", 2),
                New SubLangCode("SUBLANG_SAMI_NORTHERN_FINLAND", 3),
                New SubLangCode("SUBLANG_SAMI_LULE_NORWAY", 4),
                New SubLangCode("SUBLANG_SAMI_LULE_SWEDEN", 5),
                New SubLangCode("SUBLANG_SAMI_SOUTHERN_NORWAY", 6),
                New SubLangCode("SUBLANG_SAMI_SOUTHERN_SWEDEN", 7),
                New SubLangCode("SUBLANG_SAMI_SKOLT_FINLAND", 8),
                New SubLangCode("SUBLANG_SAMI_INARI_FINLAND", 9)}),
        New LanguageCode("LANG_SANSKRIT", 79,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SANSKRIT_INDIA", 1)}),
        New LanguageCode("LANG_SCOTTISH_GAELIC", 145,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SCOTTISH_GAELIC", 1)}),
        New LanguageCode("LANG_SERBIAN", 26,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SERBIAN_CROATIA", 1),
                New SubLangCode("SUBLANG_SERBIAN_LATIN", 2),
                New SubLangCode("SUBLANG_SERBIAN_CYRILLIC", 3),
                New SubLangCode("SUBLANG_SERBIAN_BOSNIA_HERZEGOVINA_LATIN", 6),
                New SubLangCode("SUBLANG_SERBIAN_BOSNIA_HERZEGOVINA_CYRILLIC", 7),
                New SubLangCode("SUBLANG_SERBIAN_SERBIA_LATIN", 9),
                New SubLangCode("SUBLANG_SERBIAN_SERBIA_CYRILLIC", 10),
                New SubLangCode("SUBLANG_SERBIAN_MONTENEGRO_LATIN", 11),
                New SubLangCode("SUBLANG_SERBIAN_MONTENEGRO_CYRILLIC", 12)}),
        New LanguageCode("LANG_SINDHI", 89,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SINDHI_INDIA", 1),
                New SubLangCode("SUBLANG_SINDHI_PAKISTAN", 2),
                New SubLangCode("SUBLANG_SINDHI_AFGHANISTAN", 2)}),
        New LanguageCode("LANG_SINHALESE", 91,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SINHALESE_SRI_LANKA", 1)}),
        New LanguageCode("LANG_SLOVAK", 27,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SLOVAK_SLOVAKIA", 1)}),
        New LanguageCode("LANG_SLOVENIAN", 36,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SLOVENIAN_SLOVENIA", 1)}),
        New LanguageCode("LANG_SOTHO", 108,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SOTHO_NORTHERN_SOUTH_AFRICA", 1)}),
        New LanguageCode("LANG_SPANISH", 10,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SPANISH", 1),
                New SubLangCode("SUBLANG_SPANISH_MEXICAN", 2),
                New SubLangCode("SUBLANG_SPANISH_MODERN", 3),
                New SubLangCode("SUBLANG_SPANISH_GUATEMALA", 4),
                New SubLangCode("SUBLANG_SPANISH_COSTA_RICA", 5),
                New SubLangCode("SUBLANG_SPANISH_PANAMA", 6),
                New SubLangCode("SUBLANG_SPANISH_DOMINICAN_REPUBLIC", 7),
                New SubLangCode("SUBLANG_SPANISH_VENEZUELA", 8),
                New SubLangCode("SUBLANG_SPANISH_COLOMBIA", 9),
                New SubLangCode("SUBLANG_SPANISH_PERU", 10),
                New SubLangCode("SUBLANG_SPANISH_ARGENTINA", 11),
                New SubLangCode("SUBLANG_SPANISH_ECUADOR", 12),
                New SubLangCode("SUBLANG_SPANISH_CHILE", 13),
                New SubLangCode("SUBLANG_SPANISH_URUGUAY", 14),
                New SubLangCode("SUBLANG_SPANISH_PARAGUAY", 15),
                New SubLangCode("SUBLANG_SPANISH_BOLIVIA", 16),
                New SubLangCode("SUBLANG_SPANISH_EL_SALVADOR", 17),
                New SubLangCode("SUBLANG_SPANISH_HONDURAS", 18),
                New SubLangCode("SUBLANG_SPANISH_NICARAGUA", 19),
                New SubLangCode("SUBLANG_SPANISH_PUERTO_RICO", 20),
                New SubLangCode("SUBLANG_SPANISH_US", 21)}),
        New LanguageCode("LANG_SWAHILI", 65,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SWAHILI_KENYA", 1)}),
        New LanguageCode("LANG_SWEDISH", 29,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SWEDISH", 1),
                New SubLangCode("SUBLANG_SWEDISH_FINLAND", 2)}),
        New LanguageCode("LANG_SYRIAC", 90,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_SYRIAC_SYRIA", 1)}),
        New LanguageCode("LANG_TAJIK", 40,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TAJIK_TAJIKISTAN", 1)}),
        New LanguageCode("LANG_TAMAZIGHT", 95,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TAMAZIGHT_ALGERIA_LATIN", 2)}),
        New LanguageCode("LANG_TAMIL", 73,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TAMIL_INDIA", 1)}),
        New LanguageCode("LANG_TATAR", 68,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TATAR_RUSSIA", 1)}),
        New LanguageCode("LANG_TELUGU", 74,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TELUGU_INDIA", 1)}),
        New LanguageCode("LANG_THAI", 30,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_THAI_THAILAND", 1)}),
        New LanguageCode("LANG_TIBETAN", 81,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TIBETAN_PRC", 1)}),
        New LanguageCode("LANG_TIGRIGNA", 115,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TIGRIGNA_ERITREA", 2)}),
        New LanguageCode("LANG_TSWANA", 50,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TSWANA_SOUTH_AFRICA", 1)}),
        New LanguageCode("LANG_TURKISH", 31,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TURKISH_TURKEY", 1)}),
        New LanguageCode("LANG_TURKMEN", 66,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_TURKMEN_TURKMENISTAN", 1)}),
        New LanguageCode("LANG_UIGHUR", 128,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_UIGHUR_PRC", 1)}),
        New LanguageCode("LANG_UKRAINIAN", 34,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_UKRAINIAN_UKRAINE", 1)}),
        New LanguageCode("LANG_UPPER_SORBIAN", 46,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_UPPER_SORBIAN_GERMANY", 1)}),
        New LanguageCode("LANG_URDU", 32,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_URDU_PAKISTAN", 1),
                New SubLangCode("SUBLANG_URDU_INDIA", 2)}),
        New LanguageCode("LANG_UZBEK", 67,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_UZBEK_LATIN", 1),
                New SubLangCode("SUBLANG_UZBEK_CYRILLIC", 2)}),
        New LanguageCode("LANG_VIETNAMESE", 42,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_VIETNAMESE_VIETNAM", 1)}),
        New LanguageCode("LANG_WELSH", 82,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_WELSH_UNITED_KINGDOM", 1)}),
        New LanguageCode("LANG_WOLOF", 136,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_WOLOF_SENEGAL", 1)}),
        New LanguageCode("LANG_XHOSA", 52,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_XHOSA_SOUTH_AFRICA", 1)}),
        New LanguageCode("LANG_YAKUT", 133,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_YAKUT_RUSSIA", 1)}),
        New LanguageCode("LANG_YI", 120,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_YI_PRC", 1)}),
        New LanguageCode("LANG_YORUBA", 106,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_YORUBA_NIGERIA", 1)}),
        New LanguageCode("LANG_ZULU", 53,
            New SubLangCode() _
                {
                New SubLangCode("SUBLANG_ZULU_SOUTH_AFRICA", 1)})
    }
    ''' <summary>
    ''' Builds an LCID from a language and a sub-language, each given as a table name or as decimal
    ''' or "0x"-prefixed hex text. The sub-language is resolved from the generic names first, then
    ''' within the named language, then across every language, and finally as a number. For example,
    ''' LANG_ENGLISH with SUBLANG_ENGLISH_UK gives 2 * 1024 + 9 = 2057. If the language part
    ''' resolves to 0, the result is 0 whatever the sub-language is.
    ''' </summary>
    Public Function LcidForLangSubLang(Lang As String, SubLang As String) As Integer
        ' -1 marks "not resolved yet". Each later stage runs only while its code is still -1, so
        ' an earlier match always takes priority over later fallbacks.
        Dim LangCode As Integer = -1
        Dim SubLangCode As Integer = -1

        ' These six names are language-independent and take codes 0 to 5. A match here sets
        ' SubLangCode, so the per-language and global table searches below are skipped. For
        ' example, LANG_GERMAN with SUBLANG_DEFAULT gives 1 * 1024 + 7 = 1031.
        Select Case SubLang
            Case "SUBLANG_NEUTRAL"
                SubLangCode = 0
            Case "SUBLANG_DEFAULT"
                SubLangCode = 1
            Case "SUBLANG_SYS_DEFAULT"
                SubLangCode = 2
            Case "SUBLANG_CUSTOM_DEFAULT"
                SubLangCode = 3
            Case "SUBLANG_CUSTOM_UNSPECIFIED"
                SubLangCode = 4
            Case "SUBLANG_UI_CUSTOM_DEFAULT"
                SubLangCode = 5
        End Select

        ' Finds the named language. Its sub-language list is searched only when the name was not
        ' generic, and the search stays inside that language, so a sub-language name belonging to
        ' another language is not found at this stage.
        For Each Lng As LanguageCode In LanguageCodeTable
            If Lng.Lang = Lang Then
                LangCode = Lng.LangCode
                If (SubLangCode = -1) AndAlso (Lng.SubLangs IsNot Nothing) Then
                    For Each S As SubLangCode In Lng.SubLangs
                        If S.SubLang = SubLang Then
                            SubLangCode = S.lgt
                            Exit For
                        End If
                    Next S
                End If
                ' Stops at the first entry with this name. Language names are unique in the table,
                ' so this only saves time.
                Exit For
            End If
        Next Lng

        ' The language name was not in the table, so it is read as a number instead. Lang must not
        ' be Nothing when this point is reached, since ToLower is called on it. The "0x" test is
        ' case-insensitive because of ToLower.
        If LangCode = -1 Then
            If Lang.ToLower.StartsWith("0x") Then
                ' For "0x1A", Substring(2) leaves "1A", which parses as 26. If parsing fails,
                ' TryParse sets LangCode to 0. That makes the whole function return 0, which the
                ' CultureInfo wrapper turns into the invariant culture.
                Int32.TryParse(Lang.Substring(2), System.Globalization.NumberStyles.HexNumber, Nothing, LangCode)
            Else
                ' Plain decimal text, such as "9". Any text that does not parse also leaves 0
                ' here.
                Int32.TryParse(Lang, LangCode)
            End If
        End If

        ' Still unresolved, either because the language came in as a number or because the
        ' sub-language belongs to a different language. Every language's list is searched and the
        ' first match is used. For example, LANG_CROATIAN with SUBLANG_SERBIAN_LATIN misses in
        ' Croatian, finds 2 under Serbian, and gives 2 * 1024 + 26 = 2074.
        If SubLangCode = -1 Then
            For Each Lng As LanguageCode In LanguageCodeTable
                If Lng.SubLangs IsNot Nothing Then
                    For Each S As SubLangCode In Lng.SubLangs
                        If S.SubLang = SubLang Then
                            SubLangCode = S.lgt
                            Exit For
                        End If
                    Next S
                End If
                ' The inner Exit For only leaves the sub-language loop, so this check ends the
                ' outer scan once a code has been found.
                If SubLangCode <> -1 Then
                    Exit For
                End If
            Next Lng
        End If

        ' The last resort reads the sub-language as decimal or "0x" hex text, mirroring the
        ' language parsing above. SubLang must not be Nothing by this point. Text that does not
        ' parse yields 0, so "LANG_ENGLISH" with "junk" gives 0 * 1024 + 9 = 9.
        If SubLangCode = -1 Then
            If SubLang.ToLower.StartsWith("0x") Then
                Int32.TryParse(SubLang.Substring(2), System.Globalization.NumberStyles.HexNumber, Nothing, SubLangCode)
            Else
                Int32.TryParse(SubLang, SubLangCode)
            End If
        End If

        ' A language code of 0 short-circuits to LCID 0, even if a sub-language was given. For
        ' example, LANG_NEUTRAL with SUBLANG_DEFAULT returns 0, not 1024.
        If LangCode = 0 Then
            Return 0
        End If
        ' The sub-language occupies the bits from 1024 upward and the language occupies the low 10
        ' bits. LangSubLangForLcid reverses this with And 1023 and \ 1024. Example: "0x1A" with
        ' "3" gives 3 * 1024 + 26 = 3098.
        Return SubLangCode * 1024 + LangCode
    End Function
    ''' <summary>
    ''' Splits an LCID into a language and a sub-language and returns them through the ByRef
    ''' parameters, as table names where possible and as generic names or "0x" hex text otherwise.
    ''' For a non-negative Lcid whose language part is not 0, passing both outputs back into
    ''' LcidForLangSubLang reproduces the same value.
    ''' </summary>
    Public Sub LangSubLangForLcid(Lcid As Integer, ByRef Lang As String, ByRef SubLang As String)
        ' And 1023 keeps the low 10 bits as the language, and integer division by 1024 keeps
        ' everything above them as the sub-language. For example, 2057 splits into 9 and 2. Any
        ' higher bits also land in SubLangCode, so 66567 splits into language 7 and sub-language
        ' 65.
        Dim LangCode As Integer = Lcid And 1023
        Dim SubLangCode As Integer = Lcid \ 1024

        ' The outputs are ByRef, so they are cleared first. This way, the IsNullOrEmpty checks
        ' below see only what this call found, not the caller's old values.
        Lang = Nothing
        SubLang = Nothing
        ' The first language with a matching code wins. So 1050 (sub-language 1, language 26)
        ' yields LANG_BOSNIAN. Bosnian lists only codes 5 and 8, so the sub-language then comes
        ' from the generic fallback as SUBLANG_DEFAULT. Likewise, any LCID with language 41 yields
        ' LANG_FARSI, which has no sub-language list.
        For Each Lng As LanguageCode In LanguageCodeTable
            If Lng.LangCode = LangCode Then
                Lang = Lng.Lang
                ' Only the matched language's own list is searched. A table-specific name
                ' therefore wins over a generic one, so 1033 gives SUBLANG_ENGLISH_US rather than
                ' SUBLANG_DEFAULT.
                If Lng.SubLangs IsNot Nothing Then
                    For Each S As SubLangCode In Lng.SubLangs
                        If S.lgt = SubLangCode Then
                            SubLang = S.SubLang
                            Exit For
                        End If
                    Next S
                End If
                ' Language codes can repeat in the table, so stopping here is what makes the
                ' earlier entry take precedence.
                Exit For
            End If
        Next Lng
        ' A language code not in the table becomes 4-digit hex text, such as 1000 becoming
        ' "0x03E8". LcidForLangSubLang parses that prefix back to the same number. No table name
        ' is empty, so IsNullOrEmpty is true only when nothing matched.
        If String.IsNullOrEmpty(Lang) Then
            Lang = String.Format("0x{0:X4}", LangCode)
        End If
        If String.IsNullOrEmpty(SubLang) Then
            ' Used when the language has no sub-language list or no entry with this code. Codes 0
            ' to 5 get the same generic names that LcidForLangSubLang recognises, so Lcid 0 comes
            ' back as LANG_NEUTRAL with SUBLANG_NEUTRAL.
            Select Case SubLangCode
                Case 0
                    SubLang = "SUBLANG_NEUTRAL"
                Case 1
                    SubLang = "SUBLANG_DEFAULT"
                Case 2
                    SubLang = "SUBLANG_SYS_DEFAULT"
                Case 3
                    SubLang = "SUBLANG_CUSTOM_DEFAULT"
                Case 4
                    SubLang = "SUBLANG_CUSTOM_UNSPECIFIED"
                Case 5
                    SubLang = "SUBLANG_UI_CUSTOM_DEFAULT"
                Case Else
                    ' Other codes become hex text, for example 65 becomes "0x0041" and 6 becomes
                    ' "0x0006". Both parse back to the same code in LcidForLangSubLang.
                    SubLang = String.Format("0x{0:X4}", SubLangCode)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Runs the forward conversion and also yields a CultureInfo for the result, through the two
    ''' ByRef outputs. LCID holds the same packed value that LcidForLangSubLang returns.
    ''' </summary>
    Public Sub LcidAndCultureForLangSubLang(Lang As String, SubLang As String, ByRef LCID As Integer, ByRef ci As System.Globalization.CultureInfo)
        LCID = LcidForLangSubLang(Lang, SubLang)
        ' An LCID of 0 means a language code of 0 or unparseable language text. Both cases are
        ' mapped to the invariant culture rather than constructed from the number.
        If LCID = 0 Then
            ci = System.Globalization.CultureInfo.InvariantCulture
        Else
            ' The CultureInfo constructor throws if the runtime does not recognise the identifier.
            ' So any packed value not known to the platform, including ones built from arbitrary
            ' hex text, surfaces as an exception here.
            ci = New CultureInfo(LCID)
        End If
    End Sub
End Module
