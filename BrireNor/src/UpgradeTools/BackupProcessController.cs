/*
 * Backs up devices as part of the software upgrade workflow, under the BackupTool user type.
 * StartProcess saves the current user type and switches to BackupTool. It then starts the security
 * timer and the FTP log, flags the provider busy when there are devices, and starts the base
 * controller's per-device processing, which feeds DoUpgradeAsYouCan. BTS and CPE units, and ULC
 * units that need a config-only backup, are backed up synchronously through PerformBackupDevice.
 * Other ULC units start an asynchronous backup whose result arrives in BackupFinished, which may
 * run an FTP download on its own thread. The FTPS server wrapper is started by StartFtpsServer and
 * stopped by Dispose.
 */
using System;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;
using ZalmeRio.Ftps;
using BrireNor.Helpers;
using Action = System.Action;


namespace BrireNor.UpgradeTools
{
    public class BackupProcessController : UpgradeProcessControllerBase
    {

        #region members

        /// <summary>
        /// FTPS server wrapper taken from IoC; StartFtpsServer starts it only when it is not
        /// already running, and Dispose stops it.
        /// </summary>
        private FtpsServerWrapper _ftpsServer;

        #endregion

        public BackupProcessController(ISoftwareUpgradeProvider provider, PackageServiceProvider packageProvider = null) :
            base(provider, null)
        {
            _ftpsServer = IoC.Get<FtpsServerWrapper>();

            // The user type in force when the controller is built is saved as the prior type;
            // StartProcess saves it again just before replacing it, so the later value wins.
            var settings = IoC.Get<ISwuSettings>();
            settings.UserTypePriorSwu = settings.UserType;
        }

        public override void StartProcess()
        {

            var settings = IoC.Get<ISwuSettings>();

            settings.UserTypePriorSwu = settings.UserType;

            // From here on the settings report BackupTool as the user type, and the value it
            // replaced is kept in UserTypePriorSwu.
            settings.UserType = GlobalConsts.eUserType.BackupTool;

            // The downloads keep each unit's security open (017 CSWUHandler.AddIPForSecurityRelease); Dispose stops it.
            SwuProcessHelper.StartSecurityTimer();

            // The FTP log is opened once per run, before any device is processed, and gets a start
            // entry.
            var ftpLoggerService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>()
                 .Service<IFtpLoggerService>();
            ftpLoggerService.OpenLog();
            ftpLoggerService.AddToLog("{0}", "Ftp logger started");

            // The busy flag is set only when at least one device is queued, and the assignment is
            // marshalled to the UI thread rather than made on the calling thread.
            if (DevicesForSwu.Any())
            {
                Dispatch.OnUiThread(() =>
                {
                    m_provider.IsSwuInProcess = true;
                });
            }

            StartProcessForDevicesInternal();
        }

        public override void DoUpgradeAsYouCan(object state)
        {
            ISnmpBasedDeviceForSwu device = null;

            // ULC devices take the one-step path below, and BTS and CPE devices take the plain
            // backup path; the as-cast yields null for anything that is not an
            // ISnmpBasedDeviceForSwu, which sends it to the early finish.
            var oneStepUlc = state is ISwuDeviceUlc;
            if ((state is ISwuDeviceBts || state is ISwuDeviceCpe) || oneStepUlc)
            {
                device = state as ISnmpBasedDeviceForSwu;
            }

            // Any other device (the placeholder of a unit that did not answer) is left as it is,
            // but reports completion, or the pool would never empty.
            if (device == null)
            {
                _swuThreadPoolMechanism.DeviceFinish((IDeviceForSwu)state);
                return;
            }
            // This check sits before the try, so a cancelled device is marked and reported
            // finished here and the finally block does not run for it.
            if (IsCanceled)
            {
                device.Status = SwuStatus.SwuCanceled;
                _swuThreadPoolMechanism.DeviceFinish(device);
                return;
            }

            // Set only once DoUlcDeviceBackup has returned, which tells the finally block that
            // BackupFinished, not this method, will report the device finished.
            bool ulcBackupStarted = false;
            try
            {
                device.IsInProcess = true;
                device.Status = SwuStatus.InBackup;

                //first backup ulc, only config
                if (oneStepUlc)
                {
                    var ulc = device as SwuDeviceUlcBase;
                    // A two-step-reset ULC whose version lacks full backup and restore gets a
                    // synchronous config-only backup (second argument true); every other ULC
                    // starts a full asynchronous backup.
                    if (ulc.TwoStepResetSupported && !ulc.Support.FullBackupRestoreSupportedByVer)
                    {
                        bool backupSucceeded = PerformBackupDevice(device, true);

                        if (!backupSucceeded)
                        {
                            // A failed backup is shown with the downgrade-failed status, and the
                            // finally block still reports completion.
                            device.Status = SwuStatus.SwDowngradeFailed;
                            device.IsInProcess = false;
                            return;
                        }

                        device.Status = SwuStatus.BackupSucceeded;
                    }
                    else
                    {
                        // Returns without clearing IsInProcess; the finally block still runs, but
                        // once the backup has started BackupFinished completes the device.
                        DoUlcDeviceBackup(ulc);
                        ulcBackupStarted = true;
                        return;
                    }
                }
                else
                {
                    bool backupSucceeded = PerformBackupDevice(device);

                    if (!backupSucceeded)
                    {
                        device.Status = SwuStatus.SwDowngradeFailed;
                        device.IsInProcess = false;
                        return;
                    }

                    device.Status = SwuStatus.BackupSucceeded;
                }

                device.IsInProcess = false;
            }
            catch (Exception ex)
            {
                // The exception is logged and the device is reported as a failed backup.
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                device.Status = SwuStatus.SwDowngradeFailed;
                device.IsInProcess = false;
                return;
            }
            finally
            {
                // Runs on every path, including early returns and exceptions, so the pool always
                // learns the device finished; a one-step ULC whose backup was started is left to
                // BackupFinished.
                if (!oneStepUlc)
                {
                    //When finished after a Bts success or failure
                    if ((device is ISwuDeviceBts))
                    {
                        // BTS units, and the config-only ULC case below, are completed through
                        // BtsFinished instead of the pool's DeviceFinish.
                        BtsFinished();
                    }
                    else
                    {
                        _swuThreadPoolMechanism.DeviceFinish(device);
                    }
                }
                else if (device.TwoStepResetSupported && !ulcBackupStarted)
                {
                    //Special case for ULC which first needs to change config only
                    BtsFinished();
                }
            }
        }

