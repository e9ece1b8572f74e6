/*
 * Appends HTTP communication text to a log file without blocking callers. AddToHttpLog checks a
 * registry switch that is read once, creates the single instance under a lock, and enqueues the
 * text. The constructor picks the file name, creates the log directory, hooks OnCloseApplication
 * and starts a worker thread. That thread drains the shared ConcurrentQueue to the file until
 * StopLogger, raised on application close, clears IsActive.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;

namespace WmuxDALImpl.Classes.Fta.Helpers
{
    class HttpLogHelper
    {
        /// <summary>
        /// Class which keeps HTTP logger state.
        /// </summary>
        private class LoggerStateKeeper
        {
            private readonly bool _isLoggerActive;

            public bool IsLoggerActive { get { return _isLoggerActive; } }

            public LoggerStateKeeper()
            {
                _isLoggerActive = FtaRegistryReaderHelper.IsHttpLoggerEnabled();
            }
        }

        /// <summary>
        /// Created on the first AddToHttpLog call that passes the enabled check; _lockObject guards
        /// this creation and the enqueue.
        /// </summary>
        private static HttpLogHelper _instance;
        private static readonly object _lockObject = new object();

        private Thread _workerThread;

        private readonly IFtaSharedDataService _sharedData;

        /// <summary>
        /// The registry switch is read once, when this static field is built, so changing the
        /// registry value while the process runs does not change logging.
        /// </summary>
        private static readonly LoggerStateKeeper _stateKeeper = new LoggerStateKeeper();

        private string _httpLogFileFullName;

        private bool IsActive { get; set; }

        private ConcurrentQueue<string> LoggerData { get; set; }

        private HttpLogHelper()
        {
            // Set before the worker starts, because LogWritingProcess exits at once if IsActive is
            // false.
            IsActive = true;
            _sharedData = IoC.Get<IFtaSharedDataService>();
            LoggerData = new ConcurrentQueue<string>();
            InitWritinThread();
        }

        private void StopLogger()
        {
            _sharedData.OnCloseApplication -= StopLogger;
            IsActive = false;
        }

        private void InitWritinThread()
        {
            var fileName = string.Format("httpCommunicationLog_{0}.txt", DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss"));
            _httpLogFileFullName = Path.Combine(_sharedData.HttpLogsPath, fileName);

            var dirPath = _sharedData.HttpLogsPath;
            if (!Directory.Exists(dirPath))
                Directory.CreateDirectory(dirPath);

            _sharedData.OnCloseApplication += StopLogger;

            _workerThread = new Thread(LogWritingProcess) { Name = "HttpLogger working thread" };
            _workerThread.Start();
        }

        /// <summary>
        /// Add string data to log.
        /// </summary>
        /// <param name="data"></param>
        public static void AddToHttpLog(string data)
        {
            try
            {
                // When the registry switch is off, no instance, file or thread is ever created.
                if (!_stateKeeper.IsLoggerActive)
                    return;

                lock (_lockObject)
                {
                    if (_instance == null)
                        _instance = new HttpLogHelper();

                    _instance.LoggerData.Enqueue(data);
                }
            }
            catch (Exception ex)
            {
                // Failures while creating the instance or queueing are logged and not passed to
                // the caller.
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Work as a separate thread. Takes and writes to file.
        /// </summary>
        private void LogWritingProcess()
        {
            Trace.WriteLine(string.Format("Thread {0} started work.", _workerThread.Name));

            while (IsActive)
            {
                // Sleeps a second only when the queue is empty at this check; otherwise it goes
                // straight into draining.
                if (LoggerData.IsEmpty)
                    Thread.Sleep(1000);

                // The drain runs until the queue is empty, so IsActive is only checked again
                // between batches.
                while (!LoggerData.IsEmpty)
                {
                    string data;
                    if (LoggerData.TryDequeue(out data) && !string.IsNullOrEmpty(data))
                    {
                        try
                        {
                            // Each entry becomes one line: the time in the shared TimeFormat, a
                            // colon, the text, then a period before the newline. The file is
                            // opened and closed for each entry.
                            File.AppendAllText(_httpLogFileFullName, string.Format("{0}: {1}.{2}", DateTime.Now.ToString(_sharedData.TimeFormat), data, Environment.NewLine));
                        }
                        catch (Exception ex)
                        {
                            // A failed write loses that entry only, and the loop goes on with the
                            // next one.
                            ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                        }
                    }
                }
            }

            Trace.WriteLine(string.Format("Thread {0} finished work.", _workerThread.Name));
        }
    }
}
