/*
 * Writes text entries to a log file through a FileStream that stays open between calls. OpenFile
 * creates or appends to the file, writes an optional caption, then keeps the stream open in append
 * mode. WriteToFile adds each entry on a new line, and CloseFile or Dispose release the stream.
 * WriteToFile writes nothing until a file has been opened.
 */
using System;
using WmuxMVCInterfaces;
using System.Text;
using System.IO;

namespace BraveRo
{
    public class COutput : IOutput, IDisposable
    {
        /// <summary>
        /// Null whenever no file is open; WriteToFile checks it to decide whether to write.
        /// </summary>
        private FileStream m_FileStream = null;
        private StringBuilder m_StringBuilder = null;
        private string m_sLogFile = "";
        private bool m_bLogToFile;

        public bool CloseFile()
        {
            try
            {
                if (m_FileStream != null)
                {
                    m_FileStream.Close();
                    m_FileStream.Dispose();
                    m_FileStream = null;
                }

                // The flag is cleared even when no stream was open, so LogToFile reads false
                // afterwards.
                m_bLogToFile = false;
            }
            catch (Exception error)
            {
                m_FileStream = null;
                WmuxCommonCS.ErrorLogger.addToLog(error.StackTrace, error.Message);
            }

            return false;
        }

        public bool LogToFile
        {
            get { return m_bLogToFile; }
            set { m_bLogToFile = value; }
        }

        public bool WriteToFile(string m_StringBuilder)
        {
            if (m_FileStream != null)
            {
                // The newline goes before the text, so after caption "Run" and WriteToFile("x")
                // the file holds "Run", a line break, then "x"; GetBytes never emits the
                // byte-order mark.
                byte[] temp = new UTF8Encoding(true).GetBytes(Environment.NewLine + m_StringBuilder);
                this.m_FileStream.Write(temp, 0, temp.Length);
                // Each entry is flushed at once, so other readers of the file see it without
                // waiting for close.
                this.m_FileStream.Flush();

                return true;
            }
            return false;
        }

        public string FilePath
        {
            get
            {
                return m_sLogFile;
            }
        }

        public bool OpenFile(string sFilePath, string Caption, bool bAppend)
        {
            byte[] temp = null;

            this.m_sLogFile = sFilePath;

            // Any stream left open by an earlier call is closed before the path is opened again.
            if (m_FileStream != null)
                m_FileStream.Close();

            if (File.Exists(sFilePath))
            {
                // Without append, an existing file is deleted and recreated so it starts empty.
                if (!bAppend)
                {
                    File.Delete(sFilePath);

                    m_FileStream = File.Create(sFilePath);
                }
                else
                {
                    m_FileStream = File.Open(sFilePath, FileMode.Append, FileAccess.Write);
                }
            }
            else
            {
                m_FileStream = File.Create(sFilePath);
            }

            if (Caption != "")
            {
                temp = new UTF8Encoding(true).GetBytes(Caption);
                m_FileStream.Write(temp, 0, temp.Length);
                m_FileStream.Flush();
            }

            // The stream used for the caption is closed and the file reopened in append mode with
            // read sharing, so other processes can read the log while entries are added.
            m_FileStream.Close();
            m_FileStream = File.Open(sFilePath, FileMode.Append, FileAccess.Write, FileShare.Read);

            return false;
        }

        public bool OpenFile(string sFilePath)
        {
            // With no caption given, the file is opened in overwrite mode.
            return OpenFile(sFilePath, "");
        }

        public bool OpenFile(string sFilePath, string Caption)
        {
            return OpenFile(sFilePath, Caption, false);
        }

        public COutput()
        {
            m_StringBuilder = new StringBuilder();
        }

        #region IDisposable Members

        public void Dispose()
        {
            if (m_FileStream != null)
            {
                m_FileStream.Close();
                m_FileStream = null;
            }

            if (m_StringBuilder != null)
            {
                // The buffer is emptied before its reference is dropped.
                m_StringBuilder.Remove(0, m_StringBuilder.Length);
                m_StringBuilder = null;
            }
        }

        #endregion IDisposable Members

        ~COutput()
        {
            // The finalizer runs the same cleanup in case Dispose was never called.
            Dispose();
        }
    }
}
