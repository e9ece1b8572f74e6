using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Caliburn.Micro;
using BrireNor.Helpers;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Services;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;

namespace BrireNor.UpgradeTools
{
    /// <summary>
    /// The run that the upgrade, backup and periodic-logging controllers share. The devices of the
    /// provider that take part (DevicesForSwu) are split: the bases (HBS, also Linux ones) run one
    /// after the other on a thread of their own, every other device goes through 008's
    /// SwuThreadPoolMechanism (at most ISwuSettings.SwuLimitDevices at once), which calls
    /// DoUpgradeAsYouCan for each and is told by DeviceFinish when one is done. The bases start
    /// when all other devices finished (a base carries the link of its terminals); when the last
    /// base is done, FinishAllDevicesSwu ends the run. The screen starts a run with StartFtpsServer;
    /// OnUploadFinished (upgrade) or OnFtpServerStarted (backup) tells it to call StartProcess.
    /// </summary>
    public abstract class UpgradeProcessControllerBase : IUpgradeProcessController
    {
        protected readonly ISoftwareUpgradeProvider m_provider;
        protected readonly ISwuSettings m_settings;
        protected readonly PackageServiceProvider m_packageSevice;
        protected SwuThreadPoolMechanism _swuThreadPoolMechanism;

        private readonly object _basesLock = new object();
        private Queue<IDeviceForSwu> _basesToRun = new Queue<IDeviceForSwu>();
        private int _basesRunning;
        private System.Threading.Timer _delayTimer;

        public event Action OnUploadFinished;
        public event Action OnFtpServerStarted;

        protected UpgradeProcessControllerBase(ISoftwareUpgradeProvider provider, PackageServiceProvider packageService)
        {
            m_provider = provider;
            m_packageSevice = packageService;
            m_settings = IoC.Get<ISwuSettings>();
            DevicesForSwu = new List<IDeviceForSwu>();
            UpdateDevicesForSwu();
        }

        /// <summary>The devices of this run.</summary>
        public List<IDeviceForSwu> DevicesForSwu { get; protected set; }

        public bool IsCanceled { get; set; }

        #region IUpgradeProcessController

        public virtual void StartProcess()
        {
            StartProcessForDevicesInternal();
        }

        public abstract void DoUpgradeAsYouCan(object state);

        /// <summary>Warnings to confirm before a run; the base has none and lets the run go on.</summary>
        public virtual bool CheckNotifications()
        {
            return true;
        }

        /// <summary>The base runs with no server of its own: it reports the server as started.</summary>
        public virtual void StartFtpsServer()
        {
            FtpServerStarted();
        }

        /// <summary>Stops the run: devices not yet started are skipped (marked cancelled by DoUpgradeAsYouCan).</summary>
        public void StopProcess()
        {
            IsCanceled = true;
            StopDelay();
        }

        /// <summary>Starts the run after timeForDelay seconds (the screen's delayed upgrade).</summary>
        public void StartDelayedSwu(int timeForDelay)
        {
            StopDelay();
            _delayTimer = new System.Threading.Timer(state =>
            {
                StopDelay();
                if (!IsCanceled)
                {
                    WaitUntilUpTimeMoreThenXMinutes();
                    StartProcess();
                }
            }, null, Math.Max(0, timeForDelay) * 1000L, Timeout.Infinite);
        }

        /// <summary>
        /// A unit that restarted a short while ago is still bringing its link up: this waits until the
        /// up time of every device of the run passes ISwuSettings.DelayTimeBeforeSwuBackRestore
        /// minutes (3 when unset), reading the up times again every 10 seconds, 10 minutes at most.
        /// </summary>
        public void WaitUntilUpTimeMoreThenXMinutes()
        {
            int minutes = m_settings != null && m_settings.DelayTimeBeforeSwuBackRestore > 0 ? m_settings.DelayTimeBeforeSwuBackRestore : 3;
            var devices = DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().ToList();
            DateTime end = DateTime.Now.AddMinutes(10);
            while (!IsCanceled && DateTime.Now < end)
            {
                devices.ForEach(d => d.UpdateUpTimeValue());
                if (devices.All(d => d.SysUpTime <= 0 || TimeSpan.FromSeconds(d.SysUpTime / 100).TotalMinutes >= minutes))
                {
                    return;
                }
                Thread.Sleep(10000);
            }
        }

