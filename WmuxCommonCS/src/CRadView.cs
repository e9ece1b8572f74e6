/*
 * Works out the path of a help page from the environment and an ini file. The constructor reads
 * the ini file name from an environment variable, reads the PATH item of the SHELL section, and
 * appends a page path chosen by the OEM label; HelpPath exposes the result.
 */
using System;

namespace WmuxCommonCS
{
	/// <summary>
	/// Summary description for CRadView.
	/// </summary>
    public class CRadView
    {
        /// <summary>
        /// Name of the environment variable that holds the ini file path read in the constructor.
        /// </summary>
        private const string SYSTEM_VARIABLE = "MNG164_INIFILENAME";
        private CIniFile m_IniFile;
        private string m_HelpPath;
        private string m_IniPath = "";

        /*****************************************************************************
		  For HELP there are two things to do:
		  1- Is to read directory for Help from the ini file.
		  2- Is to build string for help directory.
		*****************************************************************************/
        public CRadView(string OEM)
        {
            try
            {
                m_IniPath = Environment.GetEnvironmentVariable(SYSTEM_VARIABLE);

                if (m_IniPath != "")
                {
                    m_IniFile = new CIniFile();
                    string RadiewerHelpPath = null;

                    RadiewerHelpPath = m_IniFile.ProfileGetItem("SHELL", "PATH", "", m_IniPath);

                    if (RadiewerHelpPath != "")
                    {
                        // Only the two listed labels set a path. Any other label, an empty PATH
                        // item or an exception leaves HelpPath null.
                        switch (OEM)
                        {
                            case GlobalConsts.OEMLABEL_RENRELOR_DATA_COM:
                                m_HelpPath = RadiewerHelpPath + "\\HELPDIR\\TDM\\Airmux200\\mng164_airmux200_Frame.html";
                                break;
                            case GlobalConsts.OEMLABEL_MINOTRA:
                                m_HelpPath = RadiewerHelpPath + "\\HELPDIR\\wb7230Manager\\wb7230Manager_Frame.html";
                                break;
                        }
                    }

                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

        }
        public string HelpPath
        {
            get { return m_HelpPath; }
        }
    }
}
