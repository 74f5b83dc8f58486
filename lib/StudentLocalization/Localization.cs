// The suite's text lookup (namespace StudentLocalization), named by the Viewer: the texts of one
// culture come from the resource files <baseName>.<culture>.resources in a folder; a key that no file
// holds gives the caller's default.
using System;
using System.Globalization;
using System.Resources;

namespace StudentLocalization
{
    public class Localization
    {
        private ResourceManager m_Resources;
        private CultureInfo m_Culture = CultureInfo.CurrentUICulture;

        public void Init(string baseName, string folder)
        {
            m_Resources = ResourceManager.CreateFileBasedResourceManager(baseName, folder, null);
        }

        /// <summary>The culture name, such as "de-DE"; empty is the invariant culture.</summary>
        public string Culture
        {
            get { return m_Culture.Name; }
            set { m_Culture = CultureInfo.GetCultureInfo(value ?? string.Empty); }
        }

        public string GetString(string key, string defaultText)
        {
            string text = null;
            try
            {
                text = m_Resources.GetString(key, m_Culture);
            }
            catch (MissingManifestResourceException)
            {
                // No file for this culture or the neutral one: the defaults stand.
            }
            return string.IsNullOrEmpty(text) ? defaultText : text;
        }
    }
}
