using System;
using System.Text;
using System.Resources;
using System.IO;
using System.Globalization;

namespace CallaVio {
	/// <summary>
	/// Singleton class for localization support
	/// </summary>
	public class Localizer
	{
        private string nullcult = string.Empty;
		private string m_strlocalResource;
		
		//for resx
		private ResourceManager rm;		
	
		private string m_strResourcePath;
	
		private static readonly Localizer _instance = new Localizer(null);
		private CultureInfo m_cultinfo;
		

		private Localizer(CultureInfo cult)
		{		
            
			m_cultinfo = cult;
			m_strlocalResource = "resources";
			m_strResourcePath = nullcult;
											 
			setLocalCulture(m_cultinfo);
						
		}
		
		
		public static Localizer Instance
		{
			get
			{
				return _instance;
			}
		}
        public void setResourcePath(string path)
        {
            nullcult = path;
            m_strResourcePath = path;
        }
	
		public bool setLocalCulture(CultureInfo cult)
		{
			bool blnRet = false;
			try {
				m_cultinfo = cult;
				// Localizer gets instantiated statically before having the Environment.CurrentDirectory local path set,
				// so this way use Directory.GetCurrentDirectory().
				rm = ResourceManager.CreateFileBasedResourceManager(m_strlocalResource, Path.Combine(Directory.GetCurrentDirectory(), m_strResourcePath.TrimStart('\\', '/')), null);		
				if (rm.GetString("login_title").CompareTo(string.Empty) == 0) {
					blnRet = false;	
				} else {
					blnRet = true;
				}			
			} catch (Exception ) {
				blnRet = false;
			}

			return blnRet;
		}
	
		//--------------------------------------------------------------------
		// Gets the localized text based on the input refname and current culture
		//--------------------------------------------------------------------
        /// <summary>
        /// Returns the text based on the locale culture info
        /// </summary>
        public string getLocalizedText(string refname)
		{
			string strret = string.Empty;
            try
            {
                strret = rm.GetString(refname, m_cultinfo);
            }
            catch (Exception)
            {
                strret = string.Empty;
            }
            return strret;
		}
		
		
		//---------------------------------------------------
		// Gets the English name of the current language
		//---------------------------------------------------
        public string getCurrentLanguage()
		{
			string strret = string.Empty;
			try {
				strret = m_cultinfo.EnglishName;
			} catch (Exception ) { }
			return strret;
		}		
	}	
}
