/*
 * Backs up devices for periodic logging, one thread-pool work item per device. StartProcess starts
 * the security timer and queues DoUpgradeAsYouCan for the given device. That method skips devices
 * that were not reached and backs up the rest with the configured logging mode. It raises
 * OnInjectPeriodicData after each success and, once it has a device, ends in WaitForAll.
 * WaitForAll raises OnFinishAllDevices with the whole DevicesForSwu list once no device there is
 * in process, and it closes the FTP log the constructor opened.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxCommonCS.Modules.Classes;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;
using BrireNor.Helpers;

namespace BrireNor.UpgradeTools
{
    public class PeriodicLoggingProcessCotroller : UpgradeProcessControllerBase
    {
        /// <summary>
        /// Raised by WaitForAll with the full DevicesForSwu list, including devices that were
        /// skipped or failed.
        /// </summary>
        public event Action<List<IDeviceForSwu>> OnFinishAllDevices;
        /// <summary>
        /// Raised through InjectPeriodicData once for each device whose backup succeeded.
        /// </summary>
        public event Action<IDeviceForSwu> OnInjectPeriodicData;

        private readonly IRuntimeSettingsSnmpc _settings;

        public PeriodicLoggingProcessCotroller(ISoftwareUpgradeProvider provider) : base(provider, null)
        {
            _settings = IoC.Get<IRuntimeSettingsSnmpc>();

            // The FTP log opened here is closed only by WaitForAll after the last device, not by
            // Dispose.
            var ftpLoggerService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>()
                 .Service<IFtpLoggerService>();
            ftpLoggerService.OpenLog();
            ftpLoggerService.AddToLog("{0}", "Ftp logger started");

        }

        public void StartProcess(ISnmpBasedDeviceForSwu device)
        {

            SwuProcessHelper.StartSecurityTimer();

            // Each call queues a single device, but the finish event waits for every device in
            // DevicesForSwu, not only the ones queued here.
            ThreadPool.QueueUserWorkItem(DoUpgradeAsYouCan, device);
        }
        
        public void FinishAllDevices(List<IDeviceForSwu> allDevices)
        {
            if (OnFinishAllDevices != null)
            {
                OnFinishAllDevices(allDevices);
            }
        }

        public override void DoUpgradeAsYouCan(object state)
        {
            ISnmpBasedDeviceForSwu device = state as ISnmpBasedDeviceForSwu;

            // This returns before the try, so WaitForAll is not reached for a state that is not an
            // SNMP device.
            if (device == null)
            {
                return;
            }

            try
            {
                var loggingMode = _settings.PeriodicLoggingSettings.GetLoggingMode();

                // A device with IsFinishedSuccessfully false is logged as unreachable and skipped,
                // and the finally block still calls WaitForAll.
                if (!device.IsFinishedSuccessfully)
                {
                    device.IsInProcess = false;
                    ErrorLogger.AddToLog("no connectivity to device {0}", device.IpAddress);
                    return;
                }

                device.IsInProcess = true;
                
                ErrorLogger.addToLog(string.Format("device {0} start backup", device.IpAddress), "DoUpgradeAsYouCan", LogLevel.Debug);

                bool success = PerformBackupDevice(device, loggingMode);

                if (success)
                {
                    ErrorLogger.AddToLog("Device {0} successfully backed up", device.IpAddress);
                    // The error log records every success, but the syslog success entry is skipped
                    // in DecodedAndConfigOnly mode.
                    if (loggingMode != GlobalConsts.PeriodicLoggingMode.DecodedAndConfigOnly)
                        SysLogger.Log(string.Format("Device {0} successfully backed up", device.IpAddress),
                            GlobalConsts.SysLogLevel.Informational, GlobalConsts.SysLogFacility.LocalUse0);

                }
                else
                {
                    // On failure nothing is injected; the device is cleared and both logs record a
                    // missing FTP connection.
                    device.IsInProcess = false;

                    ErrorLogger.AddToLog("No ftp connection to device {0}", device.IpAddress);
                    SysLogger.Log(string.Format("No ftp connection to device {0}", device.IpAddress),
                            GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.LocalUse0);

                    return;
                }
                
                // Handlers run while IsInProcess is still true, so a WaitForAll on another thread
                // cannot raise the finish event before they return.
                InjectPeriodicLoggingData(device);

                device.IsInProcess = false;
            }
            catch (Exception ex)
            {
                device.IsInProcess = false;
                SysLogger.Log(string.Format("Backup could not be performed for device {0}", device.IpAddress), GlobalConsts.SysLogLevel.Error, GlobalConsts.SysLogFacility.LocalUse0);
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                return;
            }
            finally
            {
                // Runs even after an exception; IsInProcess has been cleared by then, so this
                // device does not block the finish event.
                WaitForAll(device);
            }

        }

        private void InjectPeriodicLoggingData(ISnmpBasedDeviceForSwu device)
        {
            InjectPeriodicData(device);
        }


        private bool PerformBackupDevice(ISnmpBasedDeviceForSwu device, GlobalConsts.PeriodicLoggingMode loggingMode)
        {

            // The file path comes from the periodic logging settings and depends only on
            // IpAddress, and the logging mode travels to the helper inside the parameters.
            var backupFullName = _settings.PeriodicLoggingSettings.GetBackupFullPath(device.IpAddress);

            var backUpParam = new BackUpParameters
            {
                FilePath = backupFullName,
                IpAddress = device.IpAddress,
                ProjectType = device.ProjectType,
                ReleaseName = device.Release,
                MacAddress = device.MacAddress,
                BackupVersion = GetBackupVersion(device),
                ProductId = device.ProductId,
                HwVersion = device.HwVersion,
                CurrentBandId = device.CurrentBandId,
                DeviceBandIds = device.DeviceBandIds,
                AggregateCapacity = device.AggregateCapacity,
                Aes256Encryption = device.Aes256Encryption,
                TcSupported = device.TcSupported,
                SyncESupported = device.SynceSupported,
                SshSftpSupport = device.SshSftpSupport,
                SshProtocol = device.SshProtocol,
                PeriodicLoggingMode = loggingMode
            };

            
            bool PeriodicLoggingAndBackupSucceed = SwuProcessHelper.PeriodicLoggingAndBackup(backUpParam, device);

            return PeriodicLoggingAndBackupSucceed;

        }

        //waiting for last thread in pool
        protected void WaitForAll(ISnmpBasedDeviceForSwu device)
        {

            ErrorLogger.addToLog(string.Format("device {0} finished backup", device.IpAddress), "WaitForAll", LogLevel.Debug);

            //finished
            if (DevicesForSwu.Any(a => a.IsInProcess))
            {
                return;
            }

            // Reached only when no device in DevicesForSwu is in process, and the FTP log is
            // closed after the handlers return.
            FinishAllDevices(DevicesForSwu);
            var ftpLoggerService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>()
                .Service<IFtpLoggerService>();
            ftpLoggerService.CloseLog();
        }

        protected void InjectPeriodicData(IDeviceForSwu device)
        {
            if (OnInjectPeriodicData != null)
            {
                OnInjectPeriodicData(device);
            }
        }

        public override void Dispose()
        {

        }
    }
}
