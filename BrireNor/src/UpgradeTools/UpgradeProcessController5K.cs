/*
 * Drives a software upgrade over base-station, CPE and ULC devices on top of the SNMP-based
 * controller. StartThreadProcess opens security and sets bases read-only before the base class
 * process starts. Each device then enters DoUpgradeAsYouCan, which may first make it configurable
 * and then calls StartDeviceUpggradeInternal. That method takes a VxWorks-to-Linux path, a ULC
 * path driven by backup and upgrade callbacks, or the file-based ExecuteUpgradeProcess path.
 * Per-device completion goes to BtsFinished or the thread pool mechanism, and FinishAllDevicesSwu
 * completes the run once no device is in process. The FTPS upload stores the ULC package size that
 * ULC devices later receive.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BrireNor.Helpers;
using System.Text;
using LogoFX.Async;
using System.IO;
using System.Diagnostics;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using ZalmeRio.Ftps;
using Caliburn.Micro;
using BraveRo.Dialogs.ViewModels;
using WmuxDALCommon.Utilites;

namespace BrireNor.UpgradeTools
{
    /// <summary>
    /// Main Controller for SWU process.
    /// </summary>
    internal class UpgradeProcessController5K : UpgradeSnmpBasedProcessController
    {

        /// <summary>
        /// FTPS server resolved from the IoC container in the constructor. StartFtpsServer starts
        /// it only when it is not already running, and Dispose stops it.
        /// </summary>
        private FtpsServerWrapper _ftpsServer;
        /// <summary>
        /// Size of the full ULC package file. UploadPackageToFtpServer sets it before uploading,
        /// and StartDeviceUpggradeInternal copies it into each ULC device; it stays zero if the
        /// upload never got that far.
        /// </summary>
        private long _ulcPackageSizeInBytes;
        /// <summary>
        /// Result of the background upload. The delegate in StartFtpsCallback writes it, and
        /// ActionFinishedCallBack reads it after that delegate has completed.
        /// </summary>
        private bool _uploadSucceed;
        #region Construction

        /// <summary>
        /// UpgradeProcessController  default constructor
        /// </summary>
        public UpgradeProcessController5K(ISoftwareUpgradeProvider provider, PackageServiceProvider packageService)
            : base(provider, packageService)
        {
            _ftpsServer = IoC.Get<FtpsServerWrapper>();
            // Records the current user type into UserTypePriorSwu at construction, before any
            // upgrade step runs.
            IoC.Get<ISwuSettings>().UserTypePriorSwu = IoC.Get<ISwuSettings>().UserType;
        }


        #endregion

        /// <summary>
        /// Collects every applicable warning into one Yes/No message box. It returns false only
        /// when at least one warning was added and the answer was not Yes. With no warnings it
        /// returns true without prompting.
        /// </summary>
        public override bool CheckNotifications()
        {
            base.CheckNotifications();
            bool isNotificationShown = false;
            StringBuilder sb = new StringBuilder();
            // A device implementing both interfaces would land in both lists, since each list is
            // filtered separately.
            List<ISwuDeviceCpe> cpeDevices = DevicesForSwu.OfType<ISwuDeviceCpe>().ToList();
            List<ISwuDeviceBts> btsDevices = DevicesForSwu.OfType<ISwuDeviceBts>().ToList();

            // Residential or multi-mode CPEs get the mobility warning, added once however many
            // match.
            if (cpeDevices.Any(a => (a.MobilityType == BLConsts.MobilityTypes.Residential || a.MobilityType == BLConsts.MobilityTypes.MultiMode)))
            {
                isNotificationShown = true;
                sb.Append(GlobalResource.Warning_MobilityInSwUpgrade);
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
            }

            VersionNumber v3450 = new VersionNumber(3, 4, 50);
            // A base flagged Full64TsAllocated triggers the timeslot warning only when the package
            // release is 3.4.50 or later.
            if (btsDevices.Any(a => a.Full64TsAllocated && m_packageSevice.ReleaseNumber >= v3450))
            {
                isNotificationShown = true;
                sb.Append(GlobalResource.Warning_EnableDbaReduceTimeslots);
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
            }
            if (m_packageSevice.Gen4CompatibilityValidation)
            {
                // The Gen4 warning needs both the package flag and a CPE locked by another user.
                // The connectivity text is nested inside, so a CPE with FAILED_OPEN_COMMUNICATION
                // alone adds nothing.
                if (cpeDevices.Any(device => device.Status == SwuStatus.TerminalLockByAnotherUser))
                {
                    isNotificationShown = true;
                    sb.Append(GlobalResource.Gen4UpgradeCompatibilityWarningBeforeStartUpgarde);
                    sb.Append(Environment.NewLine).Append(Environment.NewLine);
                    if (cpeDevices.Any(device => device.Status == SwuStatus.FAILED_OPEN_COMMUNICATION))
                    {
                        sb.Append(GlobalResource.Gen4UpgradeCompatibilityWarningWithConnectivity);
                        sb.Append(Environment.NewLine).Append(Environment.NewLine);
                    }
                }
            }

            if (isNotificationShown)
            {
                // The closing question is appended last so it follows all warnings in the dialog.
                sb.Append(GlobalResource.genMsg_IF_CONTINUE);
                MessageBoxResult result = MessageBoxViewModel.Show(sb.ToString(), "SW Upgrade", MessageBoxButton.YesNo, MessageBoxImage.Exclamation, false);
                if (result != MessageBoxResult.Yes)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Marks the device in process and routes it to one upgrade path. For non-ULC devices the
        /// finally block reports completion in every case, including early returns and exceptions.
        /// For ULC devices completion comes from the SwuFinished callback, or from the catch block
        /// when an exception escapes here.
        /// </summary>
        protected void StartDeviceUpggradeInternal(ISnmpBasedDeviceForSwu device)
        {
            bool isUlcDevice = device is ISwuDeviceUlc;
            device.IsInProcess = true;
            device.Status = SwuStatus.CommunicationOk;
            try
            {
                // The VxWorks-to-Linux check comes first, so a qualifying device takes that path
                // whatever its type.
                bool runVxWorks2LinuxUpgrade = ToRunVxWorks2Linux(device);
                if (runVxWorks2LinuxUpgrade)
                {
                    DoVxWorks2LinuxUpgrade(device);
                }
                else
                {
                    if (isUlcDevice)
                    {
                        ISwuDeviceUlc ulcDevice = (ISwuDeviceUlc)device;
                        // Size and package id are set on the device before its upgrade starts. The
                        // size is whatever the FTPS upload stored, or zero if that step did not
                        // run.
                        ulcDevice.PackageSizeInBytes = _ulcPackageSizeInBytes;
                        ulcDevice.PackageId = m_packageSevice.ReleaseNumber.OriginalString;
                        DoUlcDevicesUpgrade(ulcDevice);
                    }
                    else
                    {
                        // The file list is built here only when files are not taken from a file. A
                        // failure marks FAILED_OPEN_COMMUNICATION, and the return still passes
                        // through finally, which reports completion.
                        if (!m_packageSevice.IsUploadFilesFromFile)
                        {
                            bool fillDeviceFilesResult = FillDeviceFilesToUpload(device);
                            if (!fillDeviceFilesResult)
                            {
                                device.Status = SwuStatus.FAILED_OPEN_COMMUNICATION;
                                device.IsInProcess = false;
                                return;
                            }
                        }
                        // Progress is set to 10 before the long ExecuteUpgradeProcess call.
                        device.Progress = 10;
                        ExecuteUpgradeProcess(device);
                        device.IsInProcess = false;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                // Any exception on any path is recorded as a data package transfer failure.
                device.Status = SwuStatus.DataPackageTransferFailure;
                device.IsInProcess = false;
                if (isUlcDevice)
                {
                    DeviceFinishedDoUpgradeAsYouCan(device, isUlcDevice);
                }
            }
            finally
            {
                if (!isUlcDevice)
                {
                    DeviceFinishedDoUpgradeAsYouCan(device, isUlcDevice);
                }

            }
        }

        /// <summary>
        /// state is the queued device object. Only BTS, CPE or ULC devices that also implement
        /// ISnmpBasedDeviceForSwu continue; anything else returns without reporting completion.
        /// Cancellation and DoNotUpgrade report completion without starting an upgrade.
        /// </summary>
        public override void DoUpgradeAsYouCan(object state)
        {
            ISnmpBasedDeviceForSwu device = null;
            bool isUlcDevice = state is ISwuDeviceUlc;
            if (state is ISwuDeviceBts ||
                state is ISwuDeviceCpe ||
                isUlcDevice
                )
            {
                device = state as ISnmpBasedDeviceForSwu;
            }
            if (device == null)
            {
                return;
            }
            if (IsCanceled)
            {
                // Cancellation overrides the device's current status before completion is
                // reported.
                device.Status = SwuStatus.CanceledByUser;
                DeviceFinishedDoUpgradeAsYouCan(device, isUlcDevice);
                return;
            }
            if (device.Status == SwuStatus.DoNotUpgrade)
            {
                DeviceFinishedDoUpgradeAsYouCan(device, isUlcDevice);
                return;
            }

            // A read-only device must first be made configurable. The upgrade then continues in
            // the callback. If the mode change fails, the status and log are updated, and
            // completion is reported from this path.
            if (device.OduSetMode == GlobalConsts.eOduSetModes.readOnly)
            {
                ((SwuSnmpBasedDeviceBase)device).ChangeDeviceSetModeWithCallback(GlobalConsts.eOduSetModes.configurable, args =>
                {
                    // A null argument is treated the same as an error result.
                    if (args == null || args.Error != null)
                    {
                        device.Status = SwuStatus.FailedToSetReadWrite;
                        ErrorLogger.addToLog("ERROR - To remove readonly", "DoUpgradeAsYouCan", LogLevel.CriticalError);
                        DeviceFinishedDoUpgradeAsYouCan(device, isUlcDevice);
                    }
                    else
                    {
                        StartDeviceUpggradeInternal(device);
                    }
                });
            }
            else
            {
                StartDeviceUpggradeInternal(device);
            }
        }

        /// <summary>
        /// The order matters here. The security timer and FTP log are closed and the reset is
        /// attempted first. The method then stops if any device is still in process, so releasing
        /// bases from read-only and clearing the provider flags happen only once all devices are
        /// done.
        /// </summary>
        protected override void FinishAllDevicesSwu()
        {
            SwuProcessHelper.StopSecurityTimer();
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().CloseLog();
            // A reset on completion is skipped after cancellation. PerformResetAllDevices adds its
            // own checks.
            if (m_provider.ResetOption == SwuResetOption.Upon_Completed && !IsCanceled)
            {
                PerformResetAllDevices();
            }

            if (DevicesForSwu.Any(a => a.IsInProcess))
            {
                return;
            }

            ReleaseBasesFromReadonly();

            // IsAfterSwu is set on the UI thread before IsSwuInProcess is cleared.
            Dispatch.OnUiThread(() =>
            {
                m_provider.IsAfterSwu = true;
            });

            Dispatch.OnUiThread(() =>
            {
                m_provider.IsSwuInProcess = false;
            });
        }

        /// <summary>
        /// Returns true for any status whose category is not NoErrorCategory. Bases that ended in
        /// an error are therefore released here, and bases with a no-error status are left as they
        /// are.
        /// </summary>
        private bool IsStatusOkToRelease(SwuStatus statusToCheck)
        {
            SwuStatusCategories categoryToCheck = SwuProcessHelper.GetStatusCategory(statusToCheck);
            return categoryToCheck != SwuStatusCategories.NoErrorCategory;
        }

        private void ReleaseBasesFromReadonly()
        {
            // Covers both BTS devices and SwuDeviceHbsUlc devices whose status falls outside the
            // no-error category.
            List<IDeviceForSwu> basesInErrorWithReadOnly = DevicesForSwu.Where(d => (d is ISwuDeviceBts || d is SwuDeviceHbsUlc) && IsStatusOkToRelease(d.Status)).ToList();
            if (basesInErrorWithReadOnly.Count > 0)
            {
                basesInErrorWithReadOnly.ForEach(item => ReleaseSingleBaseFromReadonly(item));
            }
        }

        /// <summary>
        /// Security is opened and bases are set read-only before the base class process begins.
        /// </summary>
        protected override void StartThreadProcess()
        {
            OpenSwuSecurityForBases();
            SetBasesReadonly();
            base.StartThreadProcess();
        }

        /// <summary>
        /// Works all-or-nothing: if any base qualifies for VxWorks-to-Linux, no base is set
        /// read-only. For example, three bases with one qualifying give a count of 1, so all three
        /// are skipped. The cast requires every BTS to implement ISnmpBasedDeviceForSwu.
        /// </summary>
        protected void SetBasesReadonly()
        {
            List<IDeviceForSwu> basesToCheck = DevicesForSwu.Where(d => d is ISwuDeviceBts).ToList();
            int vxwToLinuxBasesCount = basesToCheck.Count(d => ToRunVxWorks2Linux((ISnmpBasedDeviceForSwu)d));
            if (basesToCheck.Count > 0 && vxwToLinuxBasesCount == 0)
            {
                basesToCheck.ForEach(item => SetSingleBaseReadonly(item));
            }
        }

        /// <summary>
        /// Uses the same all-or-nothing rule as SetBasesReadonly, over BTS and HBS ULC devices. The
        /// security timer starts only when the bases are processed; FinishAllDevicesSwu,
        /// PerformResetAllDevices and PerformReset stop it.
        /// </summary>
        protected void OpenSwuSecurityForBases()
        {
            List<IDeviceForSwu> basesForSwu = DevicesForSwu.Where(d => d is ISwuDeviceBts || d is SwuDeviceHbsUlc).ToList();
            int vxwToLinuxBasesCount = basesForSwu.Count(d => ToRunVxWorks2Linux((ISnmpBasedDeviceForSwu)d));
            if (basesForSwu.Count > 0 && vxwToLinuxBasesCount == 0)
            {
                SwuProcessHelper.StartSecurityTimer();
                basesForSwu.ForEach(item => OpenSwuSecurityForSingleBase(item));
            }
        }

        protected void OpenSwuSecurityForSingleBase(IDeviceForSwu device)
        {
            // Devices that support secured SWU go through GetOtPasswordifNeed; the rest have their
            // IP added to the security release list.
            if (BLMethods.SecuredSwuSupported(device))
            {
                BLMethods.GetOtPasswordifNeed(device, true);
            }
            else
            {
                SwuSecurityHelper.AddIpForSecurityRelease(device);
            }
            // Each base waits one second, so opening security for N bases adds about N seconds
            // before the process starts.
            Thread.Sleep(1000);
        }

        /// <summary>
        /// Returns true only for a duo device whose agent version is 3182 or 3181 and whose package
        /// passes one of the two version checks: full version at least 4.9.34, or the third-number
        /// comparison against 4.5.32. For example, a duo device on agent 3182 with a package at
        /// 4.9.40 returns true, while the same package on a non-duo device returns false.
        /// </summary>
        protected bool ToRunVxWorks2Linux(ISnmpBasedDeviceForSwu device)
        {
            bool isThorVxworks = device.AgentVersion == 3182;
            bool isUra = device.AgentVersion == 3181;
            VersionNumber version494 = new VersionNumber(4, 9, 34);
            VersionNumber version453 = new VersionNumber(4, 5, 32);
            bool bulkNewReleaseVersion = BLMethods.VersionGreatOrEqual(m_packageSevice.ReleaseNumber, version494);
            bool packageBuildNumber = BLMethods.VersionThirdNumberIsGreaterOrEqual(m_packageSevice.ReleaseNumber, version453);
            return device.IsDuoDevice && (packageBuildNumber || bulkNewReleaseVersion) && (isThorVxworks || isUra);
        }

        /// <summary>
        /// Only SwuSnmpBasedDeviceBase instances can change mode; other devices are skipped without
        /// logging.
        /// </summary>
        private void SetSingleBaseReadonly(IDeviceForSwu device)
        {
            SwuSnmpBasedDeviceBase renewDevice = device as SwuSnmpBasedDeviceBase;
            if (renewDevice != null)
            {
                string msg = string.Format("Set readonly base {0}", device.IpAddress);
                GlobalMethods.Log(msg, false);
                renewDevice.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.readOnly);
            }
        }

        /// <summary>
        /// Mirrors SetSingleBaseReadonly, switching the base back to configurable and logging its
        /// IP.
        /// </summary>
        private void ReleaseSingleBaseFromReadonly(IDeviceForSwu device)
        {
            SwuSnmpBasedDeviceBase renewDevice = device as SwuSnmpBasedDeviceBase;
            if (renewDevice != null)
            {
                string msg = string.Format("Release from readonly base {0}", device.IpAddress);
                GlobalMethods.Log(msg, false);
                renewDevice.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.configurable);
            }
        }

        #region UI Log & Progress
        /// <summary>
        /// Bases (BTS or HBS ULC) report completion through BtsFinished; every other device is
        /// handed to the thread pool mechanism.
        /// </summary>
        private void DeviceFinishedDoUpgradeAsYouCan(ISnmpBasedDeviceForSwu device, bool isUlcDevice)
        {
            if (device is ISwuDeviceBts || device is SwuDeviceHbsUlc)
            {
                BtsFinished();
            }
            else
            {
                _swuThreadPoolMechanism.DeviceFinish(device);
            }

        }

        /// <summary>
        /// A backup runs only for duo devices when the provider requires one. If the device
        /// supports two-step reset without full backup/restore, the backup runs synchronously and
        /// StartSwu follows. Otherwise StartBackup runs asynchronously and BackupFinishedNew
        /// continues the flow. This method assumes the device derives from SwuDeviceUlcBase.
        /// </summary>
        private void DoUlcDevicesUpgrade(ISwuDeviceUlc device)
        {
            bool isResetRequired = m_provider.ResetOption == SwuResetOption.Auto_After_Upload;
            if (device.IsDuoDevice && m_provider.IsBackupRequired)
            {
                device.Status = SwuStatus.TransmittingBackupFile;
                SwuDeviceUlcBase ulcDevice = device as SwuDeviceUlcBase;
                if (ulcDevice.TwoStepResetSupported && !ulcDevice.Support.FullBackupRestoreSupportedByVer)
                {
                    bool isSucceded = PerformBackupDevice(device, true);
                    if (!isSucceded || IsCanceled)
                    {
                        // A successful backup reaching this branch means the user cancelled.
                        // Otherwise the backup failed.
                        device.Status = isSucceded ? SwuStatus.CanceledByUser : SwuStatus.DataPackageTransferFailure;
                        device.IsInProcess = false;
                        SwuFinished(device);
                        return;
                    }
                    StartSwu(device);
                }
                else
                {
                    DoUlcDeviceBackup(ulcDevice);
                }
                // Progress 20 is set once either backup branch has been started or has finished.
                device.Progress = 20;
                return;
            }
            StartSwu(device);
        }

        private void DoUlcDeviceBackup(ISwuDeviceUlc ulcDevice)
        {
            // Backups go to the bulk backup folder, and BackupFinishedNew runs when the backup
            // ends.
            ulcDevice.StartBackup(m_settings.BulkBakupFolder, BackupFinishedNew);
        }

        /// <summary>
        /// Sets Loading, reports the operation to the device and starts the upgrade. SwuFinished is
        /// passed as the completion callback and BackupFinished as the backup callback. A reset is
        /// requested only when the reset option is Auto_After_Upload.
        /// </summary>
        private void StartSwu(ISwuDeviceUlc device)
        {
            device.Status = SwuStatus.Loading;
            bool isResetRequired = m_provider.ResetOption == SwuResetOption.Auto_After_Upload;
            BLMethods.SendReportSwOperationToDevice(device, "Software Upgrade");
            device.StartUpgrade(m_provider.IsBackupRequired, isResetRequired, SwuFinished, BackupFinished);
        }

        /// <summary>
        /// Carries out the same steps as StartSwu. It is invoked from BackupFinishedNew after the
        /// asynchronous backup.
        /// </summary>
        private void StartSwuAfterBackup(ISwuDeviceUlc device)
        {
            device.Status = SwuStatus.Loading;
            bool isResetRequired = m_provider.ResetOption == SwuResetOption.Auto_After_Upload;
            BLMethods.SendReportSwOperationToDevice(device, "Software Upgrade");
            device.StartUpgrade(m_provider.IsBackupRequired, isResetRequired, SwuFinished, BackupFinished);
        }

        

        /// <summary>
        /// Completion callback for ULC upgrades. HBS ULC devices are reported as bases, and others
        /// go to the thread pool mechanism.
        /// </summary>
        private void SwuFinished(ISwuDeviceUlc device)
        {
            if (device is ISwuDeviceBts || device is SwuDeviceHbsUlc)
            {
                BtsFinished();
            }
            else
            {
                _swuThreadPoolMechanism.DeviceFinish(device);
            }
        }

        /// <summary>
        /// Nothing is reset while any device is in process or any non-ULC device has not finished
        /// successfully; ULC devices are left out of that check. CPEs are reset first, then bases,
        /// then two-step-reset bases again, then duo ULCs. ResetDevice still skips any device that
        /// did not succeed.
        /// </summary>
        protected override void PerformResetAllDevices()
        {
            var devicesToReset = DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().ToList();
            if (devicesToReset.Any(a => a.IsInProcess))
            {
                return;
            }

            SwuProcessHelper.StopSecurityTimer();
            if (devicesToReset.Where(a => !(a is ISwuDeviceUlc)).Any(a => !a.IsFinishedSuccessfully))
            {
                return;
            }
            devicesToReset.Where(a => a is ISwuDeviceCpe).ForEach(ResetDevice);
            devicesToReset.Where(a => a is ISwuDeviceBts).ForEach(ResetDevice);
            // Bases that support two-step reset pass through ResetDevice a second time, right
            // after every base has been reset once.
            devicesToReset.Where(a => a is ISwuDeviceBts && a.TwoStepResetSupported).ForEach(ResetDevice);
            devicesToReset.Where(a => a is ISwuDeviceUlc && (a as ISwuDeviceUlc).IsDuoDevice).ForEach(ResetDevice);
        }

        #endregion

        /// <summary>
        /// Filling Device Files
        /// </summary>
        /// <param name="device"></param>
        protected override bool FillDeviceFilesToUpload(ISnmpBasedDeviceForSwu device)
        {
            bool baseFillingSucceded = base.FillDeviceFilesToUpload(device);
            if (!baseFillingSucceded)
            {
                return false;
            }
            if (m_packageSevice.IsWebIntSupported)
            {
                device.TextFiles.AddRange(new List<string>() { "/MNG/WIComp", "/MNG/WICompOEM" });
            }
            return true;
        }

        /// <summary>
        /// Each hybrid link mode adds its own MIB link text file plus the shared defaults2.ini. Any
        /// other mode adds nothing.
        /// </summary>
        protected override void OnNewFilesGenerated(ISnmpBasedDeviceForSwu device, PtpLinkModes ptpLinkMode)
        {
            if (ptpLinkMode == PtpLinkModes.HbsHybrid)
            {
                device.TextFiles.AddRange(new List<string>() { "/MNG/MibLnk1.txt" });
                device.ConfigFiles.AddRange(new List<string> { "/Config/Defaults/defaults2.ini" });
            }
            if (ptpLinkMode == PtpLinkModes.CpeHybrid)
            {
                device.TextFiles.AddRange(new List<string> { "/MNG/MibLnk2.txt" });
                device.ConfigFiles.AddRange(new List<string> { "/Config/Defaults/defaults2.ini" });
            }
        }

        protected override bool OnCopyDirectoryFinished(ISnmpBasedDeviceForSwu device, string ipToUse)
        {
            // Colons in the IP are replaced so the folder name is valid, e.g. "fe80::1" becomes
            // "fe80--1" appended to SwuDestinationPath.
            string destinationPath = SwuProcessHelper.SwuDestinationPath + ipToUse.Replace(":", "-");
            bool isLitePackageSupported = m_packageSevice.IsLitePackageSupported;
            // A CPE ODU always uses the HarmonyCPE project type, whatever its own ProjectType is.
            GlobalConsts.eProjectType projectType = device.DeviceTypeState == DeviceTypeState.CpeODU 
                ? GlobalConsts.eProjectType.HarmonyCPE : device.ProjectType;
            return SwuProcessHelper.RenameHighLinkDirectory(projectType, destinationPath, isLitePackageSupported);
        }

        /// <summary>
        /// Resets every CPE and then every base in the run, not only the given device, provided
        /// none is in process. Unlike PerformResetAllDevices, it does not reset ULCs; ResetDevice
        /// still skips devices that did not finish successfully.
        /// </summary>
        protected override void PerformReset(ISnmpBasedDeviceForSwu device)
        {
            var devicesToReset = DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().ToList();
            if (devicesToReset.Any(a => a.IsInProcess))
            {
                return;
            }

            SwuProcessHelper.StopSecurityTimer();
            if (devicesToReset.Any(a => a.IsInProcess))
            {
                return;
            }
            devicesToReset.Where(a => a is ISwuDeviceCpe).ForEach(ResetDevice);
            devicesToReset.Where(a => a is ISwuDeviceBts).ForEach(ResetDevice);
        }

        #region Devices
        /// <summary>
        /// Checks that the device is of an upgradable type, has a runnable status and is not locked.
        /// </summary>
        /// <returns></returns>
        private bool IsDeviceRunnableForSwu(IDeviceForSwu device)
        {
            bool isRunnableType = device is ISwuDeviceBts || device is ISwuDeviceCpe || device is ISwuDeviceUlc;
            bool hasAcceptableStatus = SwuProcessHelper.IsSwuDeviceStatusRunnable(device.Status) && device.OduSetMode != GlobalConsts.eOduSetModes.locked;
            return isRunnableType && hasAcceptableStatus;
        }

        /// <summary>
        /// Replaces the list with a filtered snapshot of the provider's devices. StartFtpsCallback
        /// calls it first, so devices whose status stopped being runnable are dropped before the
        /// upload.
        /// </summary>
        protected override void UpdateDevicesForSwu()
        {
            DevicesForSwu = m_provider.DevicesForSwu.Where(a => IsDeviceRunnableForSwu(a)).ToList();
        }

        /// <summary>
        /// Only devices that finished successfully are reset. The status becomes ResetInProgress
        /// after SetReset is issued.
        /// </summary>
        private void ResetDevice(ISnmpBasedDeviceForSwu device)
        {
            if (!device.IsFinishedSuccessfully)
            {
                return;
            }
            device.SetReset();
            device.Status = SwuStatus.ResetInProgress;
        }



        #endregion

        #region FTP Methods

        /// <summary>
        /// If the server is not running it is started with StartFtpsCallback as the callback. If it
        /// is already running, the callback is invoked directly with success. Any exception ends
        /// the upload phase through UploadFinished without changing device statuses.
        /// </summary>
        public override void StartFtpsServer()
        {
            try
            {
                if (!_ftpsServer.IsRunning)
                {
                    String password = FtpSecurityHelper.GetPassword(true);
                    _ftpsServer.StartServer(StartFtpsCallback, "swu_and_backup", password, 0, "");
                    GlobalMethods.Log("Upgradeprocesscontroller5k : FTP Server Started", false);
                }
                else
                {
                    StartFtpsCallback(true, null);
                    GlobalMethods.Log("Upgradeprocesscontroller5k : StartFtpsCallback", false);
                }
            }
            catch (Exception)
            {
                UploadFinished();
            }
        }

        //this method is called after ftps server has been started
        private void StartFtpsCallback(bool succeed, string errMsg)
        {
            UpdateDevicesForSwu();
            if (succeed)
            {
                // The upload runs through an asynchronous delegate. Its result goes into
                // _uploadSucceed, and ActionFinishedCallBack runs when it completes.
                Action action = () => { _uploadSucceed = UploadPackageToFtpServer(); };
                action.BeginInvoke(ActionFinishedCallBack, null);
            }
            else
            {
                // On a server start failure every ULC device gets FtpAccessFailure, and the upload
                // phase is ended at once.
                DevicesForSwu.OfType<ISwuDeviceUlc>().ForEach(device => device.UpdateUlcPackageStatus(SwuStatus.FtpAccessFailure));
                ErrorLogger.addToLog("ERROR - failed to start ftp server", "StartFtpsCallback", LogLevel.CriticalError);
                UploadFinished();
            }
        }

        /// <summary>
        /// ULC package status is marked as failed on the UI thread only when the upload failed.
        /// UploadFinished is called in both cases.
        /// </summary>
        private void ActionFinishedCallBack(IAsyncResult ar)
        {
            if (!_uploadSucceed)
            {
                Dispatch.OnUiThread(() =>
                {
                    DevicesForSwu.OfType<ISwuDeviceUlc>().ForEach(device => device.UpdateUlcPackageStatus(SwuStatus.PackageTransferFailure));
                });
            }
            UploadFinished();
        }

        /// <summary>
        /// Upload a single file.
        /// </summary>
        /// <param name="filePath"></param>
        /// <param name="remotePath"></param>
        /// <param name="ftpHelper"></param>
        /// <returns></returns>
        private bool uploadSingleFile(string filePath, string remotePath, FtpsUploadHelper ftpHelper)
        {
            bool result;

            // Delete old file.
            try
            {
                if (ftpHelper.FileExists(remotePath))
                {
                    ftpHelper.DeleteFile(remotePath);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }

            result = ftpHelper.Upload(filePath, remotePath);

            if (result)
            {
                ErrorLogger.addToLog("File " + filePath + " uploaded to server.", "UploadPackageToFtpServerAsync", LogLevel.FullDebug);
            }
            else
            {
                ErrorLogger.addToLog("ERROR - Could not upload " + filePath + " to server.", "UploadPackageToFtpServerAsync", LogLevel.CriticalError);
            }

            return result;
        }

        /// <summary>
        /// Connects to the FTPS server on the local machine, port 21, and uploads the full package
        /// plus the limited package when it exists. If the connection fails, nothing is uploaded
        /// and _ulcPackageSizeInBytes keeps its previous value.
        /// </summary>
        private bool UploadPackageToFtpServer()
        {
            bool succeed;
            string ip = "127.0.0.1";
            using (var ftpUploadHelper = new FtpsUploadHelper())
            {
                string password = FtpSecurityHelper.GetPassword(false);
                succeed = ftpUploadHelper.Connect(ip, "oduswu", password, 21);

                if (succeed)
                {
                    ErrorLogger.addToLog("Connected to FTP server " + ip, "UploadPackageToFtpServerAsync", LogLevel.FullDebug);

                    // Upload full/normal package.
                    string packageFileName = GlobalMethods.GetSwuUlcSourceFilePath(false);
                    // The size is read before the upload, so it is set even when the upload itself
                    // fails.
                    _ulcPackageSizeInBytes = new FileInfo(packageFileName).Length;
                    // Remote names carry the current process id; for example, process 4242 gives
                    // firmware_4242.bin, and the limited package gets firmwareT_4242.bin.
                    string remoteFile = string.Format("firmware_{0}.bin", Process.GetCurrentProcess().Id); // will put the file inside the server's directory
                    succeed = uploadSingleFile(packageFileName, remoteFile, ftpUploadHelper);

                    // Upload limited package (if limited package configured).
                    string ltdPackageFileName = GlobalMethods.GetSwuUlcSourceFilePath(true);
                    if (File.Exists(ltdPackageFileName))
                    {
                        string remoteFileLtd = string.Format("firmwareT_{0}.bin", Process.GetCurrentProcess().Id); // will put the file inside the server's directory
                        // When the limited package exists, its result is combined with succeed, so
                        // both uploads must succeed.
                        succeed = uploadSingleFile(ltdPackageFileName, remoteFileLtd, ftpUploadHelper) && succeed;
                    }
                }
                else
                {
                    ErrorLogger.addToLog("ERROR - Could not communicate to server", "UploadPackageToFtpServerAsync", LogLevel.CriticalError);
                }
            }
            return succeed;
        }

        #endregion

        /// <summary>
        /// Before starting, each residential HSU is matched to the first HBS Gen3 base whose HSU
        /// serial list contains its serial. That base's resource allocation is then updated with
        /// the HSU id. Exceptions in this step are logged and the process still starts.
        /// </summary>
        public override void StartProcess()
        {
            try
            {
                List<ISwuDeviceBts> hbsGen3Bases = DevicesForSwu.OfType<ISwuDeviceBts>().Where(a => a.HbsGen3).ToList();
                List<ISwuResidentialHsu> residentials = DevicesForSwu.OfType<ISwuResidentialHsu>().Where(a => a.CheckResidential()).ToList();
                if (hbsGen3Bases.Count > 0 && residentials.Count > 0)
                {
                    foreach (ISwuResidentialHsu item in residentials)
                    {
                        foreach (ISwuDeviceBts bases in hbsGen3Bases)
                        {
                            if (bases.HsusSnList.Contains(item.SerialNumber))
                            {
                                bases.UpdateResourceAllocation(item.HsuId);
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }

            // IsSwuInProcess is raised only when there are devices. StartProcessForDevicesInternal
            // is called either way.
            if (DevicesForSwu.Any())
            {
                Dispatch.OnUiThread(() =>
                {
                    m_provider.IsSwuInProcess = true;
                });
            }
            StartProcessForDevicesInternal();
        }

        /// <summary>
        /// Backup callback passed to StartUpgrade. When FTP is used for this device, a thread
        /// downloads the backup and StartDownload then continues the upgrade. Otherwise a thread
        /// waits 100 ms and continues. Either way, ContinueUpgrade runs off the callback's thread.
        /// </summary>
        private void BackupFinished(ISwuDeviceUlc device)
        {
            bool useFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice(device, useFtp))
            {
                Thread downloadThread = new Thread(StartDownload);
                downloadThread.Start(device);
            }
            else
            {

                Thread resetThread = new Thread(() =>
                {
                    Thread.Sleep(100);
                    device.ContinueUpgrade();
                });
                resetThread.Start();
            }
        }

        /// <summary>
        /// Callback for the asynchronous backup started in DoUlcDeviceBackup. It runs the same
        /// download-or-continue step as BackupFinished, then calls StartSwuAfterBackup on the
        /// callback's own thread while the spawned thread runs.
        /// </summary>
        private void BackupFinishedNew(ISwuDeviceUlc device)
        {
            bool useFtp = IoC.Get<ISwuSettings>().FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice(device, useFtp))
            {
                Thread downloadThread = new Thread(new ParameterizedThreadStart(StartDownload));
                downloadThread.Start(device);
            }
            else
            {
                Thread resetThread = new Thread(() =>
                {
                    Thread.Sleep(100);
                    device.ContinueUpgrade();
                });
                resetThread.Start();
            }
            StartSwuAfterBackup(device);
        }

        /// <summary>
        /// Thread entry point that expects an ISwuDeviceUlc. ContinueUpgrade sits in finally, so
        /// the device continues even if the IP lookup or the download throws.
        /// </summary>
        private void StartDownload(object device)
        {
            try
            {
                string deviceIp = BLMethods.GetDeviceIpForSwuTransfer((ISwuDeviceUlc)device, m_settings);
                DownloadBackupFromFtpServer(m_settings.SwuBackupFolderPath, deviceIp, ((ISwuDeviceUlc)device).RemoteFilePath);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
            finally
            {
                ((ISwuDeviceUlc)device).ContinueUpgrade();

            }
        }

        /// <summary>
        /// Adds the device IP to the security release list directly and waits one second, because
        /// OpenSwuSecurityForBases skips every base when any qualifies for this path. An optional
        /// backup runs next, then the conversion helper.
        /// </summary>
        private void DoVxWorks2LinuxUpgrade(ISnmpBasedDeviceForSwu device)
        {
            SwuSecurityHelper.AddIpForSecurityRelease(device);
            Thread.Sleep(1000);
            if (m_provider.IsBackupRequired)
            {
                device.Status = SwuStatus.TransmittingBackupFile;
                bool isSucceded = PerformBackupDevice(device, false);
                if (!isSucceded || IsCanceled)
                {
                    // A successful backup reaching this branch means the user cancelled. Otherwise
                    // the backup failed.
                    device.Status = isSucceded ? SwuStatus.CanceledByUser : SwuStatus.DataPackageTransferFailure;
                    device.IsInProcess = false;
                    return;
                }
                device.Progress = 20;
            }

            VxWorks2LinuxUpgradeHelper vxWorks2LinuxUpgradeHelper = new VxWorks2LinuxUpgradeHelper(device, m_packageSevice);
            vxWorks2LinuxUpgradeHelper.DoVxWorks2LinuxUpgrade();

            // IsInProcess is cleared here on the success path. An early return after a failed
            // backup clears it before returning.
            device.IsInProcess = false;
        }

        /// <summary>
        /// The base is disposed first, and then the FTPS server is stopped if one was resolved.
        /// </summary>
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
