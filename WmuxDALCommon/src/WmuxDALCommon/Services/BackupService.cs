/*
 * Runs a device backup through the shared SwChangeStateMachine. OnInit resets state, and
 * OnBackuping sends the backup command over SNMP and starts sampling. OnUploadingFile then moves
 * the backup file in one of two ways: the device pushes it to the manager by FTP, or the manager
 * pulls it over HTTP(S). OnUploadingFinished, OnErrorOccured and OnTimeoutOccured close the run.
 * Each step branches on _fromConfig: the configuration path reports through ILinuxBackupRestore,
 * while the upgrade-screen path updates a SwuDeviceUlcBase's progress and status. Scheduler
 * actions feed SchedulerFired, which counts ticks in _samplingTimeOutCount and sends the events
 * that move the state machine.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ZalmeRio;
using BLConsts = WmuxCommonCS.BLConsts;


namespace WmuxDALCommon.Services
{
    /// <summary>
    /// The two paths need different device types: when _fromConfig is true, _device must implement
    /// IDevice and ILinuxBackupRestore; otherwise it must be a SwuDeviceUlcBase, because each step
    /// casts it accordingly.
    /// </summary>
    public class BackupService : SwChangeServiceBase, IBackupService
    {
        private DeviceBase _device;
        /// <summary>
        /// Chooses between the configuration-dialog path and the upgrade-screen path in every step
        /// of this class.
        /// </summary>
        private bool _fromConfig;

        /// <summary>
        /// Yields "/Indirect" or an empty string. OnUploadingFile compares it to choose the remote
        /// file name and appends it as the last argument of the FTP upload command.
        /// </summary>
        public string BackupIndirectModeFromConfig
        {
            get
            {
                if (_fromConfig)
                {
                    // The reference device is the sector's Bts when a sector exists, otherwise the
                    // data layer's local device.
                    IDevice lDevice = IoC.Get<IDataAccess>().Sector != null ? IoC.Get<IDataAccess>().Sector.Bts : IoC.Get<IDataAccess>().DataLayer.LocalDevice;

                    // Indirect mode needs every one of these: a CPE device, support for SWU
                    // without IP on both it and the reference device, a reference that is a BTS, a
                    // non-IPv6 stack, and IsIndirectForSnmpRadius switched off.
                    if (_device is ICpe && ConfigDevice.Support.SwuWithoutIpSupported && lDevice is IBts && lDevice.Support.SwuWithoutIpSupported && GlobalConsts.IpStack.IPSix != lDevice.IpParams.IPStack && !IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius)
                        return "/Indirect";
                }
                else
                {
                    // On the upgrade-screen path the choice comes straight from the user's
                    // IndirectBackup setting.
                    if (_settings.IndirectBackup)
                        return "/Indirect";
                }

                return "";
            }
        }

        public string BackupFileName { get; set; }

        /// <summary>The device of a backup from the upgrade screens (not from configuration).</summary>
        private SwuDeviceUlcBase SwuDevice
        {
            get { return (SwuDeviceUlcBase)_device; }
        }

        /// <summary>The device of a backup from its configuration dialog (009 device models).</summary>
        private IDevice ConfigDevice
        {
            get { return (IDevice)_device; }
        }

        public BackupService(DeviceBase device, bool fromConfig)
        {
            // The state machine is given this instance, so its state steps call the On... methods
            // below.
            _stateMachine = new SwChangeStateMachine(this);
            _device = device;
            _fromConfig = fromConfig;
        }

        protected override void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            if (_fromConfig)
            {
                // On the configuration path, only CPE and point-to-point BTS devices receive
                // queries; other devices get none.
                if (_device is ICpe || _device is IBtsPtp)
                    (_device as ILinuxBackupRestore).InsertQueryToQueue(query);
            }
            else
                (_device as SwuDeviceUlcBase).InsertQueryToQueue(query);
        }

        /// <summary>
        /// Handles the two transfer-polling actions that OnUploadingFile registers every 4000 ms;
        /// any other action goes to the base class.
        /// </summary>
        protected override void SchedulerFired(object data)
        {
            var d = data as SchedulerData;
            if (d == null) return;
            switch (d.ActionName)
            {
                case BLConsts.eMpScheduleActions.ulcSwuTransferring:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuTransferring");
                    _samplingTimeOutCount++;
                    // For an FTP transfer the device reports progress through UlcDeviceSwuStatus.
                    // Once it leaves InProccess, polling stops and Error maps to UpgradeError,
                    // while any other status maps to UploadingFinished.
                    if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
                    {
                        RemoveActionFromScheduler(d.ActionName);
                        SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error
                            ? SwuUlcEventIds.UpgradeError
                            : SwuUlcEventIds.UploadingFinished);
                    }
                    else
                    {
                        // The limit is 150 ticks at 4000 ms each, so a transfer still in progress
                        // after about 600 seconds is treated as timed out.
                        if (_samplingTimeOutCount > 150)
                        {
                            RemoveActionFromScheduler(d.ActionName);
                            SendEvent(SwuUlcEventIds.TimeOutOccured);
                        }
                    }
                    break;

                // HTTP transfers are only timed out here; completion arrives through the
                // WebClient's HttpDownloadFileComplited handler instead.
                case BLConsts.eMpScheduleActions.ulcSwuHttpTransferring:
                    GlobalMethods.Log("SWU SchedulerFired - ulcSwuHttpTransferring");
                    _samplingTimeOutCount++;
                    if (_samplingTimeOutCount > 150)
                    {
                        RemoveActionFromScheduler(d.ActionName);
                        SendEvent(SwuUlcEventIds.TimeOutOccured);
                    }
                    break;

                default:
                    base.SchedulerFired(data);
                    break;
            }
        }

        public void OnUploadingFile()
        {
            // An unset FtpFileTransferring counts as false before BLMethods decides between FTP
            // and HTTP.
            var transferOption = _settings.FtpFileTransferring ?? false;
            bool useFtp = BLMethods.UseFtpForDevice(_device, transferOption);
            var ip = BLMethods.GetDeviceIpForSwuTransfer(_device, _settings);
            if (useFtp)
            {
                string remoteFileName;
                if (_fromConfig)
                {
                    if (BackupIndirectModeFromConfig.Equals("/Indirect"))
                    {
                        // Colons become dashes so an IPv6 address can be part of a file name, e.g.
                        // fe80::1 gives "<name>_at_HBS_fe80--1_<dd.MM.yyyy>.backupl".
                        remoteFileName = string.Format("{0}_at_HBS_{1}_{2}.backupl",
                            GlobalMethods.ValidateStringForFileName(_device.Name),
                            ConfigDevice.IpParams.IPAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    }
                    else
                    {
                        remoteFileName = string.Format("{0}_{1}.backupl",
                            ConfigDevice.IpParams.IPAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    }

                    // The device pushes the file to the manager, so the command target is replaced
                    // by the manager IP after the name has been built.
                    ip = (_device as ILinuxBackupRestore).ManagerIp;
                    (_device as ILinuxBackupRestore).RemoteFilePath = remoteFileName;
                }
                else
                {
                    if (BackupIndirectModeFromConfig.Equals("/Indirect"))
                    {
                        remoteFileName = string.Format("{0}_at_HBS_{1}_{2}.backupl",
                            GlobalMethods.ValidateStringForFileName(_device.Name),
                            SwuDevice.IpAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    }
                    else
                    {
                        // This name uses the transfer IP from GetDeviceIpForSwuTransfer, so it
                        // must be built before ip is overwritten with the manager IP two
                        // statements later.
                        remoteFileName = string.Format("{0}_{1}.backupl",
                            ip.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    }

                    SwuDevice.RemoteFilePath = remoteFileName;
                    ip = SwuDevice.ManagerIp;
                    // Progress 50 marks that the device has finished the backup and the file
                    // transfer has begun.
                    SwuDevice.Progress = 50;
                    SwuDevice.Status = SwuStatus.fileTransfer;
                }

                // The FTP password goes into the command; an empty one aborts with an "snmp" error
                // before anything is sent to the device.
                var pass = FtpSecurityHelper.GetPassword(false);
                if (string.IsNullOrEmpty(pass))
                {
                    GlobalMethods.Log("BackupService OnUploadingFile empty password generated");
                    SendEvent(SwuUlcEventIds.UpgradeError, "snmp");
                    return;
                }

                // The command's placeholders are filled in order: user, password, formatted
                // manager IP, port 21, remote file name and the indirect flag.
                var cmdSent = string.Format(ULC_SWU_COMMAND_UPLOAD_SWU_FILE, "odubackup", pass, FormatIpAddressString(ip),
                    "21", remoteFileName, BackupIndirectModeFromConfig);
                _device.SetAttributeData(MibAttributes.ulcSwCommand, cmdSent, 0);
                // The password is masked so it never reaches the log.
                GlobalMethods.Log("BackupService OnUploadingFile cmdSennt : " + cmdSent.Replace(pass, "****"));
                // SetAttributeData stages the command and SetDataRequest sends it. Transfer
                // polling starts only in the success callback.
                _device.SetDataRequest(BLConsts.eMPBLInterrupts.no_action, result =>
                {
                    if (result.Error != null)
                    {
                        SendEvent(SwuUlcEventIds.UpgradeError, "snmp");
                        return;
                    }

                    // Resetting the counter makes the 150-tick limit count from the moment the
                    // command was accepted.
                    _samplingTimeOutCount = 0;
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferring),
                        4000, SchedulerFired);
                });
            }
            else
            {
                // For an HTTP pull, the configuration path uses the IPv6 address when the stack is
                // IPv6 and the IPv4 address otherwise; the upgrade path keeps the transfer IP.
                var securityIp = _fromConfig
                    ? (GlobalConsts.IpStack.IPSix == ConfigDevice.IpParams.IPStack
                        ? ConfigDevice.IpParams.IPv6Address
                        : ConfigDevice.IpParams.IPAddress)
                    : ip;

                // HTTPS is used when the web interface state is HttpsOnly or Both.
                var isHttps = _fromConfig
                    ? ConfigDevice.GlobalData.WebProtocolState == GlobalConsts.eWISupportState.HttpsOnly ||
                      ConfigDevice.GlobalData.WebProtocolState == GlobalConsts.eWISupportState.Both
                    : SwuDevice.HttpsSupported;

                var community = _fromConfig ? IoC.Get<IRuntimeSettings>().ReadWriteCommunity : SwuDevice.Community;
                var agentVersion = _fromConfig ? ConfigDevice.AgentVersion : SwuDevice.AgentVersion;
                // SNMP credentials come from the runtime settings when that service resolves, and
                // from the SwuDevice otherwise.
                var userName = IoC.Get<IRuntimeSettings>() != null
                    ? IoC.Get<IRuntimeSettings>().SnmpUserName
                    : SwuDevice.SnmpUserName;
                var password = IoC.Get<IRuntimeSettings>() != null
                    ? IoC.Get<IRuntimeSettings>().SnmpPassword
                    : SwuDevice.SnmpPassword;

                try
                {
                    string token;
                    string clientId = string.Empty;
                    // Agents at or above AV_4_9_75 get an extended token from user name and
                    // password together with a clientId. Older agents get a token from the
                    // community string, and clientId stays empty.
                    if (agentVersion >= AV_4_9_75)
                    {
	                    var extendedToken = GeExtendedHttpToken(securityIp, isHttps, userName, password);
	                    token = extendedToken.access_token;
	                    clientId = extendedToken.clientId;
                    }
                    else
                    {
	                    token = GetHttpToken(securityIp, isHttps, community);
                    }
	                // Without a token nothing is requested, and the run fails with an "snmp"
	                // error.
	                if (token == null)
                    {
                        GlobalMethods.Log("ERROR: Access token not received!");
                        ErrorLogger.addToLog("HTTP Command", "Access token not received!", LogLevel.ERROR);
                        SendEvent(SwuUlcEventIds.UpgradeError, "snmp");
                        return;
                    }

                    var uri = new Uri(
                        string.Format("{0}://{1}/api/v1/operations/software-upgrade/backup",
                            GetHttpPrefix(isHttps), FormatIpAddressString(securityIp)));

                    ErrorLogger.addToLog("HTTP Command", "URI: " + uri + " BackupFileName: " + BackupFileName,
                        LogLevel.ERROR);

                    if (!_fromConfig)
                    {
                        SwuDevice.Progress = 50;
                    }

                    // The download is asynchronous and this method returns as soon as it starts.
                    // The completion handler or the scheduler timeout ends the transfer.
                    var webClient = new WebClient();
                    FillHttpHeaders(webClient.Headers, agentVersion, token, clientId, doKeepAlive: true);
                    webClient.DownloadFileCompleted += HttpDownloadFileComplited;
                    // On the upgrade path BackupFileName is a folder that receives a
                    // "<ip>_<dd.MM.yyyy>.backupl" file; on the configuration path it is the full
                    // target path.
                    if (!_fromConfig)
                    {
                        var remoteFileName = string.Format("{0}_{1}.backupl",
                            ip.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                        webClient.DownloadFileAsync(uri, Path.Combine(BackupFileName, remoteFileName));
                    }
                    else
                    {
                        webClient.DownloadFileAsync(uri, BackupFileName);
                    }

                    ErrorLogger.addToLog("HTTP Command", "HTTP file upload started...");

                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuHttpTransferring),
                        4000, SchedulerFired);
                }
                catch (Exception ex)
                {
                    // Any failure in getting the token, building the URI or starting the download
                    // is reported as an "snmp" error.
                    ErrorLogger.addToLog("HTTP file upload failed! " + ex.Message, ex.StackTrace);
                    SendEvent(SwuUlcEventIds.UpgradeError, "snmp");
                }
            }
        }

        public void OnUploadingFinished()
        {
            // Status sampling is stopped before success is reported, so no further tick can send
            // an event after the run has ended.
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuStatusSampling);
            StopScheduler();

            if (_fromConfig)
            {
                (_device as ILinuxBackupRestore).BackupRestoreProccessFinished(true, "");
            }
            else
            {
                SwuDevice.Progress = 100;
                SwuDevice.IsFinishedSuccessfully = true;
                SwuDevice.Status = SwuStatus.OK;
                SwuDevice.ProccessFinished();
            }
        }

        /// <summary>
        /// Starts the backup on the device; once the SNMP set succeeds, the device-state sampling
        /// that follows drives the move to UploadingFile.
        /// </summary>
        public void OnBackuping()
        {
            if (!_fromConfig)
            {
                SwuDevice.NumOfRetries = SNMP_RETIES_3;
            }

            BLMethods.SendReportSwOperationToDevice(_device, "Backup");

            // Status sampling is registered before the command is sent, so it is already running
            // if the request fails.
            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuStatusSampling),
                STATE_SAMPLING_INTERVAL, SchedulerFired);

            // The timestamp has day and month without leading zeros and 24-hour time, in the
            // d/M/yyyy HH:mm:ss pattern.
            _device.SetAttributeData(MibAttributes.ulcSwCommand,
                string.Format(ULC_SWU_COMMAND_BACKUP, $"{DateTime.Now:d/M/yyyy HH:mm:ss}"), 0);
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.no_action, result =>
            {
                if (result.Error != null)
                {
                    SendEvent(SwuUlcEventIds.UpgradeError, "snmp");
                    return;
                }

                // Device-state sampling every 10000 ms is added only after the device has accepted
                // the backup command.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuDeviceStateSampling),
                    10000, SchedulerFired);
            });
        }

        /// <summary>
        /// A first argument of "snmp" marks a command or transport failure and ends the run. Any
        /// other argument, or none, is an operation error, after which the device's configuration
        /// log is requested with linuxGetCfgLogCmd.
        /// </summary>
        public void OnErrorOccured(object[] args)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuStatusSampling);
            StopScheduler();
            if (args != null && args.Length != 0 && args[0].Equals("snmp"))
            {
                if (_fromConfig)
                {
                    (_device as ILinuxBackupRestore).BackupRestoreProccessFinished(false,
                        GlobalResource.SwuAndBackupTimeout);
                }
                else
                {
                    // On the upgrade path an "snmp" failure shows as nok, while other errors show
                    // as operation_error.
                    SwuDevice.Status = SwuStatus.nok;
                    SwuDevice.ProccessFinished();
                }
            }
            else
            {
                if (_fromConfig)
                {
                    (_device as ILinuxBackupRestore).InsertQueryToQueue(GlobalConsts.eQueryStages.linuxGetCfgLogCmd);
                }
                else
                {
                    SwuDevice.Status = SwuStatus.operation_error;
                    SwuDevice.InsertQueryToQueue(GlobalConsts.eQueryStages.linuxGetCfgLogCmd);
                    SwuDevice.ProccessFinished();
                }
            }
        }

        /// <summary>
        /// The configuration path and the upgrade path report the same SwuAndBackupTimeout message.
        /// </summary>
        public void OnTimeoutOccured(object[] args)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuStatusSampling);
            StopScheduler();
            if (_fromConfig)
            {
                (_device as ILinuxBackupRestore).BackupRestoreProccessFinished(false,
                    GlobalResource.SwuAndBackupTimeout);
            }
            else
            {
                SwuDevice.Status = SwuStatus.operation_error;
                SwuDevice.UpdateSwuError(GlobalResource.SwuAndBackupTimeout);
                SwuDevice.ProccessFinished();
            }
        }

        /// <summary>
        /// Resets the device status the transfer polling reads and, on the upgrade path, clears any
        /// SWU data left from a previous run.
        /// </summary>
        public void OnInit()
        {
	        UlcDeviceSwuStatus = UlcSmStatuses.None;
			if (!_fromConfig)
			{
				SwuDevice.ClearSwuData();
			}
		}

        #region Steps of the upgrade flow (the shared SwChangeStateMachine), which a backup never enters
        // A backup goes Init -> Backuping -> UploadingFile -> finished (OnUploadingFinished); the
        // events that BackupService sends lead to no other state, so these steps only log.
        private void NotABackupStep(string step)
        {
            GlobalMethods.Log("BackupService: " + step + " is not a step of a backup; ignored", false);
        }

        public void OnCheckingFile() { NotABackupStep("OnCheckingFile"); }
        public void OnDownloadingFile() { NotABackupStep("OnDownloadingFile"); }
        public void DownloadingBackupFinished() { NotABackupStep("DownloadingBackupFinished"); }
        public void OnValidatingFile() { NotABackupStep("OnValidatingFile"); }
        public void OnUpgrading() { NotABackupStep("OnUpgrading"); }
        public void OnUpgradingFinishedNoReset() { NotABackupStep("OnUpgradingFinishedNoReset"); }
        public void OnDeletingFile() { NotABackupStep("OnDeletingFile"); }
        public void OnUpgradingFinished() { NotABackupStep("OnUpgradingFinished"); }
        public void OnComparingPackage() { NotABackupStep("OnComparingPackage"); }
        public void OnDeletingFileExt(object[] args) { NotABackupStep("OnDeletingFileExt"); }
        #endregion
    }

}
