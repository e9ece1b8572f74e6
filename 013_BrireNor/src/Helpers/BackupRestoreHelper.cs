using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading;
using BrireNor.WinForm;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.SwuAPI;
using SiteDataSwu = WmuxCommonCS.SiteDataSwu;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Backup and restore of one VxWorks unit's ODU files from the configuration dialogs (016) and the
    /// restore windows (006), on 017's CSWUHandler: a backup downloads the unit's files by FTP into an
    /// encrypted .backup file (with its swu.xml); a restore opens such a file and puts the files back
    /// (configuration only, or all). The result comes through OnFinishBackupRestore, on a worker
    /// thread. The unit is read from its restore data (IVxWorksRestorable).
    /// </summary>
    public class BackupRestoreHelper : IBackupRestoreHelper
    {
        private readonly IVxWorksRestorable _device;

        public event Action<BackupRestoreStatus> OnFinishBackupRestore;
        public event Action<string, string, bool> OnStartFtpRestore;
        public event Action OnOpenRestoreWindow;
        public event Action<string> OnValidationMessage;

        public BackupRestoreHelper(IDevice device)
            : this(device == null ? null : device.DeviceDataForRestore ?? device as IRestorable)
        {
        }

        public BackupRestoreHelper(IRestorable device)
        {
            _device = device as IVxWorksRestorable;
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

        /// <summary>Backs up into the default file of the default folder.</summary>
        public void BackUpSoftware()
        {
            string target = Path.Combine(DefaultBackupFilePath, DefaultBackupFileName);
            Run(() => Backup(target) ? BackupRestoreStatus.BackupCompleted : BackupRestoreStatus.BackupFailed);
        }

        /// <summary>Puts back the files of FileToRestore: all of them (fullRestore) or the configuration only.</summary>
        public void RestoreData(bool fullRestore)
        {
            Run(() => Restore(fullRestore));
        }

        /// <summary>Puts the unit's own files back: the "Rc" copy of its image that a restore keeps until it is done.</summary>
        public void RollBack()
        {
            Run(() => Restore(true) == BackupRestoreStatus.RestoreCompleted ? BackupRestoreStatus.RollbackFinished : BackupRestoreStatus.RollbackFailed);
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
                BackupVersion = RestoreValidationService5K.BACKUP_VERSION.ToString(CultureInfo.InvariantCulture)
            };
            return CSWUHandler.BackUpSoftware(parameters);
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
            if (IsCanceled)
            {
                return BackupRestoreStatus.RestoreStoppedByUser;
            }
            Dictionary<string, string> settings = OpenBackup();
            if (settings == null)
            {
                RaiseValidation(GlobalResource.ERROR_3004_PackageSWUCorrupted);
                return BackupRestoreStatus.RestoreFailedDueToCorruptedFile;
            }
            // The file lists come from the backup's binaries (017 InitSiteObject), which reads the write community: FTP needs none.
            var site = new SiteForSWU(new SiteDataSwu { IPAddress = _device.RestorableIpAddress, ProjectType = _device.RestorableProjectType,
                LinkType = _device.RestorableProjectType, ReleaseName = _device.RestorableSwVersion, WriteCommunity = string.Empty });
            var startFtp = OnStartFtpRestore;
            if (startFtp != null)
            {
                startFtp(_device.RestorableIpAddress, FileToRestore, fullRestore);
            }
            return CSWUHandler.RestoreFilesToTarget(site, fullRestore) ? BackupRestoreStatus.RestoreCompleted : BackupRestoreStatus.RestoreFailed;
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
            new Thread(() =>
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
            }) { IsBackground = true, Name = "BackupRestore" }.Start();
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
