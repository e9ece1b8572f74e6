/*
 * Wraps CSWUHandler's package, FTP and security operations as static methods for controllers.
 * Explicit interface members forward to the same statics, so the class can also be handed out as
 * an ISwuProcessHelper instance. It also sorts device states: NotRunnable decides which states
 * keep a device out of a run, and GetStatusCategory maps each state to a screen category, with any
 * unlisted state shown as an error. Backup and periodic-logging file names are built from the
 * device IP and the current local time. Periodic logging runs the optional backup and then fetches
 * the device's configuration file over FTP after opening its security.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using BrireNor.WinForm;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using ZalmeRio;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Package and device-file operations of the software upgrade, backup and periodic logging of
    /// this part and of 010. The package, FTP and security work is 017's CSWUHandler (the same
    /// operations of the WinForms upgrade screen); the statics are what the controllers call, the
    /// instance is the ISwuProcessHelper that SwuStandAloneProvider hands out.
    /// </summary>
    public class SwuProcessHelper : ISwuProcessHelper
    {
        public static string SwuSourcePath
        {
            get { return CSWUHandler.SwuSourcePath; }
        }

        public static string SwuDestinationPath
        {
            get { return CSWUHandler.SwuDestinationPath; }
        }

        /// <summary>Work folder of the device recovery (one sub-folder a device).</summary>
        public static string SwuRecoveryFolder
        {
            // The current process id in the folder name keeps recovery folders of instances
            // running at the same time apart. The string is rebuilt on each access but stays the
            // same for the life of the process.
            get { return string.Format("{0}\\SWU\\Recovery{1}", GlobalConsts.NmsTempFolderPath, Process.GetCurrentProcess().Id); }
        }

        public static bool OpenSwuPacket(string filePath)
        {
            return CSWUHandler.OpenSWUPacket(filePath);
        }

        public static Dictionary<string, string> GetDictOfAllSettings(string filePath)
        {
            return CSWUHandler.GetDictOfAllSettings(filePath);
        }

        public static void CopyDirectory(string sourceDir, string destinationDir)
        {
            CSWUHandler.CopyDirectory(sourceDir, destinationDir);
        }

        public static void StartSecurityTimer()
        {
            CSWUHandler.StartSecurityTimer();
        }

        public static void StopSecurityTimer()
        {
            CSWUHandler.StopSecurityTimer();
        }

        /// <summary>
        /// Keeps the package tree of the device kind (the CPE tree for a CPE, else the base's) as the
        /// "HighLink" folder of the copy at destinationPath. A lite package carries one tree only.
        /// </summary>
        public static bool RenameHighLinkDirectory(GlobalConsts.eProjectType projectType, string destinationPath, bool isLitePackage)
        {
            // Exactly these four project types count as CPE; any other type, including an enum
            // member added later, gets the base tree.
            bool isCpe = projectType == GlobalConsts.eProjectType.HarmonyCPE || projectType == GlobalConsts.eProjectType.eCpe ||
                         projectType == GlobalConsts.eProjectType.TypeCPE_SLAVE || projectType == GlobalConsts.eProjectType.RENRELOR5000SS;
            if (isLitePackage)
            {
                GlobalMethods.Log("RenameHighLinkDirectory: lite package, " + (isCpe ? "CPE" : "base") + " tree", false);
            }
            return CSWUHandler.RenameHighLinkDirectory(isCpe, destinationPath);
        }

        /// <summary>
        /// States that keep a device out of a run, checked by hash lookup. Any state not listed
        /// here, including success and progress states, counts as runnable.
        /// </summary>
        private static readonly HashSet<SwuStatus> NotRunnable = new HashSet<SwuStatus>
        {
            SwuStatus.ConnectivityProblem, SwuStatus.NotSupportedDevice, SwuStatus.ReadWriteCommunityInvalid,
            SwuStatus.NoFtpConnection, SwuStatus.DeviceIsNotInSnmpcDb, SwuStatus.PackageIncompatible,
            SwuStatus.ProductIncompatible, SwuStatus.AuthorizationError, SwuStatus.SnmpV3ReadOnly,
            SwuStatus.NoUlcPackageError, SwuStatus.IndirectNotSupported, SwuStatus.IndirectNotSupportedUnregisteredHsu,
            SwuStatus.DirectOperationIsNotApplicableInInDirectMode, SwuStatus.IndirectNotSupportedHbs,
            SwuStatus.IndirectBaseIpV6NotSupported, SwuStatus.ErrorReadingInstalledVersionRelease, SwuStatus.InProcess,
            SwuStatus.UpgradeNotNeeded, SwuStatus.WrongCommunity, SwuStatus.UnrecognizedProject, SwuStatus.Incompatible,
            SwuStatus.NotSupported, SwuStatus.Inaccessible, SwuStatus.SnmpV3ReadOnlyUsersNotSupportSwu,
            SwuStatus.SnmpWriteCommunityIncorrect, SwuStatus.CannotUpgradeReadOnly, SwuStatus.CannotUpgradeInIndirectMode,
            SwuStatus.CannotUpgradeIndirectNotSupported, SwuStatus.CannotUpgradeLinkDown, SwuStatus.CantUpgradeToDuoRelease
        };

        /// <summary>Whether a device in this state takes part in a run (its checks against the package passed).</summary>
        public static bool IsSwuDeviceStatusRunnable(SwuStatus status)
        {
            // For example, InProcess is in the set, so a device already in a run is not runnable
            // again, while NotStarted is not in the set and is runnable.
            return !NotRunnable.Contains(status);
        }

        /// <summary>The meaning of a state for the screen: finished well, with a warning, failed, or under way.</summary>
        public static SwuStatusCategories GetStatusCategory(SwuStatus status)
        {
            // Grouping is by explicit case lists, and the lists do not follow the names alone:
            // UpgradeCompWaitingForReset counts as no error, while DoNotUpgrade and
            // CommunicationOk fall in the not-defined group.
            switch (status)
            {
                case SwuStatus.NoError:
                case SwuStatus.SwuFinishedSuccessfully:
                case SwuStatus.ResetDone:
                case SwuStatus.SwLoaded:
                case SwuStatus.UpgradeSwuSuccess:
                case SwuStatus.BackupSwuToFtpSuccess:
                case SwuStatus.DownloadPackageSuccess:
                case SwuStatus.Finished:
                case SwuStatus.OK:
                case SwuStatus.done:
                case SwuStatus.ftpDownloadSucceeded:
                case SwuStatus.UpgradeCompWaitingForReset:
                    return SwuStatusCategories.NoErrorCategory;
                case SwuStatus.SwuFinishedSuccessfullyWithWarning:
                case SwuStatus.Gen4UpgradeCompWarning:
                case SwuStatus.ExternalWarning:
                case SwuStatus.OduSetModeReadOnly:
                case SwuStatus.OduSetModeReadOnlyBeforeReset:
                    return SwuStatusCategories.WarningCategory;
                // Idle, waiting and in-progress states, which have neither passed nor failed, map
                // to the not-defined category.
                case SwuStatus.None:
                case SwuStatus.Undefined:
                case SwuStatus.NotStarted:
                case SwuStatus.READY:
                case SwuStatus.Ready:
                case SwuStatus.Valid:
                case SwuStatus.Active:
                case SwuStatus.InProcess:
                case SwuStatus.Backup:
                case SwuStatus.UploadingFiles:
                case SwuStatus.DownloadConfigFiles:
                case SwuStatus.DownloadingConfigFiles:
                case SwuStatus.GoingToReset:
                case SwuStatus.ValidatingSw:
                case SwuStatus.SwUpgrading:
                case SwuStatus.SwuUpgardingDevice:
                case SwuStatus.Installing:
                case SwuStatus.ConnectToDevice:
                case SwuStatus.DeviceDiscovery:
                case SwuStatus.CheckPackageVersion:
                case SwuStatus.UploadPackageToFtp:
                case SwuStatus.fileTransfer:
                case SwuStatus.backupLinuxSystem:
                case SwuStatus.DownloadingOrActivatingOrInstall:
                case SwuStatus.WaitingMngrConfirmation:
                case SwuStatus.ConfirmedDeviceReboot:
                case SwuStatus.ConfirmedMngrReboot:
                case SwuStatus.ExtractIP1000Package:
                case SwuStatus.CommunicationOk:
                case SwuStatus.DoNotUpgrade:
                    return SwuStatusCategories.NotDefinedCategory;
                // Every state without a case above, including any enum member added later, is
                // shown as an error.
                default:
                    return SwuStatusCategories.ErrorCategory;
            }
        }

        /// <summary>
        /// Name of a device's backup file in folder: "&lt;ip&gt;_&lt;date&gt;.backup", or ".bin" for the full
        /// image backup of a Linux (ULC) unit.
        /// </summary>
        public static string GetBackupFullName(string folder, string ipAddress, bool isUlcFullBackup)
        {
            // A non-empty folder is created if it is missing, so the caller can write the file at
            // once. A null or empty folder is skipped, and the result is then a bare file name
            // relative to the working directory.
            if (!string.IsNullOrEmpty(folder) && !Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            // The local time to the second makes up the name. Colons in an IPv6 address are not
            // replaced here; GetPeriodicLoggingBackupFullName replaces them before calling.
            string name = string.Format("{0}_{1:yyyy-MM-dd_HH-mm-ss}{2}", ipAddress, DateTime.Now, isUlcFullBackup ? ".bin" : ".backup");
            return Path.Combine(folder ?? string.Empty, name);
        }

        /// <summary>Backs up the device's ODU files into backUpParameters.FilePath (017 CSWUHandler.BackUpSoftware).</summary>
        public static bool BackUpSoftware(BackUpParameters backUpParameters, IDeviceForSwu device)
        {
            // The device argument is used only for the log line; when it is null, the IP address
            // from the parameters is logged instead.
            bool result = CSWUHandler.BackUpSoftware(backUpParameters);
            GlobalMethods.Log(string.Format("Backup of {0} to {1}: {2}", device != null ? device.IpAddress : backUpParameters.IpAddress,
                backUpParameters.FilePath, result ? "done" : "failed"), false);
            return result;
        }

        /// <summary>
        /// Periodic logging of one device: the backup (unless the mode logs the decoded data only) and
        /// the device's configuration file for the inventory XML, which 010 reads from
        /// SwuDestinationPath\&lt;ip&gt;\device.ini.
        /// </summary>
        public static bool PeriodicLoggingAndBackup(BackUpParameters backUpParameters, IDeviceForSwu device)
        {
            bool backupDone = true;
            // In DecodedAndConfigOnly mode the backup is skipped and backupDone stays true, so the
            // result then depends only on the configuration download.
            if (backUpParameters.PeriodicLoggingMode != GlobalConsts.PeriodicLoggingMode.DecodedAndConfigOnly)
            {
                backupDone = BackUpSoftware(backUpParameters, device);
            }
            // DownloadDeviceIni is evaluated first, so the configuration file is fetched even when
            // the backup failed; the result is true only when both succeeded.
            return DownloadDeviceIni(backUpParameters.IpAddress) && backupDone;
        }

        private static bool DownloadDeviceIni(string ipAddress)
        {
            try
            {
                // SwuDestinationPath is joined to the IP address without a separator, so it must
                // end with one. Colons become dashes so an IPv6 address gives a valid Windows
                // folder name, and CreateDirectory does nothing when the folder already exists.
                string folder = SwuDestinationPath + ipAddress.Replace(":", "-");
                Directory.CreateDirectory(folder);
                // The device's security opening runs before the FTP session is set up for the
                // transfer.
                CSWUHandler.RunOpenSecurity(ipAddress);
                using (var client = new FtpClientExt())
                {
                    client.Host = ipAddress;
                    client.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
                    string remote = CSWUHandler.SWU_ODU_ROOT_FOLDER + CSWUHandler.SWU_ODU_DEVICE_INI_PATH;
                    // A device without the file gives false without raising an exception, the same
                    // result as a failed transfer.
                    if (!client.FileExists(remote))
                    {
                        return false;
                    }
                    // The local name device.ini is fixed, which matches the path the
                    // periodic-logging reader expects under the device folder.
                    client.Download(remote, folder + "\\device.ini");
                }
                return true;
            }
            catch (Exception ex)
            {
                // Any failure, from creating the folder to the transfer, is logged and reported as
                // false instead of being thrown to the caller.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>Name of a device's periodic-logging XML in folderPath (010 PeriodicLoggingManager).</summary>
        public static string GetXmlFullName(string folderPath, string ipAddress)
        {
            // Colons are replaced for IPv6 addresses, and a null folder gives a bare name. Unlike
            // GetBackupFullName, this method does not create the folder.
            return Path.Combine(folderPath ?? string.Empty, string.Format("{0}_{1:yyyy-MM-dd_HH-mm-ss}.xml", ipAddress.Replace(":", "-"), DateTime.Now));
        }

        public static string GetPeriodicLoggingBackupFullName(string folderPath, string ipAddress)
        {
            // Colons are replaced before delegating, so IPv6 addresses give valid file names.
            // Because false is passed, the name ends in .backup and never in .bin.
            return GetBackupFullName(folderPath, ipAddress.Replace(":", "-"), false);
        }

        #region ISwuProcessHelper

        /// <summary>
        /// The interface members forward to the statics, so the instance and the static callers get
        /// the same behaviour.
        /// </summary>
        bool ISwuProcessHelper.OpenSwuPacket(string filePath)
        {
            return OpenSwuPacket(filePath);
        }

        /// <summary>
        /// A Linux (ULC) firmware package is used as it is: it is copied to where the FTPS server
        /// serves it from (GlobalMethods.GetSwuUlcSourceFilePath).
        /// </summary>
        bool ISwuProcessHelper.OpenFirmwarePacket(string packagePath)
        {
            try
            {
                // A missing package returns false before anything is copied or created.
                if (!File.Exists(packagePath))
                {
                    return false;
                }
                // The target comes from GetSwuUlcSourceFilePath(false), the same path that
                // VxWorks2LinuxUpgradeHelper uploads to the FTPS server.
                string target = GlobalMethods.GetSwuUlcSourceFilePath(false);
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                // Overwrite is on, so a firmware package opened earlier at the target is replaced.
                File.Copy(packagePath, target, true);
                return true;
            }
            catch (Exception ex)
            {
                // Copy and I/O errors are logged and turned into false.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        bool ISwuProcessHelper.PackageSwu(string swuDir, string zipFileName)
        {
            return CSWUHandler.PackageSWU(swuDir, zipFileName);
        }

        Dictionary<string, string> ISwuProcessHelper.GetDictOfAllSettings(string filePath)
        {
            return GetDictOfAllSettings(filePath);
        }

        string ISwuProcessHelper.SwuSourcePath
        {
            get { return SwuSourcePath; }
        }

        string ISwuProcessHelper.SwuDestinationPath
        {
            get { return SwuDestinationPath; }
        }

        /// <summary>
        /// The package XML and backup names are CSWUHandler's constants, so reading a package and
        /// packing one use the same names.
        /// </summary>
        string ISwuProcessHelper.SwuPackageXmlName
        {
            get { return CSWUHandler.SWU_PACKAGE_XML_NAME; }
        }

        string ISwuProcessHelper.SwuPackageBackupName
        {
            get { return CSWUHandler.SWU_PACKAGE_BACKUP_NAME; }
        }

        /// <summary>
        /// Start and stop go to CSWUHandler's security timer, which repeats the security opening of
        /// added devices while a run lasts.
        /// </summary>
        void ISwuProcessHelper.StartSecurityTimer()
        {
            StartSecurityTimer();
        }

        void ISwuProcessHelper.StopSecurityTimer()
        {
            StopSecurityTimer();
        }

        string ISwuProcessHelper.GetPeriodicLoggingBackupFullName(string folderPath, string ipAddress)
        {
            return GetPeriodicLoggingBackupFullName(folderPath, ipAddress);
        }

        #endregion
    }
}
