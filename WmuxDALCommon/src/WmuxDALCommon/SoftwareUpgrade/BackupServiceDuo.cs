/*
 * Backs up a device's configuration by having it push a file to this host over FTP, then polls the
 * device's upgrade state machine until the transfer ends. OnUploadingFile builds the file name,
 * sends the upload command over SNMP and, if the command is accepted, schedules a repeating
 * transfer poll. ProcessTranferingAction runs on each poll and ends the job through
 * OnUploadingFinished, an error or a timeout. The _fromConfig field picks the rules both for
 * indirect mode and for how the file name is built.
 */
using System;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxCommonCS;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxDALCommon.Utilites;

namespace WmuxDALCommon.SoftwareUpgrade
{
    class BackupServiceDuo : WmuxDALCommon.Services.SwChangeService , IBackupService
    {
        /// <summary>
        /// When true, indirect mode and the file name come from the device and network state; when
        /// false, they come from _settings.
        /// </summary>
        public bool _fromConfig;

        /// <summary>
        /// Stores the device in the inherited _device field, which every later step reads and
        /// updates.
        /// </summary>
        public BackupServiceDuo(SwuDeviceUlcBase device)
        {
            this._device = device;
        }

        /// <summary>
        /// Returns "/Indirect" or an empty string, and OnUploadingFile compares against that exact
        /// text.
        /// </summary>
        public string BackupIndirectModeFromConfig
        {
            get
            {
                if (_fromConfig)
                {
                    // The reference device is the sector's base station when a sector exists,
                    // otherwise the local device.
                    IDevice indirectBaceDevice;
                    if (IoC.Get<IDataAccess>().Sector != null)
                        indirectBaceDevice = IoC.Get<IDataAccess>().Sector.Bts;
                    else
                        indirectBaceDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;

                    // All four conditions must hold for indirect mode: the target is a CPE that
                    // supports upgrade without IP, the reference device is a base station with the
                    // same support, its IP stack is not IPv6-only, and the
                    // indirect-for-SNMP/RADIUS setting is off.
                    if (_device is ICpe && ((IDevice)_device).Support.SwuWithoutIpSupported
                       && indirectBaceDevice is IBts && indirectBaceDevice.Support.SwuWithoutIpSupported
                       && GlobalConsts.IpStack.Ipv6Only != indirectBaceDevice.IpParams.IPStack
                       && !IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius)
                        return "/Indirect";
                    else
                        return "";
                }
                else
                {
                    // Outside config mode the user's IndirectBackup setting alone decides.
                    if (_settings.IndirectBackup)
                        return "/Indirect";
                    else
                        return "";
                }
            }
        }

