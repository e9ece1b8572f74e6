/*
 * Runs one periodic-logging cycle that writes an XML file per unit. The constructor reads the
 * runtime settings, starts syslog when enabled and fixes the cycle's XML path. StartLoggingProcess
 * decrypts the device list to a temporary JSON file, loads it, deletes it and calls
 * InitializeProcess, which puts the upgrade provider in periodic-logging mode and creates a
 * controller. The provider's init event starts the controller for each unit. The controller's
 * inject event builds the unit's inventory and configuration and writes its file at once, and its
 * all-devices event calls WriteXmlFiles to close the cycle and raise OnTaskFinished. _loggedIps,
 * under a lock, records the IPs already written so WriteXmlFiles does not write them again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxCommonCS.Modules.Classes;
using WmuxDALCommon;
using WmuxDALCommon.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxDALIntefaces.RW_Tools;
using BrireNor.Helpers;
using BrireNor.UpgradeTools;
using RW_ToolsDALImpl.Helpers;
using ErrorLogger = WmuxCommonCS.ErrorLogger;

namespace RW_ToolsDALImpl
{
    internal class PeriodicLoggingManager : IPeriodicLoggerManager
    {
        #region fields

        private readonly IRuntimeSettingsSnmpc _settings;
        private ISoftwareUpgradeProvider _swuProvider;
        /// <summary>
        /// Gathers inventory, parses device.ini against the ECS and writes the XML files.
        /// </summary>
        private readonly PeriodicLoggingHelper _pLogginghelper;
        /// <summary>
        /// Null until InitializeProcess and after Cleanup.
        /// </summary>
        private PeriodicLoggingProcessCotroller _controller;
        /// <summary>
        /// Fixed at construction, so every unit of the cycle is written under the same path.
        /// </summary>
        private string _thisCyclePath;
        /// <summary>
        /// IPs whose file was written successfully; both WriteFile and WriteXmlFiles use it, so it
        /// is locked.
        /// </summary>
        private readonly HashSet<string> _loggedIps = new HashSet<string>();
        public event Action OnTaskFinished;

        #endregion
        #region ctr

        public PeriodicLoggingManager()
        {
            _settings = IoC.Get<IRuntimeSettingsSnmpc>();
            // Starts the syslog target used by the SysLogger.Log calls in this class.
            if (_settings.SyslogSettings.EnableSyslogging)
            {
                SysLogger.StartSysLogger(_settings.SyslogSettings.ServerIp, _settings.SyslogSettings.Port);
            }
            _pLogginghelper = new PeriodicLoggingHelper();
            _thisCyclePath = _settings.PeriodicLoggingSettings.GetXmlFullPath();
        }

        #endregion

        #region pub methods

        public void StartLoggingProcess()
        {
            // Called outside the try, so a failure to resolve the provider propagates to the
            // caller.
            InitManager();
            try
            {
                var inPath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup";
                var outPath = GlobalConsts.NmsTempFolderRnmsPath + "outapi.json";

                if (!System.IO.File.Exists(inPath))
                {
                    ErrorLogger.addToLog("missing devices file for backup", "StartLoggingProcess", LogLevel.Error);
                    return;
                }

                // Always true after the check above; decrypts in memory, then writes the plaintext
                // to outPath.
                if (System.IO.File.Exists(inPath))
                {
                    var outputStr = DesCrypto.Decrypt(System.IO.File.ReadAllText(inPath), GlobalMethods.GetAppSettingsKey("mdapi"));
                    System.IO.File.WriteAllText(outPath, outputStr);
                }
                
                if (System.IO.File.Exists(outPath))
                {
                    ApiParams param;
                    try
                    {
                        param = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IApiHelper>().LoadJson(outPath);
                    }
                    finally
                    {
                        // Runs even if LoadJson throws, so the plaintext device list does not stay
                        // on disk.
                        System.IO.File.Delete(outPath);
                    }
                    InitializeProcess(param);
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

        public void Cleanup()
        {
            // Detaches the controller events so the controller can no longer call back into this
            // manager.
            if (_controller != null)
            {
                _controller.OnFinishAllDevices -= WriteXmlFiles;
                _controller.OnInjectPeriodicData -= ControllerOnOnInjectPeriodicData;
                _controller = null;
            }

            if (_swuProvider != null)
            {
                _swuProvider.OnFinishPeriodicLoggingInit -= StartController;
                _swuProvider.OnFinishedDueToConnectivityProblem -= OnOnFinishedDueToConnectivityProblem;
                _swuProvider.CleanUp();
                _swuProvider = null;
            }
        }

        #endregion

        #region private methods

        private void StartController(ISnmpBasedDeviceForSwu device)
        {
            // Does nothing while _controller is null, that is, before InitializeProcess creates it
            // or after Cleanup.
            if (_controller != null)
            {
                _controller.StartProcess(device);
            }
        }

        internal void InitializeProcess(ApiParams apiParams)
        {
            // Handlers are attached before InitDevicesForPeriodicLogging, so events raised while
            // the units load are received.
            _swuProvider.OnFinishPeriodicLoggingInit += StartController;
            _swuProvider.OnFinishedDueToConnectivityProblem += OnOnFinishedDueToConnectivityProblem;
            _swuProvider.InitDevicesForPeriodicLogging(apiParams);
            _controller = new PeriodicLoggingProcessCotroller(_swuProvider);
            _controller.OnFinishAllDevices += WriteXmlFiles;
            _controller.OnInjectPeriodicData += ControllerOnOnInjectPeriodicData;
        }

        internal void InitManager()
        {
            _swuProvider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            _swuProvider.ProviderMode = GlobalConsts.SwuProviderMode.PeriodicalLogging;
        }

        internal void ControllerOnOnInjectPeriodicData(IDeviceForSwu deviceForSwu)
        {
            // The explicit cast throws for a device that is not ISnmpBasedDeviceForSwu, and that
            // exception is not caught here; a null passes through and is logged below.
            InjectPeriodicLoggingData((ISnmpBasedDeviceForSwu)deviceForSwu);
        }

        internal void InjectPeriodicLoggingData(ISnmpBasedDeviceForSwu device)
        {
            try
            {
                if (device == null)
                {
                    ErrorLogger.addToLog("Device is NULL", "InjectPeriodicLoggingData", LogLevel.Error);
                    return;
                }
                ErrorLogger.addToLog(
                    string.Format("Create configuration section based on device.ini file for {0}", device.IpAddress),
                    "InjectPeriodicLoggingData", LogLevel.Info);

                // Replaces any earlier data on the unit; the inventory is read from the unit
                // through the helper.
                device.PeriodicLoggingData = new PeriodicLoggingData()
                {
                    Ip = device.IpAddress,
                    SnmpInventory = _pLogginghelper.AddInventoryData(device),
                };

                string logginResult;
                // Per-unit folder named after the IP with each colon turned into a hyphen, e.g.
                // "fe80::1" becomes "fe80--1".
                var iniPath = SwuProcessHelper.SwuDestinationPath + device.IpAddress.Replace(":", "-") + "\\device.ini";
                device.PeriodicLoggingData.Configuration = _pLogginghelper.ParseAgainstEcs(iniPath, out logginResult);
                ErrorLogger.addToLog(
                    string.Format("Configuration section based on device.ini created for {0}", device.IpAddress),
                    logginResult, LogLevel.Info);
                
                // Written at once; on success the IP joins _loggedIps, so WriteXmlFiles skips it.
                WriteFile(device.IpAddress, new List<IPeriodicLoggingData>() { device.PeriodicLoggingData }, _thisCyclePath);

                // Deleted whether or not the write succeeded, because WriteFile catches its own
                // exceptions.
                if (System.IO.File.Exists(iniPath))
                {
                    System.IO.File.Delete(iniPath);
                }

            }
            catch (Exception e)
            {
                // If this fires after PeriodicLoggingData was set, WriteXmlFiles can still write
                // that data later.
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }

        }


        /// <summary>
        /// Closes the cycle when every unit is done: each unit's XML file is written when its data
        /// arrives (InjectPeriodicLoggingData); a unit whose file is still missing is written now if
        /// it has data, and reported as not logged otherwise.
        /// </summary>
        internal void WriteXmlFiles(List<IDeviceForSwu> devices)
        {
            try
            {
                // A null list counts as empty, and units that are not ISnmpBasedDeviceForSwu are
                // skipped.
                foreach (var device in (devices ?? new List<IDeviceForSwu>()).OfType<ISnmpBasedDeviceForSwu>().ToList())
                {
                    // The lock covers only the check; the write runs outside it.
                    lock (_loggedIps)
                    {
                        if (_loggedIps.Contains(device.IpAddress))
                        {
                            continue;
                        }
                    }
                    // This writes units whose data exists but whose immediate write failed or
                    // never ran.
                    if (device.PeriodicLoggingData != null)
                    {
                        WriteFile(device.IpAddress, new List<IPeriodicLoggingData> { device.PeriodicLoggingData }, _thisCyclePath);
                    }
                    else
                    {
                        ErrorLogger.addToLog(string.Format("Device {0} was not logged", device.IpAddress), "WriteXmlFiles", LogLevel.Error);
                        SysLogger.Log(string.Format("Device {0} logging failed", device.IpAddress), GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.User);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }
            finally
            {
                // Runs even if the loop throws, so the log buffer is flushed and OnTaskFinished is
                // raised every time.
                ErrorLogger.EmptyTheBuffer();
                OnOnTaskFinished();
            }
        }

        internal void WriteFile(string ip, List<IPeriodicLoggingData> hsusPeriodicLoggingDataDict, string thisCyclePath)
        {
            try
            {
                var name = SwuProcessHelper.GetXmlFullName(thisCyclePath, ip);
                // Only a true result records the IP; false is reported as a failure to both logs.
                if (_pLogginghelper.WriteToFile(hsusPeriodicLoggingDataDict, name))
                {
                    lock (_loggedIps)
                    {
                        _loggedIps.Add(ip);
                    }
                    ErrorLogger.addToLog(string.Format("Device {0} successfully logged", ip), "WriteFile", LogLevel.Info);
                    SysLogger.Log(string.Format("Device {0} successfully logged", ip), GlobalConsts.SysLogLevel.Informational, GlobalConsts.SysLogFacility.User);
                }
                else
                {
                    SysLogger.Log(string.Format("Device {0} logging failed", ip), GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.User);
                    ErrorLogger.addToLog(string.Format("Device {0} logging failed", ip), "WriteFile", LogLevel.Info);
                }
            }
            catch (Exception et)
            {
                // Errors from naming or writing the file are logged and not rethrown, so callers
                // go on to the next unit.
                ErrorLogger.addToLog(et.StackTrace, et.Message + "  " + string.Format("Device {0} logging failed", ip));
                SysLogger.Log(string.Format("Device {0} logging failed", ip), GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.User);
            }
        }

        private void OnOnFinishedDueToConnectivityProblem(ISnmpBasedDeviceForSwu device)
        {
            // Only a syslog entry; no file is written here, and WriteXmlFiles reports the unit if
            // it reaches it without data.
            SysLogger.Log(string.Format("Device {0} logging/backing failed due to connectivity problem", device.IpAddress), GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.User);
        }

        #endregion
        protected virtual void OnOnTaskFinished()
        {
            // Copying the delegate to a local keeps a concurrent unsubscribe from making the call
            // hit null.
            var handler = OnTaskFinished;
            if (handler != null) handler();
        }
    }
}
