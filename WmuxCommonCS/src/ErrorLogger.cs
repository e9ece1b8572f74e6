/*
 * Buffers log messages in memory and writes them in batches to a text file in the temp folder's
 * logs directory. Static entry points forward to the singleton's private AddToLog, which
 * timestamps each message and adds it to a shared buffer only when the registry bitmask enables
 * its level, or when AlwaysWriteToFile is set and the level is not info. Once the buffer reaches
 * 50 entries it is copied, cleared and written, and EmptyTheBuffer writes whatever remains. The
 * file name combines the logger's creation time and the process id, and rolls to a numbered suffix
 * once the file exceeds 5,000,000 bytes, with each new file starting with a system header.
 * CreateErrorLogger should set Company and ManagerName first, because the registry path that gates
 * logging is built from them.
 */
using System;
using System.IO;
using Microsoft.Win32;
using System.Diagnostics;
using SystemInfo;
using System.Reflection;
using System.Collections.Generic;
using System.Linq;

namespace WmuxCommonCS
{
	public sealed class ErrorLogger : Singleton<ErrorLogger>, IDisposable
	{
		public string Company
		{
			set { m_Company = value; }
		}
		public string ManagerName
		{
			set { m_ManagerName = value; }
		}
		/// <summary>
		/// Set once in the constructor and used in every file name, so all files written by one
		/// logger instance share this time prefix.
		/// </summary>
		private string m_sPathTime;
		private string m_Company;
		private string m_ManagerName;
		private string m_filePath = GlobalConsts.NmsTempFolderPath + "\\logs\\log";
		/// <summary>
		/// Rollover counter: 0 means the base file name with no suffix, and each rollover adds one.
		/// </summary>
		private int m_index;
		/// <summary>
		/// When true, levels other than LL_INFO are buffered even if the registry mask does not
		/// enable them.
		/// </summary>
		private bool m_alwaysWrtiteToFile;
		private List<LogMessage> _logBuffer = new List<LogMessage>(51);

		public bool AlwaysWriteToFile
		{
			set {
			    if(m_alwaysWrtiteToFile!=value)
                m_alwaysWrtiteToFile = value;
			}
		}

		private const string PARAMETERS = "[Paramaters]";
		private const string INFO = "[Info]";
		private const string EXCEPTION = "[Exception]";
		private const string USER = "[User]";
		private const string ERROR = "[Error]";
		private const string MESSAGE = "[Message]";

		private ErrorLogger()
		{
		    // Today and Now are read separately and no field is zero-padded, so single-digit
		    // values appear as one digit, and hour, minute and second use the 24-hour value.
		    m_sPathTime = DateTime.Today.Day + "-" + DateTime.Today.Month + "-" + DateTime.Today.Year + "_" + DateTime.Now.Hour + "-" + DateTime.Now.Minute + "-" + DateTime.Now.Second;
		}

		/// <summary>
		/// Sets only the two fields that CanWriteToFile uses to find the registry key, and no
		/// message is logged here.
		/// </summary>
		public static void CreateErrorLogger(string Company, string ManagerName)
		{
			try
			{
				Singleton<ErrorLogger>.Instance.Company = Company;
				Singleton<ErrorLogger>.Instance.ManagerName = ManagerName;
			}
			catch (Exception err)
			{
				displayErrorMessage(err);
			}
		}

		/// <summary>
		/// This method is used to add logs to the Error Log File.
		/// </summary>
		public static void addToLog(string strException, string strMessage)
		{
			try
			{
				// The exception text goes into LogMessage.Exception and the message into Message.
				// Trace.WriteLine uses the message as its category.
				Singleton<ErrorLogger>.Instance.AddToLog(strException, strMessage, LogLevel.LL_EXCEPTION);
				Trace.WriteLine(strException, strMessage);
			}
			catch (Exception err)
			{
				displayErrorMessage(err);
			}
		}
		/// <summary>
		/// The argument order is swapped relative to the two-argument overload: p_parameters is
		/// stored as Exception and printed after the [Paramaters] tag. Only error and exception
		/// levels are also sent to Trace.
		/// </summary>
		public static void addToLog(string p_message, string p_parameters, LogLevel p_logLevel)
		{
			try
			{
				Singleton<ErrorLogger>.Instance.AddToLog(p_parameters, p_message, p_logLevel);
				if (p_logLevel == LogLevel.LL_ERROR || p_logLevel == LogLevel.LL_EXCEPTION)
				{
					Trace.WriteLine(p_message, p_parameters);
				}
			}
			catch (Exception err)
			{
				displayErrorMessage(err);
			}
		}
        public static void AddToLog(object data1)
        {
            // Each AddToLog overload formats its arguments with string.Format and logs the result
            // at LL_ERROR with empty parameters.
            ErrorLogger.addToLog(data1.ToString(), string.Empty, LogLevel.LL_ERROR);
        }

