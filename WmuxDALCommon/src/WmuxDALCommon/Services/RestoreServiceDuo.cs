/*
 * Restore variant that always sends the file over FTP and carries the IP choice inside the
 * download command. It also supports a cancel that deletes the file, and routes device-reported
 * errors into the state machine.
 */
using System;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
namespace WmuxDALCommon.Services
{
    public class RestoreServiceDuo : RestoreService
    {
        /// <summary>
        /// Uses the protected base constructor, so both fields are set here, with
        /// RestoreStateMachineDuo in place of the base machine. The cast to hook
        /// RestoreErrorHandler requires the device to be a SwuDeviceUlcBase.
        /// </summary>
        public RestoreServiceDuo(ILinuxBackupRestore deviceToRestore)
        {
            _stateMachine = new RestoreStateMachineDuo(this);
            _device = deviceToRestore;
            ((SwuDeviceUlcBase)_device).SwuErrorHandler = RestoreErrorHandler;
        }

        /// <summary>
        /// Schedules the pre-transfer action, reports the operation, then goes straight to the FTP
        /// path; there is no HTTP option.
        /// </summary>
        public override void OnDownloadingFile()
        {
            AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring),
                     STATE_SAMPLING_INTERVAL, SchedulerFired);

            BLMethods.SendReportSwOperationToDevice((DeviceBase)_device, "Full Restore");
            OnDownloadingFileFtp();
        }

        protected override string GetDownloadCommandString()
        {
            string backupName = String.Format("backup_{0}.bin", System.Diagnostics.Process.GetCurrentProcess().Id);
            string password = FtpSecurityHelper.GetPassword(false);
            // PreserveIp true gives override_ip=false, and false gives override_ip=true.
            string preserveIp = String.Format("override_ip={0}", (!PreserveIp).ToString().ToLower());

            return String.Format(ULC_SWU_COMMAND_DOWNLOAD_BACKUP_FILE_DUO, "oduswu", password,
                                 FormatIpAddressString(_device.ManagerIp), "21", backupName, RestoreIndirectMode, preserveIp);
        }

        protected override void ProcessTranferingAction(SchedulerData schedulerData)
        {
            GlobalMethods.Log("REstoreServiceDuo SchedulerFired - ulcSwuTransferring");
            _samplingTimeOutCount++;
            if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);
                // On success the pre-transfer action is also removed before TransferingFinished;
                // on Error it is left for the error handling to remove.
                if (UlcDeviceSwuStatus != UlcSmStatuses.Error)
                {
                    RemoveActionFromScheduler(BLConsts.eMpScheduleActions.RestoreFileVadationPreTranferring);
                    SendEvent(SwuUlcEventIds.TransferingFinished);
                }
                else
                {
                    SendEvent(SwuUlcEventIds.Error);
                }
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

        protected override void SchedulerFired(object data)
        {
            var schedulerData = data as SchedulerData;
            if (schedulerData != null)
            {
                switch (schedulerData.ActionName)
                {
                    // After a cancel delete, FileValidated is raised when this action fires,
                    // without reading the unit status.
                    case BLConsts.eMpScheduleActions.DeletingFile:
                        GlobalMethods.Log("SWU SchedulerFired - ulcSwuDeletingFile");
                        RemoveActionFromScheduler(schedulerData.ActionName);
                        SendEvent(SwuUlcEventIds.FileValidated);
                        break;
                    default:
                        base.SchedulerFired(data);
                        break;
                }
            }
        }
        protected override int DeleteFileTimeout
        {
            get
            {
                return 6*1000;
            }
        }
        /// <summary>
        /// A "cancel" first argument deletes under the DeletingFile action handled above. Anything
        /// else is the plain delete with RestoreDeleteFileTimeout, here after 6 seconds.
        /// </summary>
        public override void OnDeletingFileExt(object[] args)
        {
            if (args != null && args.Length > 0 && args[0].Equals("cancel"))
            {
                OnDeletingFileInternal(BLConsts.eMpScheduleActions.DeletingFile);
            }
            else
            {
                base.OnDeletingFile();
            }
        }
        
        public override void OnInit()
        {
            UlcDeviceSwuStatus = UlcSmStatuses.None;
        }

        /// <summary>
        /// Set as the device's SwuErrorHandler: reports the failure with the device's message, then
        /// raises DeviceError.
        /// </summary>
        private void RestoreErrorHandler(string msg)
        {
            _device.BackupRestoreProccessFinished(false, msg);
            SendEvent(SwuUlcEventIds.DeviceError);
        }
    }
}