        /// <summary>
        /// Only for ULC - starts the backup on the device, the result is handled in BackupFinished
        /// </summary>
        private void DoUlcDeviceBackup(ISwuDeviceUlc ulcDevice)
        {
            // Tool mode writes to the periodic logging backup output folder; otherwise the bulk
            // backup folder from m_settings is used, the same choice StartDownload makes.
            if (m_provider.ProviderMode == GlobalConsts.SwuProviderMode.Tool)
            {
                var backupOutput = IoC.Get<IRuntimeSettingsSnmpc>().PeriodicLoggingSettings.BackupOutputFolder;
                ulcDevice.StartBackup(backupOutput, BackupFinished);
            }
            else
            {
                ulcDevice.StartBackup(m_settings.BulkBakupFolder, BackupFinished);
            }
        }

        private void BackupFinished(ISwuDeviceUlc device)
        {
            var useFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();

            // Only a device whose backup succeeded and for which FTP is chosen is downloaded, and
            // an unset FTP setting counts as false. The download runs on a new thread, so this
            // callback reports the device finished without waiting for the transfer.
            if (device.Status == SwuStatus.BackupSucceeded && BLMethods.UseFtpForDevice(device, useFtp))
            {
                var thread = new Thread(StartDownload);
                thread.Start(device);
            }

            //finished
            if (device is SwuDeviceHbsUlc)
            {
                // An HBS ULC is completed through BtsFinished like a BTS unit, and all other ULCs
                // are handed back to the pool.
                BtsFinished();
            }
            else
            {
                _swuThreadPoolMechanism.DeviceFinish(device);
            }
        }

        #region BackupUlc

        private void StartDownload(object device)
        {
            bool failedToCreateFtpDirectory = true;
            if (m_provider.ProviderMode == GlobalConsts.SwuProviderMode.Tool)
            {
                var backupOutput = IoC.Get<IRuntimeSettingsSnmpc>().PeriodicLoggingSettings.BackupOutputFolder;
                failedToCreateFtpDirectory = DownloadBackupFromFtpServer(
                    backupOutput,
                    ((ISwuDeviceUlc)device).IpAddress, ((ISwuDeviceUlc)device).RemoteFilePath);
            }
            else
            {
                // Outside tool mode, BLMethods picks the address for the transfer from the device
                // and m_settings instead of using IpAddress directly.
                var deviceIp = BLMethods.GetDeviceIpForSwuTransfer((ISwuDeviceUlc)device, m_settings);
                failedToCreateFtpDirectory = DownloadBackupFromFtpServer(
                    m_settings.BulkBakupFolder,
                    deviceIp, ((ISwuDeviceUlc)device).RemoteFilePath);
                ErrorLogger.addToLog("TEST: argumets", "RemoteFilePath:" + ((ISwuDeviceUlc)device).RemoteFilePath, LogLevel.Error);
            }

            // When the download helper returns false the device gets the CantCreateFtpDirectory
            // status; BackupFinished does not wait for this thread, so the status can change after
            // the device was reported finished.
            if (!failedToCreateFtpDirectory)
            {
                ((ISwuDeviceUlc)device).Status = SwuStatus.CantCreateFtpDirectory;
            }
        }
        #endregion

