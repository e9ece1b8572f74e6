/*
 * Runs a firmware upgrade on a ULC-capable device by sending it an SNMP command that makes it
 * fetch an image from this host over FTPS. Polling for the transfer starts before the command is
 * sent, and each poll checks the device's upgrade state. The upgrade ends with or without a reset,
 * depending on _cancelReset and device support. Every finish path puts the device back into normal
 * set mode.
 */
using System.Diagnostics;
using WmuxCommonCS;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using LogoFX.Async;
using System.Threading;

namespace WmuxDALCommon.SoftwareUpgrade
{
    internal class SwChangeServiceDuo : WmuxDALCommon.Services.SwChangeService
    {
        /// <summary>
        /// With cancelReset true, a device that supports two-step reset finishes without resetting.
        /// </summary>
        public SwChangeServiceDuo(SwuDeviceUlcBase device, bool cancelReset = false)
        {
            this._device = device;
            this._cancelReset = cancelReset;
        }

        public override void OnDownloadingFile()
        {
            // Returns early once the download has succeeded, so a repeated call does not start a
            // second transfer.
            if (SwuStatus.ftpDownloadSucceeded == _device.Status)
            {
                return;
            }
            Thread.Sleep(200);
            GlobalMethods.Log("SWU for Duo OnDownloadingFile ", false);
            
            _device.NumOfRetries = SNMP_RETIES_3;
            // Polling is scheduled before the command is sent, so it runs even if the SNMP request
            // then fails.
            AddActionToScheduler(new WmuxCommonCS.SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferring), STATE_SAMPLING_INTERVAL, SchedulerFired);

            object[] errorArgs = new object[] { "snmp" };
            // The process ID makes the image name unique per running instance; for example,
            // process 1234 requests "firmwareT_1234.bin".
            string fileName = string.Format("firmwareT_{0}.bin", Process.GetCurrentProcess().Id);
            
            string password = FtpSecurityHelper.GetPassword(false);
            _device.SetAttributeData(MibAttributes.ulcSwCommand, string.Format("3,1,ftps://{0}:{1}@{2}:{3}/{4}{5}", new object[]{ "oduswu",
                           password,
                           FormatIpAddressString(_device.ManagerIp),
                           "21",
                            fileName,
                           ""}));
            ErrorLogger.addToLog("SNMP command", "OnDownloadingFile on device: " + _device.SiteName);
            this._device.SetDataRequest(BLConsts.eMPBLInterrupts.SinglePacket, e =>
            {
                if (e.Error != null)
                {
                    // The log uses OriginalIp when it is set and falls back to IpAddress
                    // otherwise.
                    ErrorLogger.addToLog("SNMP Error- msg ID: " + e.Responce.SnmpMsgID, "Timeout oocured in OnDownloadingFile operation on device: "
                         + (_device.OriginalIp != null ? _device.OriginalIp : _device.IpAddress) + " SId - " + _device.SessionId);
                    OnErrorOccured(errorArgs);
                }
                else
                {
                    _samplingTimeOutCount = 0;
                    // The device is switched to firmware-download set mode only after it accepts
                    // the command.
                    _device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.firmwareBinaryDownload);
                    AddActionToScheduler(new WmuxCommonCS.SchedulerData(BLConsts.eMpScheduleActions.ulcSwuTransferCmdSent), 4000, SchedulerFired);
                }
            });
        }

        /// <summary>
        /// Left empty, so no initialisation step runs for this service.
        /// </summary>
        public override void OnInit()
        {
        }

        protected override void ProcessTranferingAction(WmuxCommonCS.SchedulerData schedulerData)
        {
            GlobalMethods.Log("SWU SchedulerFired - ulcSwuTransferring", false);
            _samplingTimeOutCount++;
            // Arguments stay empty for the error path and become "snmp" only for the timeout.
            object[] args = new object[] { };
            GlobalMethods.Log(string.Format("SWU SchedulerFired - ulcSwuTransferring (sample {0}).", _samplingTimeOutCount), false);
            if (UlcDeviceSwuStatus != UlcSmStatuses.InProccess)
            {
                RemoveActionFromScheduler(schedulerData.ActionName);

                if (UlcDeviceSwuStatus == UlcSmStatuses.Error)
                {
                    OnErrorOccured(args);
                }
                else
                {
                    // The no-reset finish needs both device support and the cancelReset flag;
                    // otherwise the normal finish runs.
                    if (_device.TwoStepResetSupported && this._cancelReset)
                    {
                        OnUpgradingFinishedNoReset();
                    }
                    else
                    {
                        OnUpgradingFinished();
                    }
                }
            }
            else
            {
                if (_samplingTimeOutCount > 150)
                {
                    args = new object[] { "snmp" };
                    RemoveActionFromScheduler(schedulerData.ActionName);
                    OnTimeoutOccured(args);
                }
            }
        }

        /// <summary>
        /// Adds a return to normal set mode after the base finish, on every path that goes through
        /// this override.
        /// </summary>
        protected override void UpgradeFinishedInternal(SwuStatus status)
        {
            base.UpgradeFinishedInternal(status);
            _device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.normal);
        }

        public override void OnUpgradingFinished()
        {
            // Calls the base method directly and then restores normal mode, which gives the same
            // result as the override above.
            base.UpgradeFinishedInternal(SwuStatus.done);
            _device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.normal);
        }
    }
}