        /// <summary>Opens the unit at ipAdress for the transfer (017's security release: ICMP opening, kept alive).</summary>
        public void OpenSecurityForHbs(string ipAdress)
        {
            SwuProcessHelper.StartSecurityTimer();
            BrireNor.WinForm.CSWUHandler.AddIPForSecurityRelease(ipAdress);
        }

        public virtual void Dispose()
        {
            StopDelay();
            SwuProcessHelper.StopSecurityTimer();
        }

        #endregion

        /// <summary>Takes the provider's devices of this run.</summary>
        protected virtual void UpdateDevicesForSwu()
        {
            DevicesForSwu = m_provider == null ? new List<IDeviceForSwu>() : m_provider.DevicesForSwu.ToList();
        }

        protected void StartProcessForDevicesInternal()
        {
            IsCanceled = false;
            StartThreadProcess();
        }

        /// <summary>Starts the terminals through the thread pool; the bases follow (WaitForAllAndProcessBases).</summary>
        protected virtual void StartThreadProcess()
        {
            var bases = DevicesForSwu.Where(IsBase).ToList();
            var others = DevicesForSwu.Where(d => !IsBase(d)).ToList();
            lock (_basesLock)
            {
                _basesToRun = new Queue<IDeviceForSwu>(bases);
                _basesRunning = 0;
            }
            int limit = m_settings != null && m_settings.SwuLimitDevices > 0 ? m_settings.SwuLimitDevices : 10;
            _swuThreadPoolMechanism = new SwuThreadPoolMechanism(others, limit, this, WaitForAllAndProcessBases);
            var thread = new Thread(_swuThreadPoolMechanism.RunSwu) { IsBackground = true, Name = "SwuThreadPool" };
            thread.Start();
        }

        private static bool IsBase(IDeviceForSwu device)
        {
            return device is ISwuDeviceBts || device is SwuDeviceHbsUlc;
        }

        /// <summary>All terminals are done: the bases run, one at a time; with none, the run ends.</summary>
        private void WaitForAllAndProcessBases()
        {
            if (!RunNextBase())
            {
                FinishAllDevicesSwu();
            }
        }

        private bool RunNextBase()
        {
            IDeviceForSwu next;
            lock (_basesLock)
            {
                if (_basesToRun.Count == 0)
                {
                    return false;
                }
                next = _basesToRun.Dequeue();
                _basesRunning++;
            }
            ThreadPool.QueueUserWorkItem(DoUpgradeAsYouCan, next);
            return true;
        }

        /// <summary>A base is done: the next base starts, or, after the last, the run ends.</summary>
        protected void BtsFinished()
        {
            lock (_basesLock)
            {
                _basesRunning--;
            }
            if (!RunNextBase())
            {
                bool last;
                lock (_basesLock)
                {
                    last = _basesRunning <= 0;
                }
                if (last)
                {
                    FinishAllDevicesSwu();
                }
            }
        }

        /// <summary>The end of the run: the provider is told that no process runs.</summary>
        protected virtual void FinishAllDevicesSwu()
        {
            SwuProcessHelper.StopSecurityTimer();
            if (DevicesForSwu.Any(a => a.IsInProcess))
            {
                return;
            }
            System.Windows.Threading.Dispatch.OnUiThread(() =>
            {
                m_provider.IsAfterSwu = true;
                m_provider.IsSwuInProcess = false;
            });
        }

        protected virtual void PerformReset(ISnmpBasedDeviceForSwu device)
        {
            if (device.IsFinishedSuccessfully)
            {
                device.SetReset();
                device.Status = SwuStatus.GoingToReset;
            }
        }

