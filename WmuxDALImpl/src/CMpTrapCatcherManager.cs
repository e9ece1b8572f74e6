/*
 * Listens for SNMP traps on the provider's trap port, keeps received and internal events in a
 * capped observable buffer, and can mirror each event as a tab-delimited line to an output file.
 * Init starts a background worker whose DoWork checks whether another process holds the port and,
 * if not, opens the service catcher. Its completion handler posts any message as an internal Info
 * event and falls back to the Dart catcher when the worker's Result is false. Received traps pass
 * through RecievedTrapHandler, which resolves severity and location before calling AddTrapToList.
 * The buffer, Counter and the shared line builder are guarded by _lockObj, and Dispose unhooks all
 * handlers and closes the catcher and the output file.
 */
#region UsingDirectives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.SiteSurveyor;
using IpHlpApidotnet;
using static WmuxCommonCS.GlobalConsts;
using static WmuxCommonCS.GlobalResource;
using static WmuxCommonCS.ErrorLogger;
using static WmuxCommonCS.GlobalConsts.eTrapType;
using static WmuxCommonCS.ResponseTrapEventArgs;

#endregion UsingDirectives

namespace WmuxDALImpl
{
    /// <summary>
    /// Owns at most one active trap catcher at a time and the event buffer that the user interface
    /// binds to through EventLogs.
    /// </summary>
    public class CMpTrapCatcherManager : IMpTrapCollection, IDisposable
    {
        #region constructor

        /// <summary>
        /// Save-dialog filter with two choices: tab-delimited text first, then all files.
        /// </summary>
        private const string REPORT_FILTER = "Text (Tab delimited) (*.txt)|*.txt|All files (*.*)|*.*";
        private const string REPORT_FILE_EXTENSION = "txt";

        /// <summary>
        /// Delimeter
        /// </summary>
        private const string DELIMETER = "\t";

        /// <summary>
        /// The catcher currently receiving traps. It stays null until OpenSnmpServiceCatcher or
        /// OpenDartSnmpCatcher assigns it, and CloseSnmpCatcher clears it.
        /// </summary>
        private ITrapCatcher _trapCatcher;

        private ITrapCatcherProvider _trapCatcherProvider;

        /// <summary>
        /// Settings, the output file writer and the data layer are resolved through IoC here, so
        /// IRuntimeSettings and IDataAccess must already be registered when the manager is
        /// constructed.
        /// </summary>
        public CMpTrapCatcherManager(ITrapCatcherProvider trapCatcherProvider, string prefix)
        {
            _trapCatcherProvider = trapCatcherProvider;
            _trapPort = trapCatcherProvider.TrapPort;
            _prefix = prefix;
            m_trapsBuffer = new ObservableCollection<IEventLog>();
            m_settings = IoC.Get<IRuntimeSettings>();
            m_outFileWriter = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();
            _dataLayer = IoC.Get<IDataAccess>().DataLayer;
            m_trapLog = new StringBuilder();
            Counter = 1; // let's start numbering events from 1 instead of 0
            DebugTrace = false;
            WindowName = "Events Log";
        }

        #endregion constructor

        #region public members

        /// <summary>
        /// The worker is created and started only while no catcher is open. AddEvents must run
        /// before RunWorkerAsync so that the DoWork and completion handlers are attached when the
        /// worker starts. It also subscribes to settings changes.
        /// </summary>
        public void Init()
        {
            if (_trapCatcher == null)
            {
                m_worker = new BackgroundWorker();
                AddEvents();
                m_worker.RunWorkerAsync();
            }
        }

        #endregion public members

        #region private members

