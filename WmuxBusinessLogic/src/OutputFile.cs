// Missing piece of the project, written from its callers (CBLController.OutFileWriter, the data
// layers' monitor/utilization logs, Link's surveyor monitor, the trap catcher): a text log file
// that gets a header line when it starts and one line per WriteToFile.
using System;
using System.IO;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic
{
    public class OutputFile : IOutFile, IDisposable
    {
        private readonly object m_lock = new object();
        private StreamWriter m_writer;

        /// <summary>
        /// Opens the file (creating its folder); a new file, or one not opened to append, starts
        /// with the caption line. Any file open before is closed first.
        /// </summary>
        public bool OpenFile(string path, string caption, bool isAppend)
        {
            lock (m_lock)
            {
                try
                {
                    CloseFile();
                    if (string.IsNullOrEmpty(path))
                    {
                        return false;
                    }
                    string folder = Path.GetDirectoryName(Path.GetFullPath(path));
                    if (!string.IsNullOrEmpty(folder))
                    {
                        Directory.CreateDirectory(folder);
                    }
                    bool writeCaption = !isAppend || !File.Exists(path) || new FileInfo(path).Length == 0;
                    m_writer = new StreamWriter(path, isAppend, Encoding.UTF8) { AutoFlush = true };
                    if (writeCaption && !string.IsNullOrEmpty(caption))
                    {
                        m_writer.WriteLine(caption);
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    m_writer = null;
                    return false;
                }
            }
        }

        public bool CloseFile()
        {
            lock (m_lock)
            {
                if (m_writer == null)
                {
                    return false;
                }
                try
                {
                    m_writer.Dispose();
                    return true;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
                finally
                {
                    m_writer = null;
                }
            }
        }

        /// <summary>Writes one line; false when no file is open.</summary>
        public bool WriteToFile(string content)
        {
            lock (m_lock)
            {
                if (m_writer == null)
                {
                    return false;
                }
                m_writer.WriteLine(content);
                return true;
            }
        }

        /// <summary>A writer of its own for each caller (each log is its own file).</summary>
        public IOutFile GetFileWriter()
        {
            return new OutputFile();
        }

        public void Dispose()
        {
            CloseFile();
        }
    }
}
