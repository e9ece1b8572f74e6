using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Service which provides us a logging tools for ftp agents.
    /// </summary>
    public  interface IFtpLoggerService : ISingletoneService, IDisposable
    {
        /// <summary>
        /// Method called when need to start the log.
        /// </summary>
        void OpenLog();

        /// <summary>
        /// Returns a new name of the log file.
        /// </summary>
        string GetNewFileForFtpTrace(string ip, string type);

        /// <summary>
        /// Adding new log information with one format paramater
        /// </summary>
        void AddToLog(string format, object data1);

        /// <summary>
        /// Adding new log information with two format paramater
        /// </summary>
        void AddToLog(string format, object data1, object data2);

        /// <summary>
        /// Adding new log information with three format paramater
        /// </summary>
        void AddToLog(string format, object data1, object data2, object data3);

        /// <summary>
        /// Adding new log information with four format paramater
        /// </summary>
        void AddToLog(string format, object data1, object data2, object data3, object data4);

        /// <summary>
        /// Method called when need to close the file.
        /// </summary>
        void CloseLog();

        /// <summary>
        /// Property that returns the filename of the current log.
        /// </summary>
        string LogFileName { get; }
    }
}