        /// <summary>
        /// Runs on the worker thread. The endpoint uses address 0 with the trap port, so the lookup
        /// asks which process owns the port on any local address.
        /// </summary>
        private void OpenSnmpServiceCatcherWorker(object sender, DoWorkEventArgs e)
        {
            try
            {
                CNetWatcher netWatcher = new CNetWatcher();
                var ipAddres = new System.Net.IPEndPoint(0, _trapPort);
                var process = netWatcher.GetProcessThatCatchPort(ipAddres);

                String status;

                // The port counts as taken only when it has an owning process (id above 0) whose
                // name is neither "snmptrap" nor "NMSTrapService". For example, a process named
                // "foo" with id 1234 yields the CannotBind message with Result true, so the
                // completion handler reports it and skips the Dart fallback.
                bool faultOccured = process.dwProcessId > 0 &&
                    (!(process.ProcessName.Equals("snmptrap") ||
                       process.ProcessName.Equals("NMSTrapService")));

                if (faultOccured == true)
                {
                    status = String.Format(frmLoggerMsg_CannotBind, _trapPort, process.ProcessName, process.dwProcessId);
                    e.Result = new WorkerResult(true, status);
                }
                else
                {
                    // A false result carries the service-failure text. In the completion handler
                    // this both adds an Info event and triggers the Dart fallback.
                    bool result = this.OpenSnmpServiceCatcher();
                    e.Result = (result == true) ? new WorkerResult(true) :
                        new WorkerResult(false, frmLoggerMsg_SnmpTrapServiceFailed);
                }
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// Runs after DoWork finishes. It detaches both worker handlers first, so the worker's open
        /// sequence is used only once.
        /// </summary>
        private void OpenDartSnmpCatcherWorker(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                m_worker.DoWork -= this.OpenSnmpServiceCatcherWorker;
                m_worker.RunWorkerCompleted -= this.OpenDartSnmpCatcherWorker;

                String message = ((WorkerResult)(e.Result)).Message;
                if (message.Equals(string.Empty) == false)
                {
                    this.AddInternalTrapToList(message, eTrapType.Info);
                }

                // The short-circuit means the Dart catcher is tried only when the worker reported
                // false. A second Info event is added only if that attempt fails as well.
                if ((((WorkerResult)(e.Result)).Result == false) && (this.OpenDartSnmpCatcher() == false))
                {
                    this.AddInternalTrapToList(frmLoggerMsg_InternalTrapCatcherFailed, eTrapType.Info);
                }
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Runs for every trap raised by the active catcher once RecievedTrapMesage has been
        /// subscribed.
        /// </summary>
        private void RecievedTrapHandler(object sender, ResponseTrapEventArgs e)
        {
            int severityInt;
            eTrapType severity;

            try
            {
                // A non-numeric severity string leaves severityInt at 0, and the cast to eTrapType
                // does not check the range.
                int.TryParse(e.Severity, out severityInt);
                severity = (eTrapType)severityInt;
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
                return;
            }

            // Traps without a location are attributed by asking the data layer to match the
            // sender's IPv4 or IPv6 address.
            var location = string.IsNullOrEmpty(e.Location)
                ? _dataLayer.GetTrapLocation(e.OrignAddress, e.OrignAddressV6)
                : e.Location;

            this.AddTrapToList(e.Message, severity, location, e.OrignAddress, e.OrignAddressV6);
        }

        /// <summary>
        /// Only the LogToFile property is handled. Turning it on opens the file at LogFilePath and
        /// writes the header. If that fails, the setting is switched back off so AddTrapToList does
        /// not write to a file that is not open.
        /// </summary>
        private void SettingsPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("LogToFile"))
            {
                if (m_settings.LogToFile)
                {

                    bool val;
                    val = m_outFileWriter.OpenFile(m_settings.LogFilePath, GetHeader(DELIMETER), false);

                    if (val == false)
                    {
                        m_settings.LogToFile = false;
                        return;
                    }
                    else
                    {
                        m_trapLog.Clear();
                    }
                }
                else
                {
                    // Turning logging off clears the shared line builder and then closes the
                    // output file.
                    if (m_trapLog != null && m_trapLog.Length > 0)
                    {
                        m_trapLog.Clear();
                    }
                    m_outFileWriter.CloseFile();
                }
            }
        }

        /// <summary>
        /// Detaches the trap handler before clearing the catcher so no trap arrives mid-teardown.
        /// The provider is also dropped, so the manager cannot open another catcher afterwards.
        /// </summary>
        private void CloseSnmpCatcher()
        {
            try
            {
                if (_trapCatcher != null)
                {
                    _trapCatcher.RecievedTrapMesage -= this.RecievedTrapHandler;
                    _trapCatcher.ClearTrapCatcher();
                    _trapCatcher = null;
                }

                _trapCatcherProvider = null;

                if (m_outFileWriter != null)
                {
                    m_outFileWriter.CloseFile();
                }
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion private members

        #region internal members

        /// <summary>
        /// Produces the six-column header line (Number, Date &amp; Time, Message, Trap Source, IP
        /// Address, Severity), ending with a newline. It is used both for the live log file and for
        /// SaveToFile.
        /// </summary>
        internal static string GetHeader(string delimeter = "\t")
        {
            StringBuilder builder = new StringBuilder();
            builder.Append("Number");
            builder.Append(delimeter);
            builder.Append("Date & Time");
            builder.Append(delimeter);
            builder.Append("Message");
            builder.Append(delimeter);
            builder.Append("Trap Source");
            builder.Append(delimeter);
            builder.Append("IP Address");
            builder.Append(delimeter);
            builder.Append("Severity");
            builder.Append(Environment.NewLine);
            return builder.ToString();
        }

        #endregion internal members

        #region members inteface IMpTrapCollection impl

        public int Counter { get; private set; }
        /// <summary>
        /// Upper bound on the event buffer, enforced in AddTrapToList.
        /// </summary>
        private const int MAX_TRAP_COUNT = 5000;

        /// <summary>
        /// While IsBusy is true, events are dropped rather than queued. The "(Local)" and
        /// "(Remote)" markers are removed from the text before it is stored.
        /// </summary>
        public void AddTrapToList(string trapText, eTrapType severity, string location,
                string senderIp = "", string senderIpV6 = "")
        {
            if (IsBusy)
            {
                return;
            }

            if (trapText.Contains("(Local)"))
            {
                trapText = trapText.Replace("(Local)", string.Empty);
            }

            if (trapText.Contains("(Remote)"))
            {
                trapText = trapText.Replace("(Remote)", string.Empty);
            }

            string index;
            string dateTime;
            string trapMsg;
            string trapLocation;
            string ip;
            string ipV6;
            eTrapType severityLevel;

            lock (_lockObj)
            {
                // When the buffer reaches 5000 entries, the 20 oldest are removed before the new
                // one is added, so the count goes 5000 to 4980 to 4981.
                if (m_trapsBuffer.Count >= MAX_TRAP_COUNT)
                {
                    for (int i = 0; i < Math.Min(20, MAX_TRAP_COUNT); i++)
                    {
                        m_trapsBuffer.Remove(m_trapsBuffer.First());
                    }
                }

                // Index is Counter zero-padded to six digits (42 becomes "000042"), and Source
                // falls back to "ODU" when the location is null or empty. The chained assignments
                // copy each value into locals so the file and trace output below repeat exactly
                // what was stored.
                m_trapsBuffer.Add(new CEventLog
                {
                    Index = index = string.Format("{0:d6}", Counter),
                    DateTime = dateTime = DateTime.Now.ToString(),
                    Message = trapMsg = trapText,
                    Severity = severityLevel = severity,
                    Source = trapLocation = (string.IsNullOrEmpty(location) ? "ODU" : location),
                    Ip = ip = senderIp,
                    IpV6 = ipV6 = senderIpV6
                });

                // Counter keeps growing when old entries are trimmed; only Clear resets it.
                Counter += 1;
            }

            //Log To File
            lock (_lockObj)
            if (m_settings.LogToFile)
            {
                //for savings resource will use only one string builder for trap log
                m_trapLog.Clear();
                // A file line holds index, date, message, location, IPv4, IPv6 and severity, each
                // followed by a tab, and then a newline. Building it under _lockObj keeps
                // concurrent traps from interleaving in the shared builder.
                m_trapLog.Append(index);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(dateTime);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(trapMsg);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(trapLocation);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(ip);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(ipV6);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(severityLevel);
                m_trapLog.Append(DELIMETER);
                m_trapLog.Append(Environment.NewLine);
               m_outFileWriter.WriteToFile(m_trapLog.ToString());
            }

            // A multi-line description of the stored event goes to System.Diagnostics.Trace only
            // when DebugTrace is set.
            if (DebugTrace)
            {
                StringBuilder strBuild = new StringBuilder();
                strBuild.Append("New trap added: ");
                strBuild.Append(trapMsg);
                strBuild.Append("\r\n").Append(" Index: ");
                strBuild.Append(index);
                strBuild.Append("\r\n Sender IP: ");
                strBuild.Append(ip);
                strBuild.Append("\r\n Sender IPV6: ");
                strBuild.Append(ipV6);
                strBuild.Append("\r\n Severity: ");
                strBuild.Append(severityLevel);
                strBuild.Append("\r\n Location: ");
                strBuild.Append(trapLocation);
                System.Diagnostics.Trace.WriteLine(strBuild.ToString());
            }
        }

        /// <summary>
        /// Internal events use the frmLoggerMsg_Internal resource text as both location and sender
        /// IPv4 and leave IPv6 empty.
        /// </summary>
        public void AddInternalTrapToList(string trapText, eTrapType severity)
        {
            this.AddTrapToList(trapText, severity, WmuxCommonCS.GlobalResource.frmLoggerMsg_Internal, WmuxCommonCS.GlobalResource.frmLoggerMsg_Internal, "");
        }

        /// <summary>
        /// Returns the live buffer itself, so callers see trimming, additions and Clear as they
        /// happen.
        /// </summary>
        public Collection<IEventLog> EventLogs => m_trapsBuffer;

        /// <summary>
        /// Passes the SNMP credentials to the open catcher. When no catcher is open, the call does
        /// nothing.
        /// </summary>
        public void UpdateTrapService(string user, string password, string authProtocol, string privProtocol)
        {
            if (_trapCatcher != null)
            {
                _trapCatcher.UpdateTrapService(user, password, authProtocol, privProtocol);
            }
        }

        /// <summary>
        /// Saves trap info from MPT device
        /// </summary>
        public void SaveToFile()
        {
            // Nothing is written if the dialog is cancelled, the chosen name is empty or the
            // buffer has no events.
            StreamWriter trapLog = null;
            try
            {
                //"Browse folder for save Event log data"
                var saveFile = new Microsoft.Win32.SaveFileDialog();
                var fileName = "EventLogData";

                saveFile.Title = WindowName;
                saveFile.CheckFileExists = false;
                saveFile.Filter = REPORT_FILTER;
                saveFile.FileName = GlobalMethods.SanitizeFilename(fileName, "_");
                saveFile.DefaultExt = REPORT_FILE_EXTENSION;
                saveFile.AddExtension = true;
                saveFile.InitialDirectory =
                    Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                saveFile.RestoreDirectory = true;


                bool? hasBeenSaved = saveFile.ShowDialog();
                if (hasBeenSaved != true ||
                    EventLogs.Count == 0)
                    return;

                if (saveFile.FileName.Equals(""))
                    return;

                Path.GetDirectoryName(saveFile.FileName);

                trapLog = new StreamWriter(saveFile.FileName);
                trapLog.Write(GetHeader(DELIMETER));

                // Sorts a copy rather than the live buffer, ordering by the Index string.
                // Zero-padding keeps that order numeric up to six digits, for example "000009"
                // before "000010".
                var eventLogsClone = new List<IEventLog>(EventLogs);
                eventLogsClone.Sort((IEventLog a, IEventLog b) =>
                {
                    return a.Index.CompareTo(b.Index);
                });

                foreach (var eventLog in eventLogsClone)
                {
                    var strBuild = new StringBuilder();
                    strBuild.Append(eventLog.Index);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.DateTime);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.Message);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.Source);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.Ip);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.IpV6);
                    strBuild.Append(DELIMETER);
                    strBuild.Append(eventLog.Severity);
                    strBuild.Append(Environment.NewLine);

                    trapLog.Write(strBuild.ToString());
                }

