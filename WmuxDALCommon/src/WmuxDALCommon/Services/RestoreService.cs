/*
 * Drives a device's restore from a backup file; the restore state machine calls the step methods,
 * and they report back through SendEvent. The file reaches the unit in one of two ways: over FTP,
 * where an SNMP command makes the unit fetch it, or over HTTP(S), where the file is uploaded with
 * an access token. The later steps (validate, start the restore, delete the file) each write
 * ulcSwCommand over SNMP. Progress is followed by scheduler actions that SchedulerFired routes by
 * name, using UlcDeviceSwuStatus and the shared _samplingTimeOutCount.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ErrorLogger = WmuxCommonCS.ErrorLogger;
using GlobalConsts = WmuxCommonCS.GlobalConsts;
using GlobalMethods = WmuxCommonCS.GlobalMethods;
using GlobalResource = WmuxCommonCS.GlobalResource;
using BLConsts = WmuxCommonCS.BLConsts;

namespace WmuxDALCommon.Services
{
    public class RestoreService : SwChangeServiceBase, IRestoreService
    {
        #region ctor
        /// <summary>
        /// The unit being restored. Most steps cast it to DeviceBase, and other paths cast it to
        /// IDevice, IDeviceForSwu or SwuDeviceUlcBase, so the object must implement whatever types
        /// its path uses.
        /// </summary>
        protected ILinuxBackupRestore _device;
        public RestoreService(ILinuxBackupRestore deviceToRestore)
        {
            // The state machine is built before _device is set and receives this service, whose
            // step methods it calls.
            _stateMachine = new RestoreStateMachine(this);
            _device = deviceToRestore;
        }
        /// <summary>
        /// Leaves _stateMachine and _device unset, so a derived class such as RestoreServiceDuo
        /// must assign both itself.
        /// </summary>
        protected RestoreService()
        {
            
        }
        #endregion ctor

        /// <summary>
        /// Suffix for the FTP download command. For an IDevice it is "/Indirect" only when all of
        /// these hold: the device is an ICpe supporting SWU without IP; the sector's Bts (or the
        /// local device when there is no sector) is an IBts that also supports it; and that unit is
        /// not on an IPv6 link-local-only stack. The IndirectBackup setting is not read in that
        /// branch. For other devices the setting alone decides, and every other case gives an empty
        /// string.
        /// </summary>
        public string RestoreIndirectMode
        {
            get
            {
                if (_device is IDevice)
                {
                    IDevice anEmb =
                        IoC.Get<IDataAccess>().Sector != null ?
                        IoC.Get<IDataAccess>().Sector.Bts :
                        IoC.Get<IDataAccess>().DataLayer.LocalDevice;

                    if (_device is ICpe && ((IDevice) _device).Support.SwuWithoutIpSupported
                        && anEmb is IBts && anEmb.Support.SwuWithoutIpSupported
                        && GlobalConsts.IpStack.V6_OnlyLL != anEmb.IpParams.IPStack)
                        return "/Indirect";
                }
                else if (_settings.IndirectBackup)
                    return "/Indirect";

                return "";
            }
        }

        private ILinuxBackupRestore DeviceBackupRestore
        {
            get { return _device; }
        }

        protected override void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            DeviceBackupRestore.InsertQueryToQueue(query);
        }

        /// <summary>
        /// Runs on each RestoreTransfer firing. A status other than InProccess ends polling with
        /// Error or TransferingFinished. While the status stays InProccess, the firing that takes
        /// the counter to 151 removes the action and raises Timeout. OnDownloadingFileFtp zeroes
        /// the counter before scheduling this action.
        /// </summary>
        protected virtual void ProcessTranferingAction(SchedulerData schedulerData)
        {
            GlobalMethods.Log("REstoreService SchedulerFired - ulcSwuTransferring");
            _samplingTimeOutCount++;
            if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);
                SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error
                        ? SwuUlcEventIds.Error
                        : SwuUlcEventIds.TransferingFinished);
            }
            else
            {
                if (_samplingTimeOutCount > 150)
                {
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    SendEvent(SwuUlcEventIds.Timeout);
                }
            }
        }

        /// <summary>
        /// Data that is not a SchedulerData is dropped without reaching the base. Names not matched
        /// here, such as RestoreFileVadationPreTranferring and RestoreTimeout, go to
        /// base.SchedulerFired.
        /// </summary>
        protected override void SchedulerFired(object data)
        {
            var schedulerData = data as SchedulerData;
            if (schedulerData != null)
            {
                switch (schedulerData.ActionName)
                {
                    case BLConsts.eMpScheduleActions.RestoreTransfer:
                        ProcessTranferingAction(schedulerData);
                        break;

                    // This action never reads upload progress; it only counts firings and raises
                    // Timeout past 150.
                    case BLConsts.eMpScheduleActions.HttpTransfer:
                        GlobalMethods.Log("SWU SchedulerFired - ulcSwuHttpTransferring");
                        _samplingTimeOutCount++;
                        if (_samplingTimeOutCount > 150)
                        {
                            RemoveActionFromScheduler(schedulerData.ActionName);
                            SendEvent(SwuUlcEventIds.Timeout);
                        }
                        break;

                    // Polls validation as a one-shot action. It removes itself and, while the unit
                    // is still InProccess, re-adds itself at STATE_SAMPLING_INTERVAL; any other
                    // status ends with Error or FileValidated. No firing count limits this loop.
                    case BLConsts.eMpScheduleActions.RestoreFileVadation:
                        GlobalMethods.Log("SWU SchedulerFired - ulcSwuValidatingFile " + UlcDeviceSwuStatus);
                        RemoveActionFromScheduler(schedulerData.ActionName);
                        if (UlcDeviceSwuStatus == UlcSmStatuses.InProccess)
                        {
                            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreFileVadation),
                                                 STATE_SAMPLING_INTERVAL, SchedulerFired);
                        }
                        else
                        {
                            SendEvent(UlcDeviceSwuStatus == UlcSmStatuses.Error
                                    ? SwuUlcEventIds.Error
                                    : SwuUlcEventIds.FileValidated);
                        }
                        break;
                    
                    default:
                        base.SchedulerFired(data);
                        break;
                }
            }
        }

        public override void MetadataUpdated()
        {
            base.MetadataUpdated();
        }

        /// <summary>
        /// Schedules RestoreFileVadationPreTranferring, which the base handles, then writes the
        /// validate-restore command. An SNMP failure raises Error tagged "snmp", the argument
        /// OnErrorOccured and OnTimeoutOccured check for. On success, validation polling starts 6
        /// seconds later.
        /// </summary>
        public void OnCheckingFile()
        {
            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring),
                                 STATE_SAMPLING_INTERVAL, SchedulerFired);

            GlobalMethods.Log("SWU OnCheckingFile");

            ((DeviceBase)_device).SetAttributeData(MibAttributes.ulcSwCommand, ULC_SWU_COMMAND_VALIDATE_RESTORE);
            
            ((DeviceBase)_device).SetDataRequest(BLConsts.eMPBLInterrupts.NONE, e =>
            {
                // Handle SNMP communication error
                if (e.Error != null)
                {
                    SendEvent(SwuUlcEventIds.Error, "snmp");
                }
                // Send command succeeded
                else
                {
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreFileVadation),
                                         6 * 1000, SchedulerFired);
                }
            });
        }

        /// <summary>
        /// Moves the backup file to the unit. If BLMethods.UseFtpForDevice returns true for the
        /// device and the FtpFileTransferring setting (false when unset), the FTP path runs and
        /// this method returns. Otherwise the file is uploaded over HTTP or HTTPS, and any
        /// exception on that path is logged and becomes Error.
        /// </summary>
        public virtual void OnDownloadingFile()
        {
            GlobalMethods.Log("backup OnDownloadingFile");

            var useFtpForBackup = _settings.FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice((LogoFX.Data.IModel)_device, useFtpForBackup))
            {
                // Using FTP
                OnDownloadingFileFtp();
                return;        
            }

            // Using HTTP(S)
            try
            { 

                var ipAddressMe = GetIpAddressForDevice(_device);

                // HTTPS is chosen when an IDeviceForSwu reports HttpsSupported, or when another
                // device's web protocol state is Enabled_Https or ActiveOnly_Https.
                var useHttpsForDevice = _device is IDeviceForSwu
                                            ? ((SwuDeviceUlcBase)_device).HttpsSupported
                                            : ((IDevice)_device).GlobalData.WebProtocolState == GlobalConsts.eWISupportState.Enabled_Https || 
                                              ((IDevice)_device).GlobalData.WebProtocolState == GlobalConsts.eWISupportState.ActiveOnly_Https;
                
                ErrorLogger.addToLog("HTTP Command", "IPAddress " + ipAddressMe, LogLevel.Info);

                // Community, SNMP user name and password come from IRuntimeSettings when it is
                // registered, otherwise from the device.
                var community = IoC.Get<IRuntimeSettings>() != null
                    ? IoC.Get<IRuntimeSettings>().ReadWriteCommunity
                    : ((SwuDeviceUlcBase)_device).Community;

                var agentVersion = _device is IDeviceForSwu 
                    ? ((SwuDeviceUlcBase) _device).AgentVersion 
                    : ((IDevice) _device).AgentVersion;
                var snmpUserName = IoC.Get<IRuntimeSettings>() != null
                    ? IoC.Get<IRuntimeSettings>().SnmpUserName
                    : ((SwuDeviceUlcBase) _device).SnmpUserName;
                 var snmpPassword = IoC.Get<IRuntimeSettings>() != null
                    ? IoC.Get<IRuntimeSettings>().SnmpPassword
                    : ((SwuDeviceUlcBase) _device).SnmpPassword;

                string httpToken;
                var clientId = string.Empty;
                // Agents at AV_4_9_75 or later get an extended token that also carries a client
                // id. Older agents get a plain token obtained with the community, and clientId
                // stays empty.
                if (agentVersion >= AV_4_9_75)
                {
                    var accessToken = GeExtendedHttpToken(ipAddressMe, useHttpsForDevice, snmpUserName, snmpPassword);
                    httpToken = accessToken.access_token;
                    clientId = accessToken.clientId;
                }
                else
                {
                    httpToken = GetHttpToken(ipAddressMe, useHttpsForDevice, community);
                }
                if (httpToken == null)
                {
                    GlobalMethods.Log("ERROR: Access token not received!");
                    ErrorLogger.addToLog("HTTP Command", "Access token not received!", LogLevel.Info);
                    SendEvent(SwuUlcEventIds.Error);
                    return;
                }

                // Posts BackupFileName to the unit's software-upgrade upload endpoint with
                // mode=restore.
                var httpUri = new Uri(string.Format("{0}://{1}/api/v1/operations/software-upgrade/upload?mode=restore", GetHttpPrefix(useHttpsForDevice), FormatIpAddressString(ipAddressMe)));
                var webClient = new WebClient();
                FillHttpHeaders(webClient.Headers, agentVersion, httpToken, clientId, false);
                // The upload is asynchronous, and its result arrives through
                // HttpUploadFileComplited, not through the scheduler.
                webClient.UploadFileCompleted += HttpUploadFileComplited;
                webClient.UploadFileAsync(httpUri, "POST", BackupFileName);
                ErrorLogger.addToLog("HTTP Command", "HTTP file upload started...", LogLevel.Event);
                // The HttpTransfer action first fires after 4 seconds and only guards against an
                // upload that never completes.
                AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.HttpTransfer),
                                     4 * 1000, SchedulerFired);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("HTTP file upload failed!" + ex.Message, ex.StackTrace);
                SendEvent(SwuUlcEventIds.Error);
            }
        }

        /// <summary>
        /// Sends the same validate-restore command and starts the same 6-second validation polling
        /// as OnCheckingFile, without the pre-transfer action.
        /// </summary>
        public void OnValidatingFile()
        {
            ((DeviceBase)_device).SetAttributeData(MibAttributes.ulcSwCommand, ULC_SWU_COMMAND_VALIDATE_RESTORE);

            ((DeviceBase)_device).SetDataRequest(BLConsts.eMPBLInterrupts.NONE, e =>
            {
                // Handle SNMP communication error
                if (e.Error != null)
                {
                    SendEvent(SwuUlcEventIds.Error, "snmp");
                }
                // Send command succeeded
                else
                {
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreFileVadation),
                                         6 * 1000, SchedulerFired);
                }
            });

        }

        /// <summary>
        /// Writes the delete command built with PackageSizeInBytes, then schedules the caller's
        /// action after DeleteFileTimeout. The action name decides what the firing means:
        /// RestoreDeleteFileTimeout for a plain delete, or DeletingFile for a cancel in
        /// RestoreServiceDuo.
        /// </summary>
        protected void OnDeletingFileInternal(BLConsts.eMpScheduleActions actionName)
        {
            ((DeviceBase)_device).SetAttributeData(MibAttributes.ulcSwCommand, 
                String.Format(ULC_SWU_COMMAND_DELETE_SWU_FILE, PackageSizeInBytes));

            ((DeviceBase)_device).SetDataRequest(BLConsts.eMPBLInterrupts.NONE, e =>
            {
                // Handle SNMP communication error
                if (e.Error != null)
                {
                    SendEvent(SwuUlcEventIds.Error, "snmp");
                }
                // Send command succeeded
                else
                {
                    AddActionToScheduler(new SchedulerData(actionName),
                                         DeleteFileTimeout, SchedulerFired);
                }
            });
        }

        /// <summary>
        /// Delay before the delete action fires: 10 seconds here, 6 in RestoreServiceDuo.
        /// </summary>
        protected virtual int DeleteFileTimeout
        {
            get
            {
                return 10 * 1000;
            }
        }

        public virtual void OnDeletingFile()
        {
            OnDeletingFileInternal(BLConsts.eMpScheduleActions.RestoreDeleteFileTimeout);
        }

        /// <summary>
        /// The pre-transfer action is removed and the scheduler stopped first, so no poll fires
        /// after the restore has ended. An "snmp" first argument, from a failed SNMP write, is
        /// reported as a failed finish with the timeout text. Any other error, including null args,
        /// queues BackupRestoreFinishedOnProblem on the device.
        /// </summary>
        public void OnErrorOccured(object[] args)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring);

            StopScheduler();

            if (args != null && args.Length > 0 && args[0].Equals("snmp"))
            {
                _device.BackupRestoreProccessFinished(false, GlobalResource.SwuAndBackupTimeout);
            }
            else
            {
                _device.InsertQueryToQueue(GlobalConsts.eQueryStages.BackupRestoreFinishedOnProblem);
            }
        }

        /// <summary>
        /// Does the same cleanup as OnErrorOccured. An "snmp" timeout finishes the restore as
        /// failed; any other timeout only sets the timeout text as the device's SWU error.
        /// </summary>
        public void OnTimeoutOccured(object[] args)
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring);
            StopScheduler();

            if (args != null && args.Length > 0 && args[0].Equals("snmp"))
            {
                _device.BackupRestoreProccessFinished(false, GlobalResource.SwuAndBackupTimeout);
                return;
            }

            _device.UpdateSwuError(GlobalResource.SwuAndBackupTimeout);
        }
        
        /// <summary>
        /// Resets the status so the checks of a new run start from None.
        /// </summary>
        public virtual void OnInit()
        {
            UlcDeviceSwuStatus = UlcSmStatuses.None;
        }
        
        public void OnGettingMetadata()
        {
            _device.InsertQueryToQueue(GlobalConsts.eQueryStages.GetBackupSetData);
        }

        /// <summary>
        /// Read by OnRestoring: true sends 0 in the start-restore command, false sends 1.
        /// </summary>
        public bool PreserveIp { protected get; set; }

        /// <summary>
        /// Reports the operation to the device, then writes the start-restore command. On success
        /// only RestoreTimeout is scheduled, after RESTORING_TIMEOUT, for the base to handle; no
        /// status polling is added here.
        /// </summary>
        public void OnRestoring()
        {
            BLMethods.SendReportSwOperationToDevice((DeviceBase)_device, "Full Restore");

            ((DeviceBase)_device).SetAttributeData(MibAttributes.ulcSwCommand, String.Format(ULC_SWU_COMMAND_START_RESTORE, PreserveIp ? 0 : 1));

            ((DeviceBase)_device).SetDataRequest(BLConsts.eMPBLInterrupts.NONE, e =>
            {
                // Handle SNMP communication error
                if (e.Error != null)
                {
                    SendEvent(SwuUlcEventIds.Error, "snmp");
                }
                // Send command succeeded
                else
                {
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreTimeout),
                                         RESTORING_TIMEOUT, SchedulerFired);
                }
            });
        }

        /// <summary>
        /// On success, stops all scheduler work before reporting success with an empty message.
        /// </summary>
        public void OnRestoringFinished()
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring);

            StopScheduler();

            _device.BackupRestoreProccessFinished(true, String.Empty);
        }

        public void OnCheckingFileFailed()
        {
            _device.RestoreValidationFinished(false, "No valid backup exist");
        }

        public long PackageSizeInBytes { protected get; set; }

        public string BackupFileName { protected get; set; }

        /// <summary>
        /// The unit fetches the file itself. The firing count is zeroed right before
        /// RestoreTransfer is scheduled, because ProcessTranferingAction times out on it. The first
        /// check comes after 4 seconds.
        /// </summary>
        protected void OnDownloadingFileFtp()
        {
            string downloadCommandString = GetDownloadCommandString();

            GlobalMethods.Log("RestoreService - download command prepared");

            GlobalMethods.Log("OnDownloadingFileFtp - command sent.");

            ((DeviceBase)_device).SetAttributeData(MibAttributes.ulcSwCommand, downloadCommandString);
            ((DeviceBase)_device).SetDataRequest(BLConsts.eMPBLInterrupts.NONE, e =>
            {
                if (e.Error != null)
                {
                    // Handle SNMP communication error
                    SendEvent(SwuUlcEventIds.Error, "snmp");
                }
                else
                {
                    // Send command succeeded
                    _samplingTimeOutCount = 0;
                    AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreTransfer),
                                         4 * 1000, SchedulerFired);    
                }
            });
        }

        /// <summary>
        /// Builds the FTP fetch command from several parts: the fixed user name, a password from
        /// FtpSecurityHelper, this manager's address, port 21, a file name holding the process id
        /// (process 4242 gives backup_4242.bin), and the RestoreIndirectMode suffix.
        /// </summary>
        protected virtual string GetDownloadCommandString()
        {
            string backupName = String.Format("backup_{0}.bin", Process.GetCurrentProcess().Id);
            string password = FtpSecurityHelper.GetPassword(false);

            return String.Format(ULC_SWU_COMMAND_DOWNLOAD_BACKUP_FILE, "oduswu", password,
                       FormatIpAddressString(_device.ManagerIp), "21", backupName,
                       RestoreIndirectMode);
        }

        /// <summary>
        /// An IDevice on an IPv6 link-local-only stack is reached by its IPv6Address, any other
        /// IDevice by IPAddress. A device that is not an IDevice is read as IDeviceForSwu through
        /// _device.
        /// </summary>
        private string GetIpAddressForDevice(ILinuxBackupRestore device)
        {
            string ipAddressMe;
            if (device is IDevice)
            {
                IDevice deviceForSwuBase = device as IDevice;
                ipAddressMe = deviceForSwuBase.IpParams.IPStack == GlobalConsts.IpStack.V6_OnlyLL ? deviceForSwuBase.IpParams.IPv6Address : deviceForSwuBase.IpParams.IPAddress;
            }
            else
            {
                ipAddressMe = ((IDeviceForSwu)_device).IpAddress;
            }
            return ipAddressMe;
        }

        #region Steps of the upgrade flow, which the restore state machines never enter
        // RestoreStateMachine(Duo) call only the restore steps above; these members of the shared
        // ISwChangeService contract only log.
        private void NotARestoreStep(string step)
        {
            GlobalMethods.Log("RestoreService: " + step + " is not a step of a restore; ignored", false);
        }

        public void OnUpgrading() { NotARestoreStep("OnUpgrading"); }
        public void OnUploadingFile() { NotARestoreStep("OnUploadingFile"); }
        public void OnUploadingFinished() { NotARestoreStep("OnUploadingFinished"); }
        public void OnUpgradingFinishedNoReset() { NotARestoreStep("OnUpgradingFinishedNoReset"); }
        public void OnBackuping() { NotARestoreStep("OnBackuping"); }
        public void OnUpgradingFinished() { NotARestoreStep("OnUpgradingFinished"); }
        public void OnComparingPackage() { NotARestoreStep("OnComparingPackage"); }
        public void DownloadingBackupFinished() { NotARestoreStep("DownloadingBackupFinished"); }

        /// <summary>Delete with arguments: the plain restore delete (RestoreServiceDuo tells a cancel apart).</summary>
        public virtual void OnDeletingFileExt(object[] args)
        {
            OnDeletingFile();
        }

        /// <summary>The unit refused the restore file: the same end as any other error of the restore.</summary>
        public void OnValidatingError()
        {
            OnErrorOccured(null);
        }
        #endregion
    }
}
