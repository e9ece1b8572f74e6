/*
 * Runs a device's software upgrade and backup steps by sending SNMP commands and moving files by
 * FTP/FTPS or HTTP(S). Each On... method returns early if the device is already Aborted, sends one
 * command, and waits for the request callback. A failed request sends the Snmp event with an
 * "snmp" argument; a successful one schedules a polling action. SchedulerFired sends each polling
 * action to a handler that reads UlcDeviceSwuStatus and a shared sample counter, and then sends
 * the next event to the state machine. ProcessErrorInternal and UpgradeFinishedInternal both stop
 * the scheduler, set the final status and release the device.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using Newtonsoft.Json;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon.Services
{
    /// <summary>
    /// SwChangeService
    /// </summary>
    public class SwChangeService : SwChangeServiceBase, ISwChangeService
    {
        /// <summary>
        /// The _device
        /// </summary>
        protected SwuDeviceUlcBase _device;
        /// <summary>
        /// When true and the device supports two-step reset, ProcessSamePackage and the
        /// validating-upgrade poll send TwoStepResetCanceled instead of SamePackage or
        /// ValidationFinished.
        /// </summary>
        protected bool _cancelReset;


        /// <summary>Initializes a new instance of the <see cref="SwChangeService"/> class.</summary>
        /// <param name="device">The device.</param>
        /// <param name="cancelReset">if set to <c>true</c> [cancel reset].</param>
        public SwChangeService(SwuDeviceUlcBase device, bool cancelReset = false)
            : base()
        {
            // The state machine is given this instance, and SendEvent in the base class feeds its
            // events.
            _stateMachine = new SwChangeStateMachine(this);
            _device = device;
            _cancelReset = cancelReset;
        }

        /// <summary>
        /// Leaves _device and _stateMachine unset. Every handler here reads _device, so a derived
        /// class must assign it before any handler runs.
        /// </summary>
        protected SwChangeService() : base()
        { }

        #region states functions
        /// <summary>Called when [checking file].</summary>
        public void OnCheckingFile()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            // Blocks the calling thread for 200 ms before the command is sent; most handlers here
            // do the same.
            Thread.Sleep(200);
            _device.Status = SwuStatus.InProcess;
            // Sets the SNMP retry count for this request. OnDownloadingFile does not set it, so
            // that method keeps whatever value was set last.
            _device.NumOfRetries = SNMP_RETIES_3;

            // Starts the checking-file poll before the command goes out. The switch in
            // SchedulerFired does not handle this action, so the base class does.
            // ProcessErrorInternal and UpgradeFinishedInternal both remove it.
            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuCheckingFile), STATE_SAMPLING_INTERVAL, SchedulerFired);

            GlobalMethods.Log("SWU OnCheckingFile");
            // The same validate command is sent again later by OnValidatingFile. Here its result
            // is polled as ulcSwuValidatingFile, which cannot produce TwoStepResetCanceled.
            _device.SetAttributeData(MibAttributes.ulcSwCommand, ULC_SWU_COMMAND_VALIDATE_SWU);
            ErrorLogger.addToLog("SNMP command", "OnCheckingFile on device: " + _device.SiteName);

            // The command is written to the device's ulcSwCommand attribute, and this call sends
            // it. The callback reports either an error or success.
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnCheckingFile operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    // The "snmp" argument matches the marker that ProcessErrorInternal checks
                    // before it sets the device to Aborted.
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }
                
                // The first validation poll comes 6000 ms later. ProcessValiadtingAction then
                // re-arms it at STATE_SAMPLING_INTERVAL for as long as the device reports
                // InProccess.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuValidatingFile), 6000, SchedulerFired);
            });
        }

        /// <summary>Called when [downloading file].</summary>
        public virtual void OnDownloadingFile()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);
            GlobalMethods.Log("SWU OnDownloadingFile");
            // Chooses the firmware file: a CPU_MILAN_2X device gets the "firmwareT_" name for FTP
            // and the duo source path for HTTP.
            bool isDuoDevice = IsHbsDuoDevice();

            bool ftpTransfering = _settings.FtpFileTransferring ?? false;
            // FTP is used when the device requires it or when the FtpFileTransferring setting
            // allows it; a missing setting counts as false. Otherwise the file is uploaded over
            // HTTP.
            if (BLMethods.UseFtpForDevice(_device, ftpTransfering))
            {
                // The current process id keeps the file name unique per running instance. For
                // example, process 4120 gives "firmware_4120.bin", or "firmwareT_4120.bin" on a
                // duo device.
                string firmwareNameOnPlatform = isDuoDevice ? "firmwareT_" + Process.GetCurrentProcess().Id + ".bin" : "firmware_" + Process.GetCurrentProcess().Id + ".bin";
                string pwd = FtpSecurityHelper.GetPassword();
                // Builds an ftps URL that points the device back at the manager's address on port
                // 21. SwuIndirectMode is appended directly after the file name.
                _device.SetAttributeData(MibAttributes.ulcSwCommand, String.Format("3,1,ftps://{0}:{1}@{2}:{3}/{4}{5}"
                                                                                              , "oduswu"
                                                                                              , pwd
                                                                                              , FormatIpAddressString(_device.ManagerIp)
                                                                                              , "21"
                                                                                              , firmwareNameOnPlatform
                                                                                              , SwuIndirectMode));
                ErrorLogger.addToLog("SNMP command", "OnDownloadingFile on device: " + _device.SiteName);

                _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
                {
                    if (eventArgs.Error != null)
                    {
                        ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnDownloadingFile operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                        SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                        return;
                    }
                    
                    // Resets the shared sample counter so the timeout in ProcessTranferingAction
                    // starts counting again from this transfer.
                    _samplingTimeOutCount = 0;
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferring), 4000, SchedulerFired);
                });
                return;
            }

            try
            {
                string token;
                string clientId = string.Empty;
                var ipAddress = _device.IpAddress;

                // Agent versions from AV_4_9_75 upward get an extended token from the SNMP user
                // name and password, which also returns a clientId. Older agents use the community
                // string, and clientId stays empty.
                if (_device.AgentVersion >= AV_4_9_75)
                {
                    var result = GeExtendedHttpToken(ipAddress, _device.HttpsSupported, _device.SnmpUserName, _device.SnmpPassword);
                    token = result.access_token;
                    clientId = result.clientId;
                }
                else
                {
                    token = GetHttpToken(ipAddress, _device.HttpsSupported, _device.Community);
                }

                // Without a token the upload cannot start, so the step fails through the same Snmp
                // event as an SNMP error.
                if (token == null)
                {
                    GlobalMethods.Log("ERROR: Access token not received!");
                    ErrorLogger.addToLog("HTTP Command", "Access token not received!", LogLevel.Error);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }

                var uri = new Uri(String.Format("{0}://{1}/api/v1/operations/software-upgrade/upload?mode=swu"
                                                , GetHttpPrefix(_device.HttpsSupported), FormatIpAddressString(_device.IpAddress)));

                var fileName = GlobalMethods.GetSwuUlcSourceFilePath(isDuoDevice);
                
                // The upload runs asynchronously. HttpUploadFileComplited handles its result,
                // while the HTTP poll below only watches for a timeout.
                WebClient client = new WebClient();

                FillHttpHeaders(client.Headers, _device.AgentVersion, token, clientId);
                client.UploadFileCompleted += HttpUploadFileComplited;
                client.UploadFileAsync(uri, "POST", fileName);

                ErrorLogger.addToLog("HTTP Command", "HTTP file upload started...", LogLevel.Warning);
                _samplingTimeOutCount = 0;
                // This poll never reads device status. ProcessHttpTransferingAction only counts
                // samples and gives up after 150.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuHttpTransferring), 4000, SchedulerFired);
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog("HTTP file upload failed!" + exception.Message, exception.StackTrace);
                SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
            }
        }

        /// <summary>Called when [validating file].</summary>
        public void OnValidatingFile()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);

            _device.NumOfRetries = SNMP_RETIES_3;
            _device.SetAttributeData(MibAttributes.ulcSwCommand, ULC_SWU_COMMAND_VALIDATE_SWU);
            ErrorLogger.addToLog("SNMP command", "OnValidatingFile on device: " + _device.SiteName);

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnValidatingFile operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                  }
                
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuValidatingUpgrade), 6000, SchedulerFired);
            });
        }

        /// <summary>Called when [upgrading].</summary>
        public void OnUpgrading()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);

            _device.NumOfRetries = SNMP_RETIES_3;
            _device.SetAttributeData(MibAttributes.ulcSwCommand, ULC_SWU_COMMAND_START_SWU);
            ErrorLogger.addToLog("SNMP command", "OnUpgrading on device: " + _device.SiteName);
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnUpgrading operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }
                
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuUpgrading), 10000, SchedulerFired);
            });
        }

        /// <summary>
        /// Gets the remote file path.
        /// </summary>
        /// <returns></returns>
        protected string GetRemoteFilePath()
        {
            // The file name is the device IP with ':' replaced by '-' (so IPv6 addresses are
            // usable as file names), then the local date as dd.MM.yyyy, then ".backupl". Indirect
            // upgrade puts the sanitized device name in front.
            if (!_settings.IndirectSoftwareUpgrade)
                return String.Format("{0}_{1}.backupl", _device.IpAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));

            return String.Format("{0}_{1}_{2}.backupl", GlobalMethods.ValidateStringForFileName(_device.Name), _device.IpAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
        }

        /// <summary>Called when [uploading file].</summary>
        public virtual void OnUploadingFile()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);

            // The same name is used for the FTP target and for the local HTTP download path, so
            // both routes produce the same file name.
            var deviceBackupFile = GetRemoteFilePath(); 
            bool ftpTransfering = _settings.FtpFileTransferring ?? false;
            // Indirect mode forces the FTP route even when FTP is not selected for the device.
            if (BLMethods.UseFtpForDevice(_device, ftpTransfering) || SwuIndirectMode.Equals("/Indirect"))
            {
                // The name is stored on the device only on the FTP route. The HTTP route writes
                // the file under SwuBackupFolderPath.
                _device.RemoteFilePath = deviceBackupFile; 
                string pwd = FtpSecurityHelper.GetPassword();
                string command = String.Format(ULC_SWU_COMMAND_UPLOAD_SWU_FILE, "odubackup", pwd, FormatIpAddressString(_device.ManagerIp), "21",
                                               deviceBackupFile, 
                                               SwuIndirectMode);
                _device.SetAttributeData(MibAttributes.ulcSwCommand, command);

                ErrorLogger.addToLog("SNMP command", "OnUploadingFile on device: " + _device.SiteName);

                _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
                {
                    if (eventArgs.Error != null)
                    {
                        ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnUploadingFile operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                        SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                        return;
                    }
                   
                    _samplingTimeOutCount = 0;
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferring), 4000, SchedulerFired);
                });
                return;
            }
            string ipAddress = _device.IpAddress;

            try
            {
                string token;
                string clientId = string.Empty;

                if (_device.AgentVersion >= AV_4_9_75)
                {
                    var result = GeExtendedHttpToken(ipAddress, _device.HttpsSupported, _device.SnmpUserName, _device.SnmpPassword);
                    token = result.access_token;
                    clientId = result.clientId;
                }
                else
                {
                    token = GetHttpToken(ipAddress, _device.HttpsSupported, _device.Community);
                }

                if (token == null)
                {
                    GlobalMethods.Log("ERROR: Access token not received!");
                    ErrorLogger.addToLog("HTTP Command", "Access token not received!", LogLevel.Error);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }

                var uri = new Uri(String.Format("{0}://{1}/api/v1/operations/software-upgrade/backup", GetHttpPrefix(_device.HttpsSupported), FormatIpAddressString(ipAddress)));

                ErrorLogger.addToLog("HTTP Command", string.Format("URI: {0} BackupFileName: {1}", uri, _settings.SwuBackupFolderPath), LogLevel.Error);
                // Progress is set to 20 only on the HTTP route, before the download starts.
                _device.Progress = 20;

                WebClient client = new WebClient();
                
                // The extra true argument asks FillHttpHeaders for the headers this backup
                // download needs; HttpDownloadFileComplited handles the finished download.
                FillHttpHeaders(client.Headers, _device.AgentVersion, token, clientId, true);
                client.DownloadFileCompleted += HttpDownloadFileComplited;
                client.DownloadFileAsync(uri, Path.Combine(_settings.SwuBackupFolderPath, deviceBackupFile));

                ErrorLogger.addToLog("HTTP Command", "HTTP file upload started...", LogLevel.Warning);

                // This route does not reset _samplingTimeOutCount, so the HTTP timeout counts on
                // from the counter's last value.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuHttpTransferring), 4000, SchedulerFired);
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog("HTTP file upload failed! " + exception.Message, exception.StackTrace);
                SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
            }
        }

       

        /// <summary>Called when [uploading finished].</summary>
        public virtual void OnUploadingFinished()
        {
            // Only the device is notified here. No command is sent and the scheduler is not
            // touched.
            _device.BackupFinished();
        }

        /// <summary>Called when the backup download has finished.</summary>
        public void DownloadingBackupFinished()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);
            // Sends the delete-file command, formatted with the package size in bytes, to clean up
            // after the backup download. After that it follows the same deleting-file poll as
            // OnDeletingFile.
            _device.SetAttributeData(MibAttributes.ulcSwCommand, String.Format(ULC_SWU_COMMAND_DELETE_SWU_FILE, _device.PackageSizeInBytes));

            ErrorLogger.addToLog("SNMP command", "OnUploadingFinished on device: " + _device.SiteName);

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in DownloadingBackupFinished operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }
                
                // ulcSwuDeletingFile is not in this class's switch, so the base SchedulerFired
                // handles it.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuDeletingFile), 10000, SchedulerFired);
            });
        }
        /// <summary>Called when [backup].</summary>
        public void OnBackuping()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);
            _device.NumOfRetries = SNMP_RETIES_3;

            // Starts the checking-file poll before the backup command, as OnCheckingFile does.
            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuCheckingFile), STATE_SAMPLING_INTERVAL, SchedulerFired);
            // The backup command carries the local time in d/M/yyyy HH:mm:ss format.
            _device.SetAttributeData(MibAttributes.ulcSwCommand, String.Format(ULC_SWU_COMMAND_BACKUP, DateTime.Now.ToString("d/M/yyyy HH:mm:ss")));
            ErrorLogger.addToLog("SNMP command", "OnBackuping on device: " + _device.SiteName);

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnBackuping operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }
                
                // When the backup command succeeds, the uploading-file action is scheduled 10000
                // ms later.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuUploadingFile), 10000, SchedulerFired);
            });
        }

        /// <summary>Called when [deleting file].</summary>
        /// <summary>Delete with arguments (the restore flows tell a cancel apart): the upgrade's plain delete.</summary>
        public void OnDeletingFileExt(object[] args)
        {
            // The arguments are not used here, so this behaves exactly like OnDeletingFile.
            OnDeletingFile();
        }

        public void OnDeletingFile()
        {
            //Check if not aborted externally
            if (_device.Status == SwuStatus.Aborted)
                return;

            Thread.Sleep(200);
            _device.SetAttributeData(MibAttributes.ulcSwCommand, String.Format(ULC_SWU_COMMAND_DELETE_SWU_FILE, _device.PackageSizeInBytes));
            ErrorLogger.addToLog("SNMP command", "OnDeletingFile on device: " + _device.SiteName);

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.iNoInterrupt, eventArgs =>
            {
                if (eventArgs.Error != null)
                {
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + eventArgs.Responce.SnmpMsgID, "Timeout oocured in OnDeletingFile operation on device: " + (_device.OriginalIp ?? _device.IpAddress) + " SId - " + _device.SessionId);
                    SendEvent(SwuUlcEventIds.Snmp, new object[] { "snmp" });
                    return;
                }
                
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.ulcSwuDeletingFile), 10000, SchedulerFired);
            });
        }

        /// <summary>Called when [upgrading finished].</summary>
        public virtual void OnUpgradingFinished()
        {
            // Finished and StartedSwuNoReset are the only differences between the two finish
            // paths; both go through UpgradeFinishedInternal.
            UpgradeFinishedInternal(SwuStatus.Finished);
        }

        public void OnUpgradingFinishedNoReset()
        {
            UpgradeFinishedInternal(SwuStatus.StartedSwuNoReset);
        }

        public void OnComparingPackage()
        {
            // Only queues a device query here. No event is sent from this method.
            _device.InsertQueryToQueue(GlobalConsts.eQueryStages.checkComparingPackage);
        }
        /// <summary>Called when [error occured].</summary>
        /// <param name="args">The arguments.</param>
        public void OnErrorOccured(object[] args)
        {
            ProcessErrorInternal(args, false);
        }

        public void OnTimeoutOccured(object[] args)
        {
            ProcessErrorInternal(args, true);
        }

        private void ProcessErrorInternal(object[] args, bool isTimeoutError)
        {
            // Stops all polling first, so no scheduled action can send another event after the
            // error has been handled.
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuCheckingFile);
            StopScheduler();

            if (args != null && args.Length > 0)
            {
                // An "snmp" marker aborts the run only if the device has not already finished
                // successfully. In that case args[0] is instead parsed as a status name.
                if (args[0].Equals("snmp") && !_device.IsFinishedSuccessfully)
                {
                    _device.Status = SwuStatus.Aborted;
                }
                else
                {
                    SwuStatus status;
                    // Parsing is case-sensitive. Enum.TryParse also accepts numeric strings, and
                    // if parsing fails the current status stays as it is.
                    if (Enum.TryParse(args[0].ToString(), false, out status))
                    {
                        _device.Status = status;
                    }
                    
                }
            }
            else
            {
                // With no arguments the status becomes Error. A timeout records the timeout
                // message, and any other error queues a reset check instead.
                _device.Status = SwuStatus.Error;

                if (isTimeoutError)
                {
                    _device.UpdateSwuError(GlobalResource.SwuAndBackupTimeout);
                }
                else
                {
                    _device.InsertQueryToQueue(GlobalConsts.eQueryStages.checkReset);
                }
            }

                // Runs on every error path, so the device is always released and set mode is
                // allowed again.
                _device.ProccessFinished();
            _device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.eAllow);
        }

        /// <summary>Called when [initialize].</summary>
        public virtual void OnInit()
        {
            _device.ClearSwuData();
        }
        #endregion

        public override void ProcessSamePackage()
        {
            // For example, with TwoStepResetSupported true and _cancelReset true this sends
            // TwoStepResetCanceled; if either is false it sends SamePackage.
            SwuUlcEventIds stateEventId = _device.TwoStepResetSupported && _cancelReset ? SwuUlcEventIds.TwoStepResetCanceled : SwuUlcEventIds.SamePackage;

            SendEvent(stateEventId);
        }

        public override void ProcessEmptyMetadata()
        {
            SendEvent(SwuUlcEventIds.EmptyMetadata);
        }

        protected virtual void ProcessTranferingAction(SchedulerData schedulerData)
        {
            GlobalMethods.Log("SWU SchedulerFired - ulcSwuTransferring");
            // The counter goes up before the checks, so the timeout fires on the 151st sample. At
            // one sample every 4000 ms that is about ten minutes.
            _samplingTimeOutCount++;
            GlobalMethods.Log(String.Format("SWU SchedulerFired - ulcSwuTransferring (sample {0}).", _samplingTimeOutCount));
            // Status is checked before the timeout, so a transfer that ends on the last sample
            // still reports TransferFinished, or Snmp on Error, and not TimeOut.
            if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);
                SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error ? SwuUlcEventIds.Snmp : SwuUlcEventIds.TransferFinished);
                return;
            }

            if (_samplingTimeOutCount > 150)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);
                SendEvent(SwuUlcEventIds.TimeOut);
            }
        }

        protected virtual void ProcessHttpTransferingAction(SchedulerData schedulerData, bool toSendEvent)
        {
            GlobalMethods.Log("SWU SchedulerFired - ulcSwuHttpTransferring");
            _samplingTimeOutCount++;

            // Only the timeout is handled here; the transfer result comes from the WebClient
            // completion handlers.
            if (_samplingTimeOutCount > 150)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);
                if (toSendEvent)
                {
                    SendEvent(SwuUlcEventIds.TimeOut);
                }
                else
                {
                    // Duo devices skip the state machine and go straight to ProcessErrorInternal
                    // with the "snmp" marker. That sets Aborted unless the device already finished
                    // successfully.
                    object[] errorData = { "snmp" };
                    OnTimeoutOccured(errorData);
                }
            }
        }

        protected override void SchedulerFired(object data)
        {
            var schedulerData = data as SchedulerData;
            // Data that is not a SchedulerData is ignored and does not reach the base handler.
            if (schedulerData != null)
            {
                switch (schedulerData.ActionName)
                {
                    case BLConsts.eMpScheduleActions.ulcSwuTransferring:
                        ProcessTranferingAction(schedulerData);
                        break;
                    case BLConsts.eMpScheduleActions.ulcSwuHttpTransferring:
                        // This uses the device's IsDuoDevice property. The download path uses the
                        // CPU-type check in IsHbsDuoDevice, a separate test.
                        bool toSendEvent = !_device.IsDuoDevice;
                        ProcessHttpTransferingAction(schedulerData, toSendEvent);
                        break;
                    case BLConsts.eMpScheduleActions.ulcSwuValidatingFile:
                    case BLConsts.eMpScheduleActions.ulcSwuValidatingUpgrade:
                        ProcessValiadtingAction(schedulerData.ActionName);
                        break;
                    default:
                        base.SchedulerFired(data);
                        break;
                }
                    
            }
        }

        protected void ProcessValiadtingAction(BLConsts.eMpScheduleActions actionName)
        {
            GlobalMethods.Log("SWU SchedulerFired - ulcSwuValidatingFile " + UlcDeviceSwuStatus);
            // The action is removed on every firing and re-added only while the device is still in
            // progress, which makes it a one-shot poll that re-arms itself.
            RemoveActionFromScheduler(actionName);

            if (UlcDeviceSwuStatus == UlcSmStatuses.InProccess)
            {
                AddActionToScheduler(new SchedulerData(actionName), STATE_SAMPLING_INTERVAL, SchedulerFired);
                return;
            }

            // TwoStepResetCanceled is possible only for ulcSwuValidatingUpgrade, the poll after
            // OnValidatingFile. The ulcSwuValidatingFile poll always leads to ValidationFinished.
            SwuUlcEventIds stateEventId = _device.TwoStepResetSupported && _cancelReset && actionName == BLConsts.eMpScheduleActions.ulcSwuValidatingUpgrade ? SwuUlcEventIds.TwoStepResetCanceled : SwuUlcEventIds.ValidationFinished;

            GlobalMethods.Log(String.Format("validating - twoStepResetSupported : {0} , next state : {1}, action name :{2}", _device.TwoStepResetSupported, stateEventId, actionName));
            
            // A device Error status overrides the chosen event and sends Snmp.
            SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error ? SwuUlcEventIds.Snmp : stateEventId);
        }

        protected override void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            _device.InsertQueryToQueue(query);
        }

        protected virtual void UpgradeFinishedInternal(SwuStatus status)
        {
            GlobalMethods.Log("UpgradeFinishedInternal - Enter. Status: " + status);

            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuCheckingFile);
            // Polling stops before the success flags are set. Because IsFinishedSuccessfully is
            // set, a later "snmp" error does not turn the status into Aborted.
            StopScheduler();

            GlobalMethods.Log("UpgradeFinishedInternal - After  StopScheduler");

            _device.Progress = 100;
            _device.IsFinishedSuccessfully = true;
            _device.Status = status;
            _device.ProccessFinished();

            GlobalMethods.Log("UpgradeFinishedInternal- After process finished");
        }

        private bool IsHbsDuoDevice()
        {
            // True only for the CPU_MILAN_2X CPU type.
            return _device.CpuType == GlobalConsts.eCPUId.CPU_MILAN_2X ? true : false;
        }
    }
}