        public static void AddToLog(string format, object data1)
        {
            string errorMessage = string.Format(format, data1);
            ErrorLogger.addToLog(errorMessage, string.Empty, LogLevel.LL_ERROR);
        }

        public static void AddToLog(string format, object data1, object data2)
        {
            string errorMessage = string.Format(format, data1, data2);
            ErrorLogger.addToLog(errorMessage, string.Empty, LogLevel.LL_ERROR);
        }

        public static void AddToLog(string format, object data1, object data2, object data3)
        {
            string errorMessage = string.Format(format, data1, data2, data3);
            ErrorLogger.addToLog(errorMessage, string.Empty, LogLevel.LL_ERROR);
        }
        public static void AddToLog(string format, object data1, object data2, object data3, object data4)
        {
            string errorMessage = string.Format(format, new object[4] { data1, data2, data3, data4 } );
            ErrorLogger.addToLog(errorMessage, string.Empty, LogLevel.LL_ERROR);
        }
          

		public static void EmptyTheBuffer()
		{
			// Messages below the 50-entry threshold stay in memory until this runs. Because
			// WriteErrorLog can throw here without a catch, the buffer is cleared only after a
			// successful write.
			lock (Singleton<ErrorLogger>.Instance._logBuffer)
			{
				if (Singleton<ErrorLogger>.Instance._logBuffer.Count > 0)
				{
					Singleton<ErrorLogger>.Instance.WriteErrorLog(Singleton<ErrorLogger>.Instance._logBuffer);
					Singleton<ErrorLogger>.Instance._logBuffer.Clear();
				}
			}
		}
		//***for private use only ***//
		private static void displayErrorMessage(Exception err)
		{
            // Trace is the fallback channel, because the failure came from the logging path
            // itself.
            Trace.WriteLine("************************************************************************");
            Trace.WriteLine("An error has occurred. The error is: " + err.Message + " " + err.StackTrace, "ErrorLogger | Error");
            Trace.WriteLine("************************************************************************");
		}
		private static void WriteLogHeader(string filePath)
		{
			try
			{
				SysInfo aSystemInfo = new SysInfo();

				// Opens in append mode, so the header is written ahead of the first batch of
				// messages in a new file.
				StreamWriter streamWriter = new StreamWriter(filePath, true);
				streamWriter.WriteLine("############ NMS System Information ############");
				streamWriter.WriteLine("#Computer Name : " + aSystemInfo.WSMachineName);
				streamWriter.WriteLine("#User Name : " + aSystemInfo.WSUserName);
				streamWriter.WriteLine("#OS Name : " + aSystemInfo.OSName);
				streamWriter.WriteLine("#Service Pack : " + aSystemInfo.OSServicePack);
				streamWriter.WriteLine("#Process ID : " + Process.GetCurrentProcess().Id);
				streamWriter.WriteLine("#Build # : " + Assembly.GetEntryAssembly().FullName);
				streamWriter.WriteLine("############ End NMS System Information ########");
				streamWriter.WriteLine("");
				streamWriter.Flush();
				streamWriter.Close();
			}
			catch (Exception err)
			{
				displayErrorMessage(err);
			}
		}
		private void AddToLog(string strException, string strMessage, LogLevel logLevel)
		{
			try
			{
				// The date and time formats follow the current culture, so the length of the
				// prefix can vary. The second-line padding in WriteErrorLog adapts to that length.
				string logDateAndTime = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + " ==> ";

				// add this to the buffer to be written to disk
				AddToBuffer(new LogMessage { Exception = strException, Message = strMessage, Level = logLevel, TimeStamp = logDateAndTime });

				if (_logBuffer.Count > 49)
				{
					List<LogMessage> messagesToWriteToDisk;
					lock (_logBuffer)
					{
						// A copy is taken under the lock and the disk write happens outside it, so
						// other threads can keep adding messages during the write.
						messagesToWriteToDisk = _logBuffer.ToList();
						_logBuffer.Clear();
					}
					WriteErrorLog(messagesToWriteToDisk);   
				}
			}
			catch (Exception err)
			{
				displayErrorMessage(err);
			}
		}

		private void AddToBuffer(LogMessage message)
		{
			if (CanWriteToFile(message.Level) || 
				(m_alwaysWrtiteToFile && message.Level != LogLevel.LL_INFO))
			{
				lock (_logBuffer)
				{
					_logBuffer.Add(message);
				}
			}
		}