        /// <summary>
        /// Does nothing unless BLMethods.UseFtpForDevice approves FTP for this device.
        /// </summary>
        public override void OnUploadingFile()
        {
           string backupFileName;
            bool useFtp = _settings.FtpFileTransferring ?? false;
            string managerIp = BLMethods.GetDeviceIpForSwuTransfer(_device, _settings);

            if (BLMethods.UseFtpForDevice(_device, useFtp))
            {
                string managerForDownloadFile;
                if (_fromConfig)
                {
                    // Colons become dashes so IPv6 addresses fit in a file name, e.g. device
                    // "Site1", IP "fe80::1" gives "Site1_at_HBS_fe80--1_<dd.MM.yyyy>.backupl".
                    if (BackupIndirectModeFromConfig.Equals("/Indirect"))
                        backupFileName = string.Format("{0}_at_HBS_{1}_{2}.backupl", GlobalMethods.ValidateStringForFileName(((IDevice)_device).Name),
                            ((IDevice)_device).IpParams.IPAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    else
                        backupFileName = string.Format("{0}_{1}.backupl", ((IDevice)_device).IpParams.IPAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));

                    // In config mode the file name is stored on the device's ILinuxBackupRestore
                    // view, and the download target comes from it as well.
                    managerForDownloadFile = (_device as ILinuxBackupRestore).ManagerIp;
                    (_device as ILinuxBackupRestore).RemoteFilePath = backupFileName;
                }
                else
                {
                    if (BackupIndirectModeFromConfig.Equals("/Indirect"))
                        backupFileName = string.Format("{0}_at_HBS_{1}_{2}.backupl", GlobalMethods.ValidateStringForFileName(_device.Name),
                            _device.IpAddress.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));
                    else
                        backupFileName = string.Format("{0}_{1}.backupl", managerIp.Replace(":", "-"), DateTime.Now.ToString("dd.MM.yyyy"));

                    _device.RemoteFilePath = backupFileName;
                    managerForDownloadFile = _device.ManagerIp;
                     // Progress and status are set only in this branch; the config branch leaves
                     // them unchanged.
                     _device.Progress = 50; 
                     _device.Status = SwuStatus.backupLinuxSystem;
                }

                BLMethods.SendReportSwOperationToDevice(_device, "Backup");

                var password = FtpSecurityHelper.GetPassword(false);
                // If no password is produced, the command is never sent and an error event ends
                // the attempt.
                if (string.IsNullOrEmpty(password))
                {
                    GlobalMethods.Log("BackupServiceDuo OnUploadingFile empty password generated", false);
                    SendEvent(SwuUlcEventIds.ulcEventErrorOccurredWithMessage, "snmp");
                    return;

                }
                // Arguments in order: user, password, manager IP, port 21, file name, an empty
                // field and the current time as d/M/yyyy HH:mm:ss.
                string cmdToSend = string.Format(ULC_SWU_COMMAND_UPLOAD_SWU_FILE_DUO,
                        new object[] { "odubackup",
                                       password,
                                       FormatIpAddressString(managerForDownloadFile), 
                                       "21",
                                       backupFileName,
                                       "",
                                       string.Format("{0:d/M/yyyy HH:mm:ss}", DateTime.Now)
                        });

                _device.SetAttributeData(MibAttributes.ulcSwCommand, cmdToSend);
                // The password is masked before the command is written to the log.
                GlobalMethods.Log("BackupService OnUploadingFile cmdSennt : " + cmdToSend.Replace(password, "****"), false);
                this._device.SetDataRequest(BLConsts.eMPBLInterrupts.SinglePacket, e =>
                {
                    if (e.Error != null)
                    {
                        SendEvent(SwuUlcEventIds.ulcEventErrorOccurredWithMessage, "snmp");
                    }
                    else
                    {
                        // The sample counter is reset only after the device accepts the command,
                        // so the 150-sample limit counts from that point.
                        _samplingTimeOutCount = 0;
                        AddActionToScheduler(new WmuxCommonCS.SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferring), STATE_SAMPLING_INTERVAL, SchedulerFired);
                        AddActionToScheduler(new WmuxCommonCS.SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferCmdSent), 4000, SchedulerFired);
                    }
                });
            }
        }
        
        /// <summary>
        /// Stops polling and the scheduler before marking the device done, so no poll can run after
        /// completion.
        /// </summary>
        public override void OnUploadingFinished()
        {
            RemoveActionFromScheduler(BLConsts.eMpScheduleActions.ulcSwuTransferring);
            StopScheduler();
            _device.Progress = 100;
            _device.IsFinishedSuccessfully = true;
            _device.Status = SwuStatus.done;
            _device.ProccessFinished();
        }

        protected override void ProcessTranferingAction(WmuxCommonCS.SchedulerData schedulerData)
        {
            GlobalMethods.Log("SWU SchedulerFired - ulcSwuTransferring", false);
            // Each poll adds one to the counter; the 151st poll that still finds the job in
            // progress triggers the timeout.
            _samplingTimeOutCount++;
            object[] args = new object[] { "snmp" };
            GlobalMethods.Log(string.Format("SWU SchedulerFired - ulcSwuTransferring (sample {0}).", _samplingTimeOutCount), false);
            // Any state other than InProccess ends polling: Error reports a failure with "snmp",
            // and every other state counts as success.
            if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);

                if (UlcDeviceSwuStatus == UlcSmStatuses.Error)
                {
                    OnErrorOccured(args);
                }
                else
                {
                    OnUploadingFinished();
                }
            }
            else
            {
                if (_samplingTimeOutCount > 150)
                {
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    OnTimeoutOccured(args);
                }
            }
        }

        public string BackupFileName { get; set; }
    }
}