        protected virtual void PerformResetAllDevices()
        {
            DevicesForSwu.OfType<ISnmpBasedDeviceForSwu>().ToList().ForEach(PerformReset);
        }

        /// <summary>Tells the screen that the program's FTPS server runs (backup: the units upload to it).</summary>
        protected void FtpServerStarted()
        {
            var handler = OnFtpServerStarted;
            if (handler != null)
            {
                handler();
            }
        }

        /// <summary>Tells the screen that the package is on the FTPS server (or that this failed).</summary>
        protected void UploadFinished()
        {
            var handler = OnUploadFinished;
            if (handler != null)
            {
                handler();
            }
        }

        /// <summary>
        /// Takes the backup that a unit uploaded to the program's FTPS server (remotePath, in the
        /// odubackup folder) into folder. True when the file is there.
        /// </summary>
        protected bool DownloadBackupFromFtpServer(string folder, string ipAddress, string remotePath)
        {
            if (!string.IsNullOrEmpty(folder) && !Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            bool done = FtpHelperMethods.DownloadBackupFromFtpServer(folder, remotePath);
            GlobalMethods.Log(string.Format("Backup of {0} ({1}) taken into {2}: {3}", ipAddress, remotePath, folder, done), false);
            return done;
        }

        /// <summary>The backup format version of the device's family (008 RestoreValidationService2K/5K).</summary>
        protected string GetBackupVersion(IDeviceForSwu device)
        {
            bool is2K = device.ProjectType == GlobalConsts.eProjectType.Type2K || device.ProjectType == GlobalConsts.eProjectType.RENRELOR2000 ||
                        device.ProjectType == GlobalConsts.eProjectType.WMUX2000 || device.ProjectType == GlobalConsts.eProjectType.TypeUGS ||
                        device.ProjectType == GlobalConsts.eProjectType.RENRELOR1000;
            return (is2K ? RestoreValidationService2K.BACKUP_VERSION : RestoreValidationService5K.BACKUP_VERSION).ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>Backs up one device (configuration only for a two-step Linux unit) into the bulk backup folder.</summary>
        protected bool PerformBackupDevice(ISnmpBasedDeviceForSwu device, bool configOnly)
        {
            BLMethods.SendReportSwOperationToDevice(device, "Backup");
            string deviceIp = m_settings.IsIndirectForSnmpRadius ? device.OriginalIp : device.IpAddress;
            string folder = string.IsNullOrEmpty(m_settings.SwuBackupFolderPath) ? m_settings.BulkBakupFolder : m_settings.SwuBackupFolderPath;
            var parameters = new BackUpParameters
            {
                FilePath = SwuProcessHelper.GetBackupFullName(folder, deviceIp.Replace(":", "-"), (device is ISwuDeviceUlc) && !configOnly),
                IpAddress = deviceIp,
                ProjectType = device.ProjectType,
                ReleaseName = device.Release,
                MacAddress = device.MacAddress,
                BackupVersion = GetBackupVersion(device),
                ExtendedImageMode = BLMethods.GetExtendedImageMode(device),
                DeviceObjectId = device.SysObjectId,
                ProductId = device.ProductId,
                HwVersion = device.HwVersion,
                RadioRevision = device.RadioRevision,
                CurrentBandId = device.CurrentBandId,
                DeviceBandIds = device.DeviceBandIds,
                AggregateCapacity = device.AggregateCapacity,
                Aes256Encryption = device.Aes256Encryption,
                SshSftpSupport = device.SshSftpSupport,
                SshProtocol = device.SshProtocol,
                TcSupported = device.TcSupported,
                SyncESupported = device.SynceSupported,
                IsResidentialHbs = device.HbsType,
                IsConfigOnly = configOnly
            };
            return SwuProcessHelper.BackUpSoftware(parameters, device);
        }

        private void StopDelay()
        {
            var timer = _delayTimer;
            _delayTimer = null;
            if (timer != null)
            {
                timer.Dispose();
            }
        }
    }
}