        #region BackupBts

        /// <summary>
        /// Start backup of the device
        /// </summary>
        private bool PerformBackupDevice(IDeviceForSwu device, bool configOnly = false)
        {

            // The operation is reported to the device before the backup starts, and progress then
            // moves through 10, 20 and 100 around the backup call.
            BLMethods.SendReportSwOperationToDevice(device, "Backup");

            device.Status = SwuStatus.InBackup;
            device.Progress = 10;

            string backupFullName = String.Empty;

            // When IsIndirectForSnmpRadius is set, the device is addressed by OriginalIp instead
            // of IpAddress, but tool mode still names the file from IpAddress.
            var deviceIp = m_settings.IsIndirectForSnmpRadius
                ? device.OriginalIp
                : device.IpAddress;

            if (m_provider.ProviderMode == GlobalConsts.SwuProviderMode.Tool)
            {
                backupFullName = IoC.Get<IRuntimeSettingsSnmpc>().PeriodicLoggingSettings.GetBackupFullPath(device.IpAddress);
            }
            else
            {
                // Colons become dashes, so an IPv6 address such as fe80::1 yields fe80--1 in the
                // file name; the last argument is true only for a ULC taking a full backup.
                backupFullName = SwuProcessHelper.GetBackupFullName(m_settings.BulkBakupFolder,
                        deviceIp.Replace(":", "-"), (device is ISwuDeviceUlc) && !configOnly);
            }

            var backUpParam = new BackUpParameters
            {
                FilePath = backupFullName,
                IpAddress = deviceIp,
                ProjectType = device.ProjectType,
                ReleaseName = device.Release,
                MacAddress = device.MacAddress,
                BackupVersion = GetBackupVersion(device),
                ExtendedImageMode = BLMethods.GetExtendedImageMode(device)
            };

            // Hardware and capability fields and the config-only flag are copied only for
            // SNMP-based devices; for other devices they are not set here.
            if (device is ISnmpBasedDeviceForSwu)
            {
                var sdevice = device as ISnmpBasedDeviceForSwu;

                backUpParam.DeviceObjectId = sdevice.SysObjectId;
                backUpParam.ProductId = sdevice.ProductId;
                backUpParam.HwVersion = sdevice.HwVersion;
                backUpParam.RadioRevision = sdevice.RadioRevision;
                backUpParam.CurrentBandId = sdevice.CurrentBandId;
                backUpParam.DeviceBandIds = sdevice.DeviceBandIds;
                backUpParam.AggregateCapacity = sdevice.AggregateCapacity;
                backUpParam.Aes256Encryption = sdevice.Aes256Encryption;
                backUpParam.SshSftpSupport = sdevice.SshSftpSupport;
                backUpParam.SshProtocol = sdevice.SshProtocol;
                backUpParam.TcSupported = sdevice.TcSupported;
                backUpParam.SyncESupported = sdevice.SynceSupported;
                backUpParam.IsResidentialHbs = sdevice.HbsType;
                backUpParam.IsConfigOnly = configOnly;
            }

            device.Progress = 20;

            // Progress goes to 100 whatever the result, and the returned flag decides whether the
            // caller sets BackupSucceeded or SwDowngradeFailed.
            bool succeed = SwuProcessHelper.BackUpSoftware(backUpParam, device);

            device.Progress = 100;

            return succeed;
        }

        #endregion

        #region StartFtpsServer

        public override void StartFtpsServer()
        {
            // When the server is already running, the callback is invoked directly with success,
            // so the same follow-up runs on both paths.
            if (!_ftpsServer.IsRunning)
            {
                var password = FtpSecurityHelper.GetPassword(true);

                _ftpsServer.StartServer(StartFtpsCallback, "swu_and_backup", password, 0, "");

                GlobalMethods.Log("BackupProcessController : FTP Server Started", false);
            }
            else
            {
                StartFtpsCallback(true, null);
                GlobalMethods.Log("BackupProcessController : StartFtpsCallback", false);
            }
        }

        private void StartFtpsCallback(bool succeed, string errMsg)
        {
            UpdateDevicesForSwu();

            if (!succeed)
            {
                // On failure only ULC devices receive the CantStartFtpServer status, and
                // FtpServerStarted is not called.
                DevicesForSwu.OfType<ISwuDeviceUlc>().ForEach(device => device.UpdateUlcPackageStatus(SwuStatus.CantStartFtpServer));
                ErrorLogger.addToLog("ERROR - failed to start ftp server", "StartFtpsCallback", LogLevel.Error);
                return;
            }

            FtpServerStarted();
        }

        #endregion

        public override void Dispose()
        {
            base.Dispose();

            if (_ftpsServer != null)
            {
                _ftpsServer.StopServer();
            }
        }
    }
}
