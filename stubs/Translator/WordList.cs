// Stand-in for the online translation services: the translation itself, word by word from the word list
// words.txt. A word the list lacks stays as it is; a capital first letter is kept.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace TranslatorStandIn
{
    public static class WordList
    {
        private static readonly string[][] Rows = Read();

        /// <summary>The languages of the list (two-letter codes).</summary>
        public static string[] Languages => Rows[0];

        private static string[][] Read()
        {
            using (var reader = new StreamReader(typeof(WordList).Assembly.GetManifestResourceStream("words.txt")))
                return reader.ReadToEnd().Split('\n').Where(l => l.Trim().Length > 0 && !l.StartsWith("#"))
                             .Select(l => l.Trim().Split('\t')).ToArray();
        }

        /// <summary>Translates between two codes of any service ("de", "EN-GB", "zh-Hans": the language part counts).</summary>
        public static string Translate(string text, string from, string to)
        {
            int f = Column(from), t = Column(to);
            if (t < 0) throw new ArgumentException("Unsupported target language " + to);
            return Regex.Replace(text, @"\p{L}+", m =>
            {
                var row = Rows.Skip(1).FirstOrDefault(r => f >= 0 ? string.Equals(r[f], m.Value, StringComparison.OrdinalIgnoreCase)
                                                                  : r.Any(w => string.Equals(w, m.Value, StringComparison.OrdinalIgnoreCase)));
                if (row == null) return m.Value;
                return char.IsUpper(m.Value[0]) ? char.ToUpper(row[t][0]) + row[t].Substring(1) : row[t];
            });
        }

        private static int Column(string code)
        {
            return code == null ? -1 : Array.FindIndex(Languages, l => string.Equals(l, code.Split('-')[0], StringComparison.OrdinalIgnoreCase));
        }
    }
}
