using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Threading;
using BrireNor.WinForm;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SwuAPI;
using ZalmeRio;
using SiteDataSwu = WmuxCommonCS.SiteDataSwu;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Backup and restore of one VxWorks unit's ODU files from the configuration dialogs (016) and the
    /// restore windows (006), on 017's CSWUHandler: a backup downloads the unit's files by FTP into an
    /// encrypted .backup file (with its swu.xml and, for a unit of the data layer, its configuration
    /// features: 005 IConfigurationUploadProvider); a restore opens such a file and, once OnStartFtpRestore's
    /// answer lets it, puts the files back (configuration only, or all); a configuration restore of a
    /// backup with features opens the per-feature restore window instead (OnOpenRestoreWindow).
    /// The result comes through OnFinishBackupRestore: BackupData and RestoreData give it on a worker thread;
    /// BackUpSoftware and RollBack (006 ConfigurationRestoreViewModel's safety backup and rollback) give it on
    /// the caller's thread and return after it. The unit is read from its restore data (IVxWorksRestorable).
    /// </summary>
    public class BackupRestoreHelper : IBackupRestoreHelper
    {
        private readonly IVxWorksRestorable _device;
        // The unit itself: an IDevice has configuration features, a tools unit may reset in two steps.
        private readonly IRestorable _unit;

        public event Action<BackupRestoreStatus> OnFinishBackupRestore;
        public event Action<string, string, bool> OnStartFtpRestore;
        public event Action OnOpenRestoreWindow;
        public event Action<string> OnValidationMessage;

        public BackupRestoreHelper(IDevice device)
            : this(device == null ? null : device.DeviceDataForRestore ?? device as IRestorable, device as IRestorable)
        {
        }

        public BackupRestoreHelper(IRestorable device, IRestorable unit = null)
        {
            _device = device as IVxWorksRestorable;
            _unit = unit;
            DefaultBackupFilePath = GlobalMethods.GetMyDocumentsFolderPath();
            DefaultBackupFileName = _device == null ? "unit.backup"
                : string.Format("{0}_{1:dd.MM.yyyy}.backup", _device.RestorableIpAddress, DateTime.Today);
        }

        public bool IsCanceled { get; set; }
        public string DefaultBackupFilePath { get; set; }
        public string DefaultBackupFileName { get; set; }
        public string FileToRestore { get; set; }
        public IBackupConfiguration BackupConfiguration { get; set; }
        public bool KeepLicense { get; set; }

        /// <summary>Backs up into DefaultBackupFilePath (the file the dialog chose).</summary>
        public void BackupData()
        {
            string target = DefaultBackupFilePath;
            if (Directory.Exists(target))
            {
                target = Path.Combine(target, DefaultBackupFileName);
            }
            Run(() => Backup(target) ? BackupRestoreStatus.BackupCompleted : BackupRestoreStatus.BackupFailed);
        }

        /// <summary>Backs up into the default file of the default folder; returns after the result.</summary>
        public void BackUpSoftware()
        {
            string target = Path.Combine(DefaultBackupFilePath, DefaultBackupFileName);
            Work(() => Backup(target) ? BackupRestoreStatus.BackupCompleted : BackupRestoreStatus.BackupFailed);
        }

        /// <summary>Puts back the files of FileToRestore: all of them (fullRestore) or the configuration only.</summary>
        public void RestoreData(bool fullRestore)
        {
            Run(() => Restore(fullRestore));
        }

        /// <summary>Puts the unit's own files back: FileToRestore, or else the backup that BackUpSoftware took before the restore; returns after the result.</summary>
        public void RollBack()
        {
            FileToRestore = FileToRestore ?? Path.Combine(DefaultBackupFilePath, DefaultBackupFileName);
            Work(() =>
            {
                BackupRestoreStatus restored = Restore(true);
                return restored == BackupRestoreStatus.RestoreCompleted || restored == BackupRestoreStatus.RestoreSuccessfulResetNeeded
                    ? BackupRestoreStatus.RollbackFinished : BackupRestoreStatus.RollbackFailed;
            });
        }

        /// <summary>The release recorded in FileToRestore's swu.xml, empty when it cannot be read.</summary>
        public string GetBackupReleaseData()
        {
            Dictionary<string, string> settings = OpenBackup();
            string release;
            return settings != null && settings.TryGetValue("release", out release) ? release : string.Empty;
        }

        private bool Backup(string target)
        {
            if (_device == null)
            {
                return false;
            }
            var parameters = new BackUpParameters
            {
                FilePath = target,
                IpAddress = _device.RestorableIpAddress,
                ProjectType = _device.RestorableProjectType,
                ReleaseName = _device.RestorableSwVersion,
                MacAddress = _device.EthMacAddress,
                DeviceObjectId = _device.RestorableSysObjectId,
                ProductId = _device.RestorableProductId,
                HwVersion = _device.RestorableHwRevision,
                RadioRevision = _device.RadioRevision,
                AggregateCapacity = _device.RestorableAggregateCapacity,
                TcSupported = _device.RestorableTcLicenseEnabled,
                SyncESupported = _device.RestorableSynceLicenseEnabled,
                SshProtocol = _device.RestorableSshProtocol,
                ExtendedImageMode = _device.ExtendedImageMode,
                BackupVersion = RestoreValidationService5K.BACKUP_VERSION.ToString(CultureInfo.InvariantCulture),
                BackupConfigurationXml = BackupConfigurationXml()
            };
            return CSWUHandler.BackUpSoftware(parameters);
        }

        /// <summary>The unit's configuration features, serialized; null for a unit outside the data layer or when they cannot be read.</summary>
        private string BackupConfigurationXml()
        {
            IDevice device = _unit as IDevice;
            if (device == null)
            {
                return null;
            }
            IConfigurationUploadProvider provider = ConfigurationProvider;
            IBackupConfiguration configuration = null;
            var read = new ManualResetEvent(false);
            provider.Backup(device, new ResultCallback<IBackupConfiguration>(e =>
            {
                configuration = e.Error == null ? e.Responce : null;
                read.Set();
            }));
            return read.WaitOne(CSWUHandler.BACKUPING_SOFTWARE_TIMEOUT * 1000) && configuration != null ? provider.SerializeBackupFile(configuration) : null;
        }

        private static IConfigurationUploadProvider ConfigurationProvider
        {
            get { return IoC.Get<IDataAccess>().DataLayer.ConfigurationUploadProvider; }
        }

        private Dictionary<string, string> OpenBackup()
        {
            if (string.IsNullOrEmpty(FileToRestore) || !CSWUHandler.OpenSWUPacket(FileToRestore))
            {
                return null;
            }
            return CSWUHandler.GetDictOfAllSettings(CSWUHandler.SwuSourcePath + CSWUHandler.SWU_PACKAGE_XML_NAME);
        }

        private BackupRestoreStatus Restore(bool fullRestore)
        {
            if (_device == null)
            {
                return BackupRestoreStatus.RestoreFailed;
            }
            Dictionary<string, string> settings = OpenBackup();
            if (settings == null)
            {
                RaiseValidation(GlobalResource.ERROR_3004_PackageSWUCorrupted);
                return BackupRestoreStatus.RestoreFailedDueToCorruptedFile;
            }
            string features = CSWUHandler.SwuSourcePath + CSWUHandler.SWU_PACKAGE_BACKUP_NAME;
            if (!fullRestore && _unit is IDevice && File.Exists(features))
            {
                // The callers open 006 ConfigurationRestoreViewModel on the backup's features.
                BackupConfiguration = ConfigurationProvider.DeserializeBackupFile(features);
                var openWindow = OnOpenRestoreWindow;
                if (openWindow != null)
                {
                    openWindow();
                }
                return BackupRestoreStatus.Bypass;
            }
            var validation = new RestoreValidationService5K();
            validation.Init(settings);
            string question;
            if (!validation.CheckSwRelease(_device.RestorableSwVersion, out question))
            {
                RaiseValidation(GlobalResource.ERROR_3004_PackageSWUCorrupted);
                return BackupRestoreStatus.RestoreFailedDueToCorruptedFile;
            }
            // The unit's licences are in its own device.ini: kept, the unit's copy goes back instead of the backup's.
            string deviceIni = CSWUHandler.SwuSourcePath + "\\flashDisk\\HighLink" + CSWUHandler.SWU_ODU_DEVICE_INI_PATH.Replace("/", "\\");
            var startFtp = OnStartFtpRestore;
            if (startFtp != null)
            {
                startFtp(question, settings["release"], File.Exists(deviceIni));
            }
            if (IsCanceled)
            {
                return BackupRestoreStatus.RestoreStoppedByUser;
            }
            if (KeepLicense)
            {
                CSWUHandler.AddIPForSecurityRelease(_device.RestorableIpAddress);
                using (var ftp = new FtpClientExt { Host = _device.RestorableIpAddress, Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD) })
                {
                    ftp.Download(CSWUHandler.SWU_ODU_ROOT_FOLDER + CSWUHandler.SWU_ODU_DEVICE_INI_PATH, deviceIni);
                }
            }
            // The file lists come from the backup's binaries (017 InitSiteObject), which reads the write community: FTP needs none.
            var site = new SiteForSWU(new SiteDataSwu { IPAddress = _device.RestorableIpAddress, ProjectType = _device.RestorableProjectType,
                LinkType = _device.RestorableProjectType, ReleaseName = _device.RestorableSwVersion, WriteCommunity = string.Empty });
            if (!CSWUHandler.RestoreFilesToTarget(site, fullRestore))
            {
                return BackupRestoreStatus.RestoreFailed;
            }
            // 006 VxWorksRestoreViewModel resets a unit that supports it in two steps.
            var swuUnit = _unit as IDeviceForSwu;
            return swuUnit != null && swuUnit.TwoStepResetSupported ? BackupRestoreStatus.RestoreSuccessfulResetNeeded : BackupRestoreStatus.RestoreCompleted;
        }

        private void RaiseValidation(string message)
        {
            var handler = OnValidationMessage;
            if (handler != null)
            {
                handler(message);
            }
        }

        private void Run(Func<BackupRestoreStatus> work)
        {
            new Thread(() => Work(work)) { IsBackground = true, Name = "BackupRestore" }.Start();
        }

        /// <summary>Does the work and gives its status through OnFinishBackupRestore, on the calling thread.</summary>
        private void Work(Func<BackupRestoreStatus> work)
        {
            BackupRestoreStatus status;
            try
            {
                // The transfers keep the unit's security open (017 CSWUHandler.AddIPForSecurityRelease), as the upgrade controllers do.
                SwuProcessHelper.StartSecurityTimer();
                status = work();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                status = BackupRestoreStatus.RestoreFailed;
            }
            finally
            {
                SwuProcessHelper.StopSecurityTimer();
            }
            var handler = OnFinishBackupRestore;
            if (handler != null)
            {
                handler(status);
            }
        }
    }

    /// <summary>The helper of the restore mode, built on the unit's restore data.</summary>
    public class RestoreHelper : BackupRestoreHelper
    {
        public RestoreHelper(IRestorable device)
            : base(device)
        {
        }
    }
}
