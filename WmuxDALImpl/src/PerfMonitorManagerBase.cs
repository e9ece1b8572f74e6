/*
 * Reads and writes a device's performance-monitoring data and alarm thresholds through
 * asynchronous interrupt requests, and formats the rows it reads as delimited text for export. The
 * selected Interval and MonitorSite decide which interrupt GetRawData sends, and CurrentIndex is
 * passed with every request. Derived classes override these, the threshold attribute names and the
 * target Device. GetRawData requests thresholds and only then the table, storing them in
 * Thresholds and RawData. For the Current interval it also builds up rows in CurrenDatatList,
 * newest first. SaveToFile, GetFullRawDataTable and the monitoring methods all work from those
 * stored results, so they reflect the latest read.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxDALCommon.Converters;

namespace WmuxDALImpl
{
    /// <summary>
    /// Derived classes supply CreateAvailablePmOptions and GetTitleProvider, and must assign
    /// CurrenDatatList before any read or ClearData, because the code here uses it without a null
    /// check.
    /// </summary>
    public abstract class PerfMonitorManagerBase : LogoFX.Data.Model, IPerfMonitorManager
    {
        #region Fields
        /// <summary>
        /// The unit this manager was built for, never reassigned here. GetFileName, the BTS check
        /// in SaveToFile and derived classes read it.
        /// </summary>
        protected IDevice _device;
        /// <summary>
        /// Backs Device, the unit every request goes to; derived classes may switch it away from
        /// _device.
        /// </summary>
        protected IDevice _currentDevice;
        protected PerfMonSite _monitorSite;
        /// <summary>
        /// The site whose Current rows CurrenDatatList holds; GetRawData clears the list when
        /// MonitorSite no longer matches it.
        /// </summary>
        private PerfMonSite _currentMonitorSite;
        protected PmInterval _interval;
        private bool _clearRequired;

        #endregion Fields


        #region Abstract

        /// <summary>
        /// Called from the base constructor, so it runs before any derived constructor body; only
        /// _device and Device are set at that point.
        /// </summary>
        protected abstract void CreateAvailablePmOptions();
        public abstract IPmTitleProvider GetTitleProvider();

        #endregion Abstract

        #region Public

        /// <summary>
        /// Changing Interval changes PerfMonInterrupt and so which table the next GetRawData reads.
        /// </summary>
        public PmInterval Interval
        {
            get { return _interval; }
            set
            {
                _interval = value;
                OnPropertyChanged(() => Interval);
            }
        }

        public virtual PerfMonSite MonitorSite
        {
            get { return _monitorSite; }
            set
            {
                _monitorSite = value;
                OnPropertyChanged(() => MonitorSite);
            }
        }

        /// <summary>
        /// Unlike Interval and MonitorSite, this setter raises no PropertyChanged.
        /// </summary>
        public IDevice Device
        {
            get { return _currentDevice; }
            set
            {
                _currentDevice = value;
            }
        }

        /// <summary>
        /// Table from the last successful GetRawData, cast from the response without a type check.
        /// </summary>
        internal ITableDataList<IPerformanceData> RawData { get; set; }
        
        /// <summary>
        /// Current-interval rows built up across reads, newest at index 0; emptied by any
        /// non-Current read, a site change or ClearData.
        /// </summary>
        internal ITableDataList<IPerformanceData> CurrenDatatList { get; set; }

        /// <summary>
        /// Last thresholds read by GetThresholds or GetRawData. IsThresholdsDirty compares against
        /// it and SaveToFile builds its title from it, so it must be loaded before either runs.
        /// </summary>
        public IThresholds Thresholds { get; set; }

        public virtual bool ConnectedDirectly
        {
            get { return true; }
        }

        public virtual BLConsts.eMPBLInterrupts PerfMonInterrupt
        {
            get
            {
                switch (Interval)
                {
                        case PmInterval.OverallNow:
                            switch (MonitorSite)
                            {
                                case PerfMonSite.RfSystemIn:
                                case PerfMonSite.RfSystemOut:
                                case PerfMonSite.RfCpeIn:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_OVERALL_I;
                                case PerfMonSite.EthernetCpeIn:
                                case PerfMonSite.EthernetNetworkIn:
                                case PerfMonSite.EthernetNetworkIn2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_OVERALL_III;
                                case PerfMonSite.EthernetCpeOut:
                                case PerfMonSite.EthernetNetworkOut2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_OVERALL_V;
                            }
                            break;
                        case PmInterval.Daily:
                            switch (MonitorSite)
                            {
                                case PerfMonSite.RfSystemIn:
                                case PerfMonSite.RfSystemOut:
                                case PerfMonSite.RfCpeIn:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_DAILY_I;
                                case PerfMonSite.EthernetCpeIn:
                                case PerfMonSite.EthernetNetworkIn:
                                case PerfMonSite.EthernetNetworkIn2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_DAILY_III;
                                case PerfMonSite.EthernetCpeOut:
                                case PerfMonSite.EthernetNetworkOut2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_DAILY_IV;

                            }
                            break;
                        case PmInterval.Current:
                            switch (MonitorSite)
                            {
                                case PerfMonSite.RfSystemIn:
                                case PerfMonSite.RfSystemOut:
                                case PerfMonSite.RfCpeIn:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_I;
                                case PerfMonSite.EthernetCpeIn:
                                case PerfMonSite.EthernetNetworkIn:
                                case PerfMonSite.EthernetNetworkIn2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_III;
                                case PerfMonSite.EthernetCpeOut:
                                case PerfMonSite.EthernetNetworkOut2:
                                    return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_V;
                            }
                            break;
                }
                return BLConsts.eMPBLInterrupts.GETPERFMONDATA_PC_I;
            }
        }

        public virtual BLConsts.eMPBLInterrupts ThresholdsInterrupt
        {
            get
            {
                return BLConsts.eMPBLInterrupts.GETPERFMONDATA_II_THRSHLD;
            }
        }

        /// <summary>
        /// The attribute names below are where IsThresholdsDirty writes each changed threshold;
        /// they are virtual so a derived class can choose other names.
        /// </summary>
        public virtual String PerfMonTxThresh
        {
            get
            {
                return MibAttributes.PerfMonTxThresh;
            }
        }

        public virtual String PerfMonRxThresh1
        {
            get
            {
                return MibAttributes.PerfMonRxThresh1;
            }
        }

        public virtual String PerfMonRxThresh2
        {
            get
            {
                return MibAttributes.PerfMonRxThresh2;
            }
        }

        public virtual String PerfMonBBERThresh
        {
            get
            {
                return MibAttributes.PerfMonBBERThresh;
            }
        }

        public virtual String PerfMonEthCapacityThreshKbps
        {
            get
            {
                return MibAttributes.PerfMonEthCapacityThreshKbps;
            }
        }

        public virtual String PerfMonHighTrafficThreshKbps
        {
            get
            {
                return MibAttributes.PerfMonHighTrafficThreshKbps;
            }
        }

        /// <summary>
        /// Filled by CreateAvailablePmOptions during construction.
        /// </summary>
        public List<PerfMonSite> AvailablePmOptions { get; protected set;}
        
        protected PerfMonitorManagerBase(IDevice device)
        {
            _device = device;
            Device = _device;
            CreateAvailablePmOptions();
        }

        /// <summary>
        /// Get the current threshholds
        /// </summary>
        /// <param name="callback"></param>
        /// <returns>Thresholds</returns>
        public virtual void GetThresholds(ResultCallback<IThresholds> callback)
        {
            // With no Device the callback is never invoked.
            if (Device != null)
            {
                Device.GetDataRequest(ThresholdsInterrupt,
                                          e =>
                                          {
                                              // A missing response or an error reaches the caller
                                              // as a null result, and Thresholds keeps its old
                                              // value.
                                              if (e == null || e.Responce == null || e.Error != null)
                                              {
                                                  
                                                  Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                                                  callback.Invoke(new AsyncResponceEventArgs<IThresholds>(null));
                                                  return;
                                              }
                                              // The as cast yields null when the object is not
                                              // IThresholds; the caller then gets null and
                                              // Thresholds is overwritten with null.
                                              Thresholds = e.Responce.DataObject as IThresholds;
                                              if (Thresholds != null)
                                              {
                                                  // The caller gets a copy, so editing it leaves
                                                  // Thresholds intact as the baseline
                                                  // IsThresholdsDirty compares against.
                                                  callback.Invoke(new AsyncResponceEventArgs<IThresholds>(Thresholds.Clone()));
                                              }
                                              else
                                              {
                                                  callback.Invoke(new AsyncResponceEventArgs<IThresholds>(null));
                                              }
                                          }, CurrentIndex);
            }
        }

        /// <summary>
        /// Check whether the new thresholds differ from the current ones, optionally writing the changed values to the device
        /// </summary>
        /// <param name="newIThresholds"></param>
        /// <param name="setRequired"></param>
        /// <returns>bool</returns>
        public virtual bool IsThresholdsDirty(IThresholds newIThresholds, bool setRequired = false)
        {
            // isDirtyRet starts true and is ANDed with the constant false for each changed field.
            // It turns false once any field differs, and the method then returns true. With no
            // change it stays true and the result is false.
            const bool isDirty = false;
            bool isDirtyRet = true;
            // Non-zero indexes are shifted by 100 for attribute writes, so CurrentIndex 3 writes
            // at 103 while 0 stays 0; reads use CurrentIndex unshifted.
            var index = CurrentIndex > 0 ? CurrentIndex + 100 : CurrentIndex;

            // Null or empty new values are skipped, so a blank field never counts as a change or
            // gets written. Thresholds must be non-null here, or the comparison throws.
            if (!String.IsNullOrEmpty(newIThresholds.BberThresh) && !Thresholds.BberThresh.Equals(newIThresholds.BberThresh))
            {
                // Each write goes out as soon as its difference is found, one attribute at a time.
                if (setRequired) Device.SetAttributeData(PerfMonBBERThresh, newIThresholds.BberThresh, index);
                isDirtyRet &= isDirty;
            }
            if (!String.IsNullOrEmpty(newIThresholds.CapacityThresh) && !Thresholds.CapacityThresh.Equals(newIThresholds.CapacityThresh))
            {
                if (setRequired) Device.SetAttributeData(PerfMonEthCapacityThreshKbps, newIThresholds.CapacityThresh, index);
                isDirtyRet &= isDirty;
            }
            if (!String.IsNullOrEmpty(newIThresholds.RslThresh_1) && !Thresholds.RslThresh_1.Equals(newIThresholds.RslThresh_1))
            {
                if (setRequired) Device.SetAttributeData(PerfMonRxThresh1, newIThresholds.RslThresh_1, index);
                isDirtyRet &= isDirty;
            }
            if (!String.IsNullOrEmpty(newIThresholds.RslThresh_2) && !Thresholds.RslThresh_2.Equals(newIThresholds.RslThresh_2))
            {
                if (setRequired) Device.SetAttributeData(PerfMonRxThresh2, newIThresholds.RslThresh_2, index);
                isDirtyRet &= isDirty;
            }
            if (!String.IsNullOrEmpty(newIThresholds.TrafficThresh) && !Thresholds.TrafficThresh.Equals(newIThresholds.TrafficThresh))
            {
                if (setRequired) Device.SetAttributeData(PerfMonHighTrafficThreshKbps, newIThresholds.TrafficThresh, index);
                isDirtyRet &= isDirty;
            }
            if (!String.IsNullOrEmpty(newIThresholds.TslThresh) && !Thresholds.TslThresh.Equals(newIThresholds.TslThresh))
            {
                if (setRequired) Device.SetAttributeData(PerfMonTxThresh, newIThresholds.TslThresh, index);
                isDirtyRet &= isDirty;
            }

            return !isDirtyRet;
        }

        public virtual void SetThresholds(IThresholds newThreasholds, ResultCallback<IUIResponse> callback)
        {
            // With setRequired true, IsThresholdsDirty writes every changed attribute first; the
            // set interrupt is sent only when at least one value changed.
            if(IsThresholdsDirty(newThreasholds, true))
            {
                Device.SetDataRequest(BLConsts.eMPBLInterrupts.SETPERFMONDATA_THRSHLD,
                                      e =>
                                          {
                                          }
                    );
            }
        }

        /// <summary>
        /// Get the current raw data from the master page
        /// </summary>
        /// <param name="callback"></param>
        /// <returns>ITableDataList<PerformanceData></returns>
        public virtual void GetRawData(ResultCallback<ITableDataList<IPerformanceData>> callback)
        {
            _clearRequired = (Interval != PmInterval.Current);
            if (Device != null)
            {
                // Thresholds are requested first, and the table only from inside their callback,
                // so the title data matches the rows. A failure at either step gives the caller a
                // null result.
                Device.GetDataRequest(ThresholdsInterrupt,
                                          thrsh =>
                                          {
                                              if (thrsh == null || thrsh.Error != null || thrsh.Responce == null)
                                              {
                                                  
                                                  Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                                                  callback.Invoke(new AsyncResponceEventArgs<ITableDataList<IPerformanceData>>(null));
                                                  return;
                                              }
                                              // Unlike in GetThresholds, this cast throws if the
                                              // object is not IThresholds.
                                              Thresholds = (IThresholds)thrsh.Responce.DataObject;
                                              Device.GetDataRequest(PerfMonInterrupt,
                                                  pm =>
                                                  {
                                                      if (pm == null || pm.Error != null || pm.Responce == null)
                                                      {
                                                          
                                                          Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                                                          callback.Invoke(new AsyncResponceEventArgs<ITableDataList<IPerformanceData>>(null));
                                                          return;
                                                      }
                                                      RawData = (ITableDataList<IPerformanceData>)pm.Responce.DataObject;
                                                      if (Interval == PmInterval.Current)
                                                      {
                                                          // Switching sites discards the previous site's rows
                                                          // before the new one's first row is added.
                                                          if (_currentMonitorSite != _monitorSite)
                                                          {
                                                              _currentMonitorSite = _monitorSite;
                                                              CurrenDatatList.Clear();
                                                          }
                                                          // A unit without a current record answers an empty table: no row is added.
                                                          if (RawData.Count > 0)
                                                          {
                                                              // RawData[0] is the newest current record. Inserting
                                                              // at 0 keeps the list newest first, so after three
                                                              // reads it holds the third, second and first record
                                                              // in that order.
                                                              if (CurrenDatatList.Count == 0) CurrenDatatList.Add(RawData[0]);
                                                              else CurrenDatatList.Insert(0, RawData[0]);
                                                          }
                                                          // The caller receives the live list, not a copy.
                                                          callback.Invoke(new AsyncResponceEventArgs<ITableDataList<IPerformanceData>>(CurrenDatatList));
                                                      }
                                                      else
                                                      {
                                                          // Any non-Current read empties the built-up list, so
                                                          // a later return to Current starts a fresh history.
                                                          CurrenDatatList.Clear();
                                                          callback.Invoke(new AsyncResponceEventArgs<ITableDataList<IPerformanceData>>(RawData));
                                                      }
                                                  }, CurrentIndex);
                                          }, CurrentIndex);
            }
        }

        /// <summary>
        /// Get the full raw table
        /// </summary>
        /// <param name="callback"></param>
        /// <param name="delimeter"></param>
        /// <returns>string</returns>
        public virtual void GetFullRawDataTable(ResultCallback<StringBuilder> callback, String delimeter = "\t")
        {
            // Reads the three intervals in a fixed chain: OverallNow, Daily, then Current. Each
            // read starts from the previous one's callback because every read reuses RawData and
            // Interval. After each read, SaveToFile(null) renders the stored rows under an
            // interval header. On success Interval is reset to OverallNow after the callback. A
            // failure stops the chain, passes null and leaves Interval at the failing step.
            Interval = PmInterval.OverallNow;
            var table = new StringBuilder();
            GetRawData(interval =>
            {
                if (interval == null || interval.Error != null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<StringBuilder>(null));
                    return;
                }
                table.Append(IntervalToString(Interval)).Append(SaveToFile(null, delimeter));

                Interval = PmInterval.Daily;
                GetRawData(day =>
                {
                    if (day == null || day.Error != null)
                    {
                        callback.Invoke(new AsyncResponceEventArgs<StringBuilder>(null));
                        return;
                    }
                    table.Append(IntervalToString(Interval)).Append(SaveToFile(null, delimeter));

                    // This read also prepends a row to CurrenDatatList, like any Current read.
                    Interval = PmInterval.Current;
                    GetRawData(curr =>
                    {
                        if (curr == null || curr.Error != null)
                        {
                            callback.Invoke(new AsyncResponceEventArgs<StringBuilder>(null));
                            return;
                        }
                        table.Append(IntervalToString(Interval)).Append(SaveToFile(null, delimeter));
                        callback.Invoke(new AsyncResponceEventArgs<StringBuilder>(table));
                        Interval = PmInterval.OverallNow;
                    });
                });
            });
        }

        /// <summary>
        /// OverallNow is labelled "15 Minutes"; an unlisted interval yields a header with an empty
        /// label.
        /// </summary>
        private String IntervalToString(PmInterval interval)
        {
            var str = String.Empty;
            switch (interval)
            {
                case PmInterval.Current:
                    str = "Current";
                    break;
                case PmInterval.OverallNow:
                    str = "15 Minutes";
                    break;
                case PmInterval.Daily:
                    str = "Daily (24 hours)";
                    break;
            }
            return "Interval: " + str + Environment.NewLine;
        }

        /// <summary>
        /// Passed with every device request; derived classes switch to other interrupts when it is
        /// non-zero, and IsThresholdsDirty adds 100 to it.
        /// </summary>
        protected virtual int CurrentIndex
        {
            get { return 0; }
        }


        public virtual void Init()
        {
            Interval = PmInterval.OverallNow;
        }

        public String GetFileName()
        {
            var str = String.Empty;
            var site = new PerfMonSiteEnumToStringConverter();
            switch (Interval)
            {
                case PmInterval.Daily:
                    str = "Daily";
                    break;
                case PmInterval.Current:
                    str = "Current";
                    break;
                case PmInterval.OverallNow:
                    str = "15 Minutes";
                    break;
            }

            // Uses _device, not Device, so the name keeps the constructor unit even when reads go
            // to another unit; Daily gives a name ending in "Daily Report".
            return string.Format("Performance Monitor - {0} - {1} - {2} Report", _device.Name, site.Convert(MonitorSite, null, null, null), str);

        }

        public void ClearData()
        {
            // The next Current read starts a new history; RawData is left untouched.
            CurrenDatatList.Clear();
        }

        /// <summary>
        /// Save to file, or get a file content as a string.
        /// </summary>
        /// <param name="file"></param>
        /// <param name="delimeter"></param>
        /// <returns>StringBuilder</returns>
        public StringBuilder SaveToFile(string file = null, String delimeter = "\t")
        {
            // The title layout depends on whether the constructor unit is a BTS, not on which unit
            // was read.
            bool notBtsDevice = !(_device is IBts);

            var str = new StringBuilder();
            var provider = GetTitleProvider();
            StreamWriter writer = null;
            try
            {
                // The title comes from Thresholds as last read, which GetRawData fetches together
                // with the rows.
                provider.UpdateTitle(Thresholds);
                str.Append(provider.TitleToString(notBtsDevice, delimeter));
                // With no table yet only the title is returned, and no file is written.
                if (RawData == null) return str;
                // A one-row RawData is treated as a Current read and replaced by the built-up
                // CurrenDatatList; otherwise RawData itself is listed. Null rows are skipped.
                foreach (var data in ((RawData.Count == 1) ? CurrenDatatList : RawData).Where(item => item != null))
                {
                    str.Append(data.ToRawString(delimeter));
                }

                // With a file path the text is also written to that file and the process working
                // directory is then set to C:\; the text is returned either way.
                if (!String.IsNullOrEmpty(file))
                {
                    writer = new StreamWriter(file);
                    writer.Write(str.ToString());
                    Directory.SetCurrentDirectory(@"C:\");

                }

                return str;
            }
            catch (Exception e)
            {
                // Failures are logged and the text built so far is returned; the finally block
                // closes the writer on every path.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return str;
            }
            finally
            {
                if (writer != null) writer.Close();
            }
        }

        #endregion

        #region Monitoring (IPerfMonitorManager)

        /// <summary>
        /// These two flags gate RequestMonitoringData; they are plain fields with no locking.
        /// </summary>
        private bool _isMonitoring;
        private bool _isPaused;

        /// <summary>Raised after each monitoring read of the performance table.</summary>
        public event Action<IPerfMonitorManager> AgrCounterUpdated;

        /// <summary>Starts monitoring and reads the table once.</summary>
        public void StartMonitoringProcess()
        {
            // Clears any earlier pause so this first read is not suppressed.
            _isMonitoring = true;
            _isPaused = false;
            RequestMonitoringData();
        }

        /// <summary>Reads the performance table while monitoring runs and is not paused; AgrCounterUpdated follows a good read.</summary>
        public void RequestMonitoringData()
        {
            // Each call makes at most one read and nothing here schedules the next, so the caller
            // repeats the call.
            if (!_isMonitoring || _isPaused)
                return;
            GetRawData(result =>
            {
                // The callback does not check the flags, so a read sent before StopMonitoring or a
                // pause still raises the event when it completes.
                if (result.Error == null && AgrCounterUpdated != null)
                    AgrCounterUpdated(this);
            });
        }

        /// <summary>true pauses the reads, false resumes them with a read.</summary>
        public void PauseMonitoring(bool isPause)
        {
            _isPaused = isPause;
            // Resuming reads at once, but only while monitoring is still on.
            if (!isPause)
                RequestMonitoringData();
        }

        public void StopMonitoring()
        {
            // Blocks later reads; a read already sent still completes.
            _isMonitoring = false;
        }

        #endregion
    }
}
