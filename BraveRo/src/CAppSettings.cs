// Written for the build (no file of the project held it): CAppSettings, the OEM settings of a
// manager that frmAbout reads: its logo file and its web link, kept in the registry key
// HKCU\SOFTWARE\<company>\<manager> (values "Logo" and "URL"). GetInstance gives null when that key
// does not exist.
using Microsoft.Win32;
using WmuxCommonCS;

namespace BraveRo
{
    public class CAppSettings
    {
        private readonly string m_logoPath;
        private readonly string m_url;

        private CAppSettings(string p_logoPath, string p_url)
        {
            m_logoPath = p_logoPath;
            m_url = p_url;
        }

        public static CAppSettings GetInstance(string p_managerName, string p_companyName)
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey("SOFTWARE\\" + p_companyName + "\\" + p_managerName, false))
                {
                    if (key == null) return null;
                    return new CAppSettings(key.GetValue("Logo") as string, key.GetValue("URL") as string);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>The logo file; empty when none is set.</summary>
        public string logoPath
        {
            get { return m_logoPath ?? string.Empty; }
        }

        /// <summary>The web link; null when none is set.</summary>
        public string URL
        {
            get { return m_url; }
        }

        /// <summary>Reports a setting that could not be used.</summary>
        public void promptInfoFileError(GlobalConsts.eErrorsNumbers p_errorNumber)
        {
            ErrorLogger.addToLog("CAppSettings", "OEM setting not usable: " + p_errorNumber);
        }
    }
}
