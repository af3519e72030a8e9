// Stand-in for the OCR engine's recognition languages and user dictionaries. A dictionary file is
// a word list, one "word<TAB>weight" a line; the predefined English language uses the system word
// list (Debian's wamerican, /usr/share/dict/words).
using System;
using System.Collections.Generic;
using System.IO;

namespace FREngine
{
    public class PredefinedLanguages
    {
        internal const string SystemWordList = "/usr/share/dict/words";

        /// <summary>English only; null for any other name.</summary>
        public PredefinedLanguage FindLanguage(string name)
        {
            // The real engine finds many predefined recognition languages by name, such as German
            // or French, but this stub finds only English.
            return name == "English" ? new PredefinedLanguage(English()) : null;
        }

        internal static TextLanguage English()
        {
            TextLanguage english = new TextLanguage { InternalName = "English" };
            BaseLanguage baseLanguage = new BaseLanguage { InternalName = "English" };
            baseLanguage.DictionaryDescriptions.Add(new UserDictionaryDescription { FileName = SystemWordList });
            english.BaseLanguages.List.Add(baseLanguage);
            return english;
        }
    }

    public class PredefinedLanguage
    {
        internal PredefinedLanguage(TextLanguage language) { TextLanguage = language; }
        public TextLanguage TextLanguage { get; private set; }
    }

    public class TextLanguage
    {
        public string InternalName { get; set; }
        public BaseLanguages BaseLanguages { get; } = new BaseLanguages();

        public void CopyFrom(TextLanguage other)
        {
            InternalName = other.InternalName;
            BaseLanguages.List.Clear();
            foreach (BaseLanguage source in other.BaseLanguages.List)
            {
                BaseLanguage copy = new BaseLanguage { InternalName = source.InternalName };
                copy.DictionaryDescriptions.List.AddRange(source.DictionaryDescriptions.List);
                BaseLanguages.List.Add(copy);
            }
        }

        /// <summary>All words of all dictionaries of all base languages, case-insensitive.</summary>
        internal HashSet<string> LoadWords()
        {
            HashSet<string> words = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (BaseLanguage baseLanguage in BaseLanguages.List)
                foreach (UserDictionaryDescription description in baseLanguage.DictionaryDescriptions.List)
                {
                    string path = FREngineDll.LocalPath(description.FileName);
                    if (!File.Exists(path))
                        continue;
                    foreach (string line in File.ReadAllLines(path))
                        words.Add(line.Split('\t')[0]);
                }
            return words;
        }
    }

    public class BaseLanguage
    {
        public string InternalName { get; set; }
        public DictionaryDescriptions DictionaryDescriptions { get; } = new DictionaryDescriptions();
    }

    public class UserDictionaryDescription
    {
        public string FileName { get; set; }
    }

    public class Dictionary
    {
        readonly string path;
        internal Dictionary(string path) { this.path = path; }

        public string Name { get; set; }

        public void AddWord(string word, int weight)
        {
            File.AppendAllText(path, word + "\t" + weight + "\n");
        }
    }
}
