// The suite's text lookup for its smaller programs (namespace StudentLocalization), named by the
// exam result viewer (010). Texts come from "<name>.<culture>.txt" in the given folder, one
// KEY=Text line each (lines starting with # are comments), the format of Tutor400's language files.
using System;
using System.Collections.Generic;
using System.IO;

namespace StudentLocalization
{
    public class Localization
    {
        private string name = "";
        private string folder = "";
        private string culture = "";
        private readonly Dictionary<string, string> texts = new Dictionary<string, string>();

        /// <summary>Names the language files: name is their base name, folder where they are.</summary>
        public void Init(string aName, string aFolder)
        {
            name = aName ?? "";
            folder = aFolder ?? "";
            Load();
        }

        /// <summary>
        /// Setting it loads that culture's file; without one, its neutral culture's ("fi" for
        /// "fi-FI"); without either, every text is its default.
        /// </summary>
        public string Culture
        {
            get { return culture; }
            set { culture = value ?? ""; Load(); }
        }

        /// <summary>The text of key in the culture, or sDefault where the file has none.</summary>
        public string GetString(string key, string sDefault)
        {
            string text;
            return key != null && texts.TryGetValue(key, out text) ? text : sDefault;
        }

        private void Load()
        {
            texts.Clear();
            if (name.Length == 0 || culture.Length == 0) return;
            string file = FileOf(culture);
            if (!File.Exists(file) && culture.Contains("-")) file = FileOf(culture.Substring(0, culture.IndexOf('-')));
            if (!File.Exists(file)) return;
            foreach (string line in File.ReadAllLines(file))
            {
                int i = line.IndexOf('=');
                if (line.StartsWith("#") || i <= 0) continue;
                texts[line.Substring(0, i).Trim()] = line.Substring(i + 1);
            }
        }

        private string FileOf(string aCulture)
        {
            return Path.Combine(folder, name + "." + aCulture + ".txt");
        }
    }
}