                // After the file is written, the process working directory is set to C:\.
                Directory.SetCurrentDirectory("C:\\"); //Standard path for windows 
            }
            catch (Exception ex)
            {
                // Failures are only logged. The finally block closes the writer whether or not
                // writing succeeded.
                addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                if (trapLog != null)
                {
                    trapLog.Close();
                }
            }
        }

        /// <summary>
        /// Clear grid
        /// </summary>    
        public void Clear()
        {
            // Empties the buffer and restarts numbering at 1 without taking _lockObj.
            m_trapsBuffer.Clear();
            Counter = 1;
        }

        /// <summary>
        /// pass flag to determine debug mode
        /// </summary>
        private bool DebugTrace { get; set; }

        public string WindowName { get; set; }

        /// <summary>
        /// Writable from outside but readable only here; it gates AddTrapToList.
        /// </summary>
        public bool IsBusy
        {
            private get;
            set;
        }

        #endregion members inteface IMpTrapCollection impl

        #region members inteface IDisposable impl

        public void Dispose()
        {
            this.RemoveEvents();
            CloseSnmpCatcher();
        }

        #endregion members inteface IDisposable impl

        #region helpers

        /// <summary>
        /// Requests the service catcher for _prefix and starts it on _trapPort. The trap handler is
        /// attached only after StartServer succeeds, so a catcher that fails to start may be left
        /// in _trapCatcher without a handler.
        /// </summary>
        private bool OpenSnmpServiceCatcher()
        {
            try
            {
                _trapCatcher = _trapCatcherProvider.GetInstanceTrapCatcherService(_prefix);

                if (_trapCatcher == null)
                    return false;

                if (!_trapCatcher.StartServer(_trapPort)) // default port : 162
                    return false;

                _trapCatcher.RecievedTrapMesage += this.RecievedTrapHandler;
                return true;
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Same sequence as OpenSnmpServiceCatcher but with the Dart catcher, run from the worker
        /// completion handler.
        /// </summary>
        private bool OpenDartSnmpCatcher()
        {
            try
            {
                // Clears the service catcher left by the worker's attempt, if that attempt
                // created one.
                _trapCatcher?.ClearTrapCatcher();
                _trapCatcher = _trapCatcherProvider.GetInstanceTrapCatcherDart(_prefix);

                if (_trapCatcher == null)
                    return false;

                if (!_trapCatcher.StartServer(_trapPort)) // default port : 162
                    return false;

                _trapCatcher.RecievedTrapMesage += this.RecievedTrapHandler;
                return true;
            }
            catch (Exception ex)
            {
                addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Attaches the worker and settings handlers; RemoveEvents detaches the same set.
        /// </summary>
        private void AddEvents()
        {
            if (m_worker != null)
            {
                m_worker.DoWork += this.OpenSnmpServiceCatcherWorker;
                m_worker.RunWorkerCompleted += this.OpenDartSnmpCatcherWorker;
            }

            if (m_settings != null)
            {
                m_settings.PropertyChanged += this.SettingsPropertyChanged;
            }
        }

        private void RemoveEvents()
        {
            if (m_worker != null)
            {
                m_worker.DoWork -= this.OpenSnmpServiceCatcherWorker;
                m_worker.RunWorkerCompleted -= this.OpenDartSnmpCatcherWorker;
            }

            if (m_settings != null)
            {
                m_settings.PropertyChanged -= this.SettingsPropertyChanged;
            }
        }

        #endregion helpers

        #region DataMembers

        /// <summary>
        /// Buffer for events (events, output variables and traps)
        /// </summary>
        private readonly ObservableCollection<IEventLog> m_trapsBuffer;
        private IRuntimeSettings m_settings;
        private IUserDataLayer _dataLayer;
        private IOutFile m_outFileWriter;
        private StringBuilder m_trapLog;

        private BackgroundWorker m_worker;

        #endregion DataMembers
        /// <summary>
        /// Guards m_trapsBuffer, Counter and m_trapLog in AddTrapToList.
        /// </summary>
        private readonly object _lockObj = new object();
        private int _trapPort = -1;
        private readonly string _prefix;
    }

    /// <summary>
    /// Result true means no fallback is needed; a non-empty Message is shown as an internal Info
    /// event.
    /// </summary>
    internal class WorkerResult
    {
        internal bool Result { get; private set; }
        internal string Message { get; private set; }

        internal WorkerResult(bool result, string message = "")
        {
            this.Result = result;
            this.Message = message;
        }
    }


}
