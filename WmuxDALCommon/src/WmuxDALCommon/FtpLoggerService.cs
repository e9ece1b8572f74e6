/*
 * Collects FTP-related log lines in memory and appends them in batches to a text file in the
 * SWU\ftplogs folder under the NMS temp folder, starting each new file with a system-information
 * header. The public AddToLog overloads format a message and pass it to the private AddToLog,
 * which stamps it and queues it in the shared _logBuffer. When 50 entries are queued, or OpenLog
 * or CloseLog runs, FlushBuffer takes the queue under a lock and WriteErrorLog appends it to the
 * file named by LogFileName. OpenLog should run before logging, because it fixes the time part of
 * that name. GetNewFileForFtpTrace separately creates a per-connection trace file and returns its
 * path, and file-handling failures are reported to ErrorLogger rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using SystemInfo;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class FtpLoggerService : IFtpLoggerService, ISingletoneService, IDisposable
    {
        /// <summary>
        /// Base path plus file prefix; callers append a suffix and extension directly, so every
        /// file name starts with "ftplog" inside the ftplogs folder.
        /// </summary>
        private string _filePath = WmuxCommonCS.GlobalConsts.NmsTempFolderPath + @"\SWU\ftplogs\ftplog";

        public void OpenLog()
        {
            // Pending entries are written before the time stamp changes, so they go to the
            // previous session's file and not the new one.
            if (_logBuffer.Count > 0)
            {
                FlushBuffer();
            }
            // The time part is hour-minute-second without zero padding, so 9:05:07 gives "9-5-7".
            // The value stays fixed until OpenLog runs again, so every flush in between appends to
            // one file.
            _sPathTime = DateTime.Today.Day.ToString() + "-" + DateTime.Today.Month.ToString() + "-" + DateTime.Today.Year.ToString() + "_" + DateTime.Now.Hour.ToString() + "-" + DateTime.Now.Minute.ToString() + "-" + DateTime.Now.Second.ToString();
        }

        public string GetNewFileForFtpTrace(string ip, string type)
        {
            // Returned if building the name or creating the file throws, for example when ip is
            // null.
            string filePath = "EmptyFile";
            try
            {
                // Colons in the address become dashes because a colon cannot appear in a Windows
                // file name; the time has one-second resolution.
                string filename = "_" + type + "_IP-_" + ip.Replace(":", "-") + "_" + DateTime.Today.Day.ToString() + "-" + DateTime.Today.Month.ToString() + "-" + DateTime.Today.Year.ToString() + "_" + DateTime.Now.Hour.ToString() + "-" + DateTime.Now.Minute.ToString() + "-" + DateTime.Now.Second.ToString();
                filePath = _filePath + filename + "_.txt";
                // An existing file, such as one made by an earlier call for the same ip and type
                // within the same second, is reused without a second header.
                if (!File.Exists(filePath))
                {
                    if (!Directory.Exists(GlobalConsts.NmsTempFolderPath + @"\SWU\ftplogs"))
                    {
                        Directory.CreateDirectory(GlobalConsts.NmsTempFolderPath + @"\SWU\ftplogs");
                    }
                    WriteLogHeader(filePath);
                }
            }
            catch (Exception ex)
            {
                ErrorMessage("File not exist", ex);
            }
            return filePath;
        }

        public void AddToLog(string format, object data1)
        {
            // string.Format runs outside any try block, so a format string that does not match its
            // arguments throws to the caller.
            string formattedMessage = string.Format(format, data1);
            AddToLog(formattedMessage);
        }

        public void AddToLog(string format, object data1, object data2)
        {
            string formattedMessage = string.Format(format, data1, data2);
            AddToLog(formattedMessage);
        }

        public void AddToLog(string format, object data1, object data2, object data3)
        {
            string formattedMessage = string.Format(format, data1, data2, data3);
            AddToLog(formattedMessage);
        }

        public void AddToLog(string format, object data1, object data2, object data3, object data4)
        {
            string formattedMessage = string.Format(format, data1, data2, data3, data4);
            AddToLog(formattedMessage);
        }

        public void CloseLog()
        {
            // Writes whatever is queued. The file is opened and closed on each flush, so no handle
            // remains to release.
            FlushBuffer();
        }

        public string LogFileName
        {
            get
            {
                // The process id keeps concurrent processes out of each other's files. If OpenLog
                // has not run, _sPathTime is null and the name is only prefix, underscore and id.
                string id = Process.GetCurrentProcess().Id.ToString();
                return _filePath + _sPathTime + "_" + id + ".txt";
            }
        }

        #region Private

        /// <summary>
        /// This is the only method that appends messages to the log-buffer.
        /// The method only appends error / exception messages to the log.
        /// The method also checks the buffer size, and once it exceeds the limit it flushes it to the disk.
        /// </summary>
        /// <param name="error"></param>
        private void AddToLog(string error)
        {
            try
            {
                // ToShortDateString and ToLongTimeString follow the current culture; the trailing
                // " ==> " comes before the ": " added when the line is written.
                string timestamp = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + " ==> ";
                bool bufferFull;
                lock (_logBuffer)
                {
                    // The text goes into the Exception field because WriteErrorLog writes only
                    // that field and skips entries where it is empty.
                    _logBuffer.Add(new LogMessage { Exception = error, Message = string.Empty, Level = LogLevel.Error, TimeStamp = timestamp });
                    // More than 49 means the flush happens when the 50th entry is queued.
                    bufferFull = _logBuffer.Count > 49;
                }
                // Flushing outside the lock lets other threads keep queuing while the file is
                // written.
                if (bufferFull)
                {
                    FlushBuffer();
                }
            }
            catch (Exception ex)
            {
                ErrorMessage("AddToLog failed.", ex);
            }
        }

        private void FlushBuffer()
        {
            try
            {
                if (_logBuffer.Count == 0)
                {
                    return;
                }

                List<LogMessage> bufferCopy;
                lock (_logBuffer)
                {
                    // Copying and clearing in one locked step hands each entry to exactly one
                    // flush, even when two threads flush at once.
                    bufferCopy = _logBuffer.ToList();
                    _logBuffer.Clear();
                }

                WriteErrorLog(bufferCopy);
            }
            catch (Exception ex)
            {
                ErrorMessage("Flush Buffer faild.", ex);
            }
        }

        private void WriteErrorLog(IEnumerable<LogMessage> messages)
        {
            // Stays null if the file cannot be prepared or opened. The loop below then writes
            // nothing, and the batch is not put back into the buffer.
            StreamWriter logWriter = null;
            try
            {
                string filePath = LogFileName;

                if (!File.Exists(filePath))
                {
                    if (!Directory.Exists(GlobalConsts.NmsTempFolderPath + @"\SWU\ftplogs"))
                    {
                        Directory.CreateDirectory(GlobalConsts.NmsTempFolderPath + @"\SWU\ftplogs");
                    }
                    WriteLogHeader(filePath);
                }

                // Append mode lets successive flushes to the same name add lines after the header.
                logWriter = new StreamWriter(filePath, true);
            }
            catch (Exception ex)
            {
                ErrorMessage("File not exist", ex);
            }

            try
            {
                foreach (var message in messages)
                {
                    if (!string.IsNullOrEmpty(message.Exception) && logWriter != null)
                    {
                        logWriter.WriteLine(message.TimeStamp + ": " + message.Exception);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorMessage("Write all message faild", ex);
            }
            finally
            {
                // Closing in finally releases the file even when a write throws partway through
                // the batch.
                if (logWriter != null)
                {
                    logWriter.Close();
                }
            }
        }

        /// <summary>
        /// Appends a block giving machine, user, OS, service pack, process id and entry assembly
        /// name. Each step is also traced to ErrorLogger so a failing step can be located. Callers
        /// create the directory before calling this.
        /// </summary>
        private static void WriteLogHeader(string filePath)
        {
            try
            {
                ErrorLogger.addToLog("WriteLogHeader start   filePath: " + filePath, null);
                SysInfo systemInfo = new SysInfo();
                StreamWriter streamWriter = new StreamWriter(filePath, true);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   filePath: " + filePath, null);
                streamWriter.WriteLine("############ NMS System Information ############");
                streamWriter.WriteLine("#Computer Name : " + systemInfo.WSMachineName);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   systemInfo.WSMachineName: " + systemInfo.WSMachineName, null);
                streamWriter.WriteLine("#User Name : " + systemInfo.WSUserName);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   systemInfo.WSUserName: " + systemInfo.WSUserName, null);
                streamWriter.WriteLine("#OS Name : " + systemInfo.OSName);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   systemInfo.OSName: " + systemInfo.OSName, null);
                streamWriter.WriteLine("#Service Pack : " + systemInfo.OSServicePack);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   systemInfo.OSServicePack: " + systemInfo.OSServicePack, null);
                streamWriter.WriteLine("#Process ID : " + Process.GetCurrentProcess().Id);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   Process.GetCurrentProcess().Id: " + Process.GetCurrentProcess().Id, null);
                streamWriter.WriteLine("#Build # : " + Assembly.GetEntryAssembly().FullName);
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   System.Reflection.Assembly.GetEntryAssembly().FullName: " + Assembly.GetEntryAssembly().FullName, null);
                streamWriter.WriteLine("############ End NMS System Information ########");
                streamWriter.WriteLine("");
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   WriteLine ", null);
                streamWriter.Flush();
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   Flush: ", null);
                streamWriter.Close();
                ErrorLogger.addToLog("WriteLogHeader after new StreamWriter   Close: ", null);
            }
            catch (Exception ex)
            {
                ErrorMessage("write header error.", ex);
            }
        }

        /// <summary>
        /// Reports internal failures through ErrorLogger, not through this service's own buffer,
        /// including the message and stack trace of ex.
        /// </summary>
        private static void ErrorMessage(string msg, Exception ex)
        {
            ErrorLogger.AddToLog(
                "An error: {0} has occurred in FTP log. \n" +
                " msg: {1} \n" +
                " stack trace: {2}",
                msg, ex.Message, ex.StackTrace);
        }

        #endregion

        #region ISingletoneService interface members

        public void Dispose()
        {
            try
            {
                // Queued entries are discarded, not written; call CloseLog before disposing to
                // keep them.
                if (_logBuffer != null)
                {
                    _logBuffer.Clear();
                }
            }
            catch (Exception ex)
            {
                ErrorMessage("Dispose faild.", ex);
            }
        }

        /// <summary>
        /// Shared by every thread that logs. It also serves as the lock object, and readonly keeps
        /// every lock on the same instance.
        /// </summary>
        private readonly List<LogMessage> _logBuffer = new List<LogMessage>();

        #endregion ISingletoneService interface members

        /// <summary>
        /// Set by OpenLog and read by LogFileName; null until OpenLog first runs.
        /// </summary>
        private string _sPathTime;
    }
}
