/*
 * Loads the decrypted info file as a list of lines. The constructor makes sure a Files folder
 * exists under the temp path, decrypts Files\info.dat from the application folder into a
 * per-process .ini there, and ReadFile splits that file into INI and deletes it. Failures are
 * reported through the ref flag and error number instead of being thrown, and INI then stays null.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	public class AESTreat
	{
		string[] m_Ini;
		private const int INFO_DECRYPTION_TIMEOUT = 60000; //one minute

		public AESTreat(ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber)
		{
			try
			{
				string Name = GlobalConsts.NmsTempFolderPath;
				if (!Directory.Exists(Name + @"\Files"))
				{
					Directory.CreateDirectory(Name + @"\Files");
				}

				string PathAESInput = Application.StartupPath + @"\Files\info.dat";
				// The process id in the name gives each running process its own decrypted file.
				string PathAESOutput = Name + @"\Files\info" + Process.GetCurrentProcess().Id + ".ini";
				if (!File.Exists(PathAESInput))
				{
					p_failureOccurred = true;
					p_errNumber = GlobalConsts.eErrorsNumbers.eMissingInfoFile;
				}
				else
				{
					// The key is read from the swufilepass app setting. Success is judged only by
					// the output file existing afterwards.
					DesCrypto.DecryptFile(PathAESInput, PathAESOutput, GlobalMethods.GetAppSettingsKey("swufilepass"));
					if (File.Exists(PathAESOutput))
					{
						ReadFile(ref p_failureOccurred, ref p_errNumber, PathAESOutput);
					}
					else
					{
						p_failureOccurred = true;
						p_errNumber = GlobalConsts.eErrorsNumbers.eAESDecryptedFileMissing;
					}
				}
			}
			catch (Exception excep)
			{
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				p_failureOccurred = true;
				p_errNumber = GlobalConsts.eErrorsNumbers.eAESNewFailure;
			}
		}

		public string[] INI
		{
			get
			{
				return m_Ini;
			}
		}

		private bool ReadFile(ref bool p_failureOccurred, ref GlobalConsts.eErrorsNumbers p_errNumber, string FilePath)
		{
			bool fRes = false;
			try
			{
				String txt = "";
				StreamReader file = new StreamReader(FilePath, Encoding.Default);
				txt = file.ReadToEnd();
				if (!txt.Equals(""))
				{
					// Splitting on both CR and LF with RemoveEmptyEntries drops blank lines, so
					// "a\r\n\r\nb" gives two entries.
					m_Ini = txt.Split("\r\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
				}
				else
				{
					p_failureOccurred = true;
					p_errNumber = GlobalConsts.eErrorsNumbers.eAESReadFileEmptyContent;
				}
				file.Close();
				fRes = true;
				// The decrypted copy is deleted once read, even when it was empty.
				if (File.Exists(FilePath))
				{
					File.Delete(FilePath);
				}
			}
			catch (Exception excep)
			{
				fRes = false;
				ErrorLogger.addToLog(excep.StackTrace, excep.Message);
				p_failureOccurred = true;
				p_errNumber = GlobalConsts.eErrorsNumbers.eAESReadFileFailure;
			}
			return fRes;
		}
	}
}
