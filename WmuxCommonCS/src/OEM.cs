/*
 * Cuts one OEM's section out of the decrypted info lines. The section is the lines under its
 * [productsname-<oem>] header up to the next section header, followed by the lines under its
 * [generalparamter-<oem>] header up to the next general-parameter header. Headers are matched by
 * case-insensitive substring search, and the same pass records the Version line and the Date line
 * before it. Section looks up a single line in the result.
 */
using System;
using System.Globalization;

namespace WmuxCommonCS
{
	public class OEM
	{
		string m_OEM;
		string[] m_OEMSection;
		const string ProductName = "[productsname-";
		const string GeneralParamter = "[generalparamter-";
		const string KEY_VERSION_STR = "Version=";

		string m_Version = "";
		string m_Date = "";

		public OEM(string OEM, string[] p_text, ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber)
		{
			try
			{
				bool fVersionFounrd = false;
				// The name MRL is searched as MRLsys; any other name is used as given.
				if (OEM.Equals("MRL"))
				{
					m_OEM = "MRLsys";
				}
				else
				{
					m_OEM = OEM;
				}
				fVersionFounrd = OEMSection(p_text, ref m_OEMSection, ref p_failureOccurred, ref p_errNumber);
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				p_failureOccurred = true;
				p_errNumber = GlobalConsts.eErrorsNumbers.eOEMNewFailure;
			}
		}

		public string Version
		{
			get
			{
				return m_Version;
			}
		}

		public string VersionDate
		{
			get
			{
				return m_Date;
			}
		}

		public string[] INI
		{
			get
			{
				return m_OEMSection;
			}
		}

		/// <summary>
		/// Index 0 doubles as "not found" for i1, i2 and iBeginOEM, so a header on the first line
		/// is handled by the IniF[0] check below. Returns true even when no Version line was seen,
		/// reporting that case only through the ref outputs.
		/// </summary>
		public bool OEMSection(string[] IniF, ref string[] p_Section, ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber)
		{
			try
			{
				bool fVersionFounrd = false;
				int i1 = 0, i2 = 0;
				int iBeginProduct = 0;
				int iBeginOEM = 0;
				int vEnd = IniF.GetUpperBound(0);

				for (int i = 0; i <= vEnd; i++)
				{
					if (IniF[i].StartsWith(KEY_VERSION_STR))
					{
						fVersionFounrd = true;
						m_Version = IniF[i];
						// The date comes from the line just before Version=, with its Date= prefix
						// removed.
						m_Date = IniF[i - 1].Replace("Date=", "");
					}
					if (i1 == 0 &&
					    IniF[i].ToLower(CultureInfo.InvariantCulture).IndexOf(ProductName + m_OEM.ToLower(CultureInfo.InvariantCulture) + "]") >= 0)
					{
						i1 = i;
					}
					// i2 takes the first general-parameter header anywhere, or the next products
					// header after i1, whichever the scan reaches first.
					if (i2 == 0 && IniF[i].ToLower(CultureInfo.InvariantCulture).IndexOf(GeneralParamter) >= 0 && i2 == 0)
					{
						i2 = i;
					}
					if (i2 == 0 && i1 > 0 && i1 != i && IniF[i].ToLower(CultureInfo.InvariantCulture).IndexOf(ProductName) >= 0)
					{
						i2 = i;
					}
					if (iBeginOEM == 0 &&
					    IniF[i].ToLower(CultureInfo.InvariantCulture).IndexOf(GeneralParamter + m_OEM.ToLower(CultureInfo.InvariantCulture) + "]") >= 0)
					{
						iBeginOEM = i;
					}
					if (iBeginOEM > 0 && iBeginOEM != i && IniF[i].ToLower(CultureInfo.InvariantCulture).IndexOf(GeneralParamter) >= 0)
					{
						iBeginProduct = i;
						// Scanning stops at the header after the OEM's own general section, so any
						// Version line past it is not seen.
						break;
					}
				}
				if (i1 == 0 && (vEnd < 0 ||
				    IniF[0].ToLower(CultureInfo.InvariantCulture).IndexOf(ProductName + m_OEM.ToLower(CultureInfo.InvariantCulture) + "]") < 0))
				{
					p_failureOccurred = true;
					p_errNumber = GlobalConsts.eErrorsNumbers.eOEMSectionFailure;
					return false;
				}
				// With no ending header, every line after the products header is taken: vEnd - i1
				// lines.
				if (i2 == 0)
				{
					p_Section = new String[vEnd - i1];
					Array.Copy(IniF, i1 + 1, p_Section, 0, vEnd - i1);
				}
				else
				{
					if (iBeginProduct == 0)
					{
						iBeginProduct = vEnd + 1;
					}
					int end = i2 + iBeginProduct - i1 - iBeginOEM - 3;
					p_Section = new String[end + 1];
					Array.Copy(IniF, i1 + 1, p_Section, 0, i2 - i1 - 1);
					Array.Copy(IniF, iBeginOEM + 1, p_Section, i2 - i1 - 1, iBeginProduct - iBeginOEM - 1);
				}
				if (!fVersionFounrd)
				{
					p_failureOccurred = true;
					p_errNumber = GlobalConsts.eErrorsNumbers.eInfoVersionIsMissing;
				}
				return true;
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				p_failureOccurred = true;
				p_errNumber = GlobalConsts.eErrorsNumbers.eOEMSectionFailure;
				return false;
			}
		}

		/// <summary>
		/// Returns the first line containing Name, with Name= removed. Returns null on a null
		/// entry, no match or an error.
		/// </summary>
		public string Section(string Name)
		{
			try
			{
				for (int i = 0; i <= m_OEMSection.GetUpperBound(0); i++)
				{
					if (m_OEMSection[i] == null)
					{
						return null;
					}
					if (m_OEMSection[i].IndexOf(Name, StringComparison.Ordinal) != -1)
					{
						return m_OEMSection[i].Replace(Name + "=", "");
					}
				}
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
			}
			return null;
		}
	}
}
