/*
 * Collects one hour of KPI data from a list of units. StartKpiProcess decrypts an encrypted device
 * list to a temporary JSON file, loads it, deletes the file and passes the result to
 * SnmpcDataKPICallBack. That method asks the upgrade provider for one SNMP device per entry. A
 * unit that cannot be created or is invalid gets zero-hour files at once; the rest are tracked
 * through three device events that update sets shared under _kpiLock. When the last tracked unit
 * is finished, its callback writes the aggregate files. InitManager must run before
 * SnmpcDataKPICallBack, because it sets _swuProvider.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALCommon;
using WmuxDALCommon.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxDALIntefaces.RW_Tools;

namespace RW_ToolsDALImpl
{
    class KpiManager : IKpiManager
    {
        /// <summary>
        /// Set by InitManager and cleared by Cleanup.
        /// </summary>
        private ISoftwareUpgradeProvider _swuProvider;
        /// <summary>
        /// Guards _kpiDevices, _kpiFinished and _kpiStarted, which the device event handlers read
        /// and update.
        /// </summary>
        private readonly object _kpiLock = new object();
        /// <summary>
        /// Only the units that were created and valid; the aggregate waits for exactly this many.
        /// </summary>
        private List<ISnmpBasedDeviceForSwu> _kpiDevices;
        /// <summary>
        /// Units whose KPI work has ended, with or without success; a HashSet makes a repeated
        /// event for the same unit count once.
        /// </summary>
        private HashSet<IDeviceForSwu> _kpiFinished;
        /// <summary>
        /// Units that passed initialization, so their KPI stage writes their files itself.
        /// </summary>
        private HashSet<IDeviceForSwu> _kpiStarted;
        /// <summary>
        /// One timestamp shared by every file of the run, so each unit writes into the same hour.
        /// </summary>
        private DateTime _kpiTime;

        #region public methods

        public void StartKpiProcess()
        {
            // Called outside the try, so a failure to resolve the provider reaches the caller
            // instead of the log.
            InitManager();
            try
            {
                var inPath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.kpi";
                var outPath = GlobalConsts.NmsTempFolderRnmsPath + "outapi.json";

                if (!System.IO.File.Exists(inPath))
                {
                    ErrorLogger.addToLog("missing devices file for backup", "StartLoggingProcess", LogLevel.Error);
                    return;
                }
                // The decrypted plaintext lands in outPath, using the key read from the "mdapi"
                // app setting.
                DesCrypto.DecryptFile(inPath, outPath, GlobalMethods.GetAppSettingsKey("mdapi"));

                if (System.IO.File.Exists(outPath))
                {
                    ApiParams param;
                    try
                    {
                        param = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IApiHelper>().LoadJson(outPath);
                    }
                    finally
                    {
                        // Runs even if LoadJson throws, so the decrypted list with its credentials
                        // does not stay on disk.
                        System.IO.File.Delete(outPath);
                    }
                    SnmpcDataKPICallBack(param);
                }
                else
                {
                    ErrorLogger.addToLog("missing decrypted file for backup", "StartLoggingProcess", LogLevel.Error);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Collects this hour's KPIs of the units in apiParams: each unit is read over SNMP (its
        /// interval counters, WmuxDALCommon's KPI stage) into its day, month and year files under
        /// KpiSettings.PathOutputFolder; a unit that cannot be reached gets its files with the hour
        /// left at zero. When every unit is done, the aggregate files take the units' average.
        /// </summary>
        internal void SnmpcDataKPICallBack(ApiParams apiParams)
        {
            // A missing or empty list returns here and leaves the previous run's sets untouched.
            if (apiParams == null || apiParams.DevicesAccess == null || apiParams.DevicesAccess.Length == 0)
            {
                ErrorLogger.addToLog("no devices for KPI collection", "SnmpcDataKPICallBack", LogLevel.Error);
                return;
            }

            _kpiTime = DateTime.Now;
            var devices = new List<ISnmpBasedDeviceForSwu>();
            foreach (var item in apiParams.DevicesAccess)
            {
                IDeviceForSwu device = null;
                try
                {
                    // If creation throws, device stays null and the entry takes the not-available
                    // branch below.
                    device = _swuProvider.CreateDeviceForSwu(item.Ip, item.WriteCommunity, item.AuthUsername, item.AuthPassword,
                        GlobalMethods.GetSnmpMode(item.Protocol), "0", GlobalConsts.eCommunityType.eRead, false,
                        BLMethods.GetProjectType(item.DeviceType), GlobalMethods.GetAuthMode(item.AuthType), GlobalMethods.GetPrivacyMode(item.EncryptType));
                }
                catch (Exception e)
                {
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                }

                var snmpDevice = device as ISnmpBasedDeviceForSwu;
                // A failed creation, a non-SNMP device or an invalid one gets zero-hour files and
                // is not counted.
                if (snmpDevice == null || !snmpDevice.IsValid)
                {
                    SwuSnmpBasedDeviceBaseHelper.UpdateKpiFilesForNotAvailableDevices(item.Ip, _kpiTime);
                    continue;
                }
                devices.Add(snmpDevice);
            }

            // The sets are replaced before any handler is attached, so no callback sees the
            // previous run's sets.
            lock (_kpiLock)
            {
                _kpiDevices = devices;
                _kpiFinished = new HashSet<IDeviceForSwu>();
                _kpiStarted = new HashSet<IDeviceForSwu>();
            }
            // With no valid unit, no aggregate is written and no completion is logged.
            if (devices.Count == 0)
            {
                return;
            }

            foreach (var device in devices)
            {
                device.FinishInitialization += DeviceFinishedInitForKpi;
                device.FinishKpiProcess += DeviceFinishedKpi;
                device.FinishDueToConnectivityProblem += DeviceUnreachableForKpi;
                Dispatch.OnUiThread(() => _swuProvider.DevicesForSwu.Add(device));
            }
        }

        /// <summary>The unit answered its identification: its KPI counters are read next.</summary>
        private void DeviceFinishedInitForKpi(IDeviceForSwu device)
        {
            // Detached so that a repeated initialization event does not start the KPI read twice.
            device.FinishInitialization -= DeviceFinishedInitForKpi;
            lock (_kpiLock)
            {
                // Recorded before InitForKpi, so a later connectivity failure knows the KPI stage
                // owns this unit's files.
                _kpiStarted.Add(device);
            }
            device.InitForKpi();
        }

        /// <summary>
        /// A unit that did not answer: if its identification failed, its files are written here with
        /// the hour at zero (a failed KPI read writes them itself).
        /// </summary>
        private void DeviceUnreachableForKpi(IDeviceForSwu device)
        {
            bool started;
            lock (_kpiLock)
            {
                started = _kpiStarted.Contains(device);
            }
            // Not started means identification failed, so nothing has written this unit's files
            // yet.
            if (!started)
            {
                SwuSnmpBasedDeviceBaseHelper.UpdateKpiFilesForNotAvailableDevices(device.IpAddress, _kpiTime);
            }
            // The unreachable unit still counts toward completion.
            DeviceFinishedKpi(device);
        }

        /// <summary>One unit's KPI files are written (or it could not be reached); the last one writes the aggregate.</summary>
        private void DeviceFinishedKpi(IDeviceForSwu device)
        {
            List<IKpiData> kpiData = null;
            lock (_kpiLock)
            {
                // The set is null before any run; Add returns false for a second event from the
                // same unit, e.g. a KPI finish followed by a connectivity failure.
                if (_kpiFinished == null || !_kpiFinished.Add(device))
                {
                    return;
                }
                // Example: with 3 tracked units, the first two distinct finishes return here and
                // the third goes on to the aggregate.
                if (_kpiFinished.Count < _kpiDevices.Count)
                {
                    return;
                }
                // Snapshot taken under the lock; the files are written outside it.
                kpiData = _kpiDevices.Where(d => d.KpiData != null).Select(d => d.KpiData).ToList();
            }

            device.FinishInitialization -= DeviceFinishedInitForKpi;
            // The aggregate is skipped when no unit produced KpiData.
            if (kpiData.Count > 0)
            {
                SwuSnmpBasedDeviceBaseHelper.UpdateAggregateKpiFiles(kpiData, _kpiTime);
            }
            // The count includes units that finished through a connectivity failure.
            ErrorLogger.addToLog(string.Format("KPI collection of {0} devices finished", _kpiDevices.Count), "SnmpcDataKPICallBack", LogLevel.Info);
        }

        internal void InitManager()
        {
            _swuProvider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
        }

        #endregion

        public void Cleanup()
        {
            if (_swuProvider != null)
            {
                _swuProvider.CleanUp();
                _swuProvider = null;
            }
        }
    }
}