		private void WriteErrorLog(List<LogMessage> messages)
		{
			StreamWriter streamWriter;

			try
			{
                string test = System.Diagnostics.Process.GetCurrentProcess().Id.ToString();
				string filePath;
				// Example: with index 0 the name is log{time}_{pid}.txt, and with index 2 it is
				// log{time}_{pid}-2.txt.
				if (m_index == 0)
				{
                    filePath = m_filePath + m_sPathTime + "_" + test + ".txt";
				}
				else
				{
					filePath = m_filePath + m_sPathTime + "_" + test + "-" + m_index + ".txt";
				}

				if (File.Exists(filePath))
				{
					FileInfo fileInfo = new FileInfo(filePath);
					long fileLength = fileInfo.Length;
					// Only the existing file's size is checked before writing, so the batch that
					// crosses 5,000,000 bytes still lands in the old file and the next batch
					// starts the new one.
					if (fileLength > 5000000)
					{
						m_index = m_index + 1;
						filePath = m_filePath + m_sPathTime + "_" + test + "-" + m_index + ".txt";
						WriteLogHeader(filePath);
					}
				}
				else
				{
					if (!Directory.Exists(GlobalConsts.NmsTempFolderPath + "\\logs"))
					{
						// Creates the logs directory on first use, so the StreamWriter below can
						// create the file.
						Directory.CreateDirectory(GlobalConsts.NmsTempFolderPath + "\\logs");
					}
					WriteLogHeader(filePath);
				}

				streamWriter = new StreamWriter(filePath, true);
			}
			catch (Exception err)
			{
				// Any path or open failure is rethrown wrapped. AddToLog's catch sends it to
				// Trace, and the batch copied out of the buffer is lost.
				throw new Exception("File not exist", err);
			}
			lock (messages)
			{
				{
					foreach (LogMessage message in messages)
					{ 
						// Error, info and user entries are skipped when their message is blank,
						// exception entries are always written, and any other level is dropped.
						switch (message.Level)
						{
							case LogLevel.LL_ERROR:
								{
									if (message.Message.Trim() != "")
									{
										streamWriter.WriteLine(message.TimeStamp + ERROR + ": " + message.Message);
										// Pads the tag by the timestamp length so the second line
										// lines up after the timestamp. Example: a 22-character
										// timestamp and the 12-character tag give 22 spaces
										// followed by the tag.
										streamWriter.WriteLine(PARAMETERS.PadLeft(PARAMETERS.Length + message.TimeStamp.Length) + ": " + message.Exception);
									}
								}
								break;
							case LogLevel.LL_EXCEPTION:
								{
									streamWriter.WriteLine(message.TimeStamp + MESSAGE + ": " + message.Message);
									streamWriter.WriteLine(EXCEPTION.PadLeft(EXCEPTION.Length + message.TimeStamp.Length) + ": " + message.Exception);
								}
								break;
							case LogLevel.LL_INFO:
								{
									if (message.Message.Trim() != "")
									{
										streamWriter.WriteLine(message.TimeStamp + INFO + ": " + message.Message);
										streamWriter.WriteLine(PARAMETERS.PadLeft(PARAMETERS.Length + message.TimeStamp.Length) + ": " + message.Exception);
									}
								}
								break;
							case LogLevel.LL_USER:
								{
									if (message.Message.Trim() != "")
									{
										streamWriter.WriteLine(message.TimeStamp + USER + ": " + message.Message);
										streamWriter.WriteLine(PARAMETERS.PadLeft(PARAMETERS.Length + message.TimeStamp.Length) + ": " + message.Exception);
									}
								}
								break;
							default:
								{
									break;
								}
						}
					} // end foreach

					streamWriter.Flush();
					streamWriter.Close();
				}
			} // end lock
		}
		/// <summary>
		/// Check registry to see if the application is allowed to log that particular log Level
		/// </summary>
		/// <param name="logLevel">Which log type is going to be logged</param>
		private bool CanWriteToFile(LogLevel logLevel)
		{
			try
			{
				// Reads HKCU\SOFTWARE\{Company}\{ManagerName with spaces removed}\Advanced. If an
				// intermediate key is missing, OpenSubKey returns null and the next call throws,
				// which the catch turns into false.
				RegistryKey regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", false).OpenSubKey(m_Company, false).OpenSubKey(m_ManagerName.Replace(" ", ""), false).OpenSubKey("Advanced", false);
				if (regKey != null)
				{
					long value;
					string rValue = regKey.GetValue("ErrorLogger", "").ToString();
					if (rValue != null && !rValue.Equals(String.Empty))
					{
						// The registry string is parsed as base 2. Example: "101" gives 5.
						value = Convert.ToInt64(rValue, 2);

					}
					else
					{
						return false;
					}

					// The level's integer value is used as a bit mask. Example: a mask of 5 and a
					// level value of 4 give a nonzero AND, so the level is logged.
					if ((value & (int)logLevel) != 0)
					{
						return true;
					}
					else
					{
						return false;
					}
				}
			}
			catch (Exception e)
			{
				displayErrorMessage(e);
				return false;
			}
			return false;
		}
	}

  /// <summary>
  /// For levels other than LL_EXCEPTION, the Exception property carries the parameters text.
  /// </summary>
  public class LogMessage
  {
    public string Exception { get; set; }
    public string Message { get; set; }
    public LogLevel Level { get; set; }
    public string TimeStamp { get; set; }
  }

}
