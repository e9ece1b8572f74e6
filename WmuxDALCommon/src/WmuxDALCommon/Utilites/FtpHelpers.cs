// The project's own FTP helpers of the Linux (ULC) upgrade, backup and restore flows, in the
// namespace that their users import (WmuxDALCommon.Utilites; 008 services, 009 BtsPointToPoint
// and CCpeManager, 013 controllers). Written from the callers: the program's own FTPS server
// (003 FtpsServerWrapper, started with GetPassword(true)) serves the units, which log in as
// "oduswu" (folder SWU_ULC: firmware and restore files) or "odubackup" (folder Backup: the
// backups that the units upload), both with the password of the running server.
using System;
using System.IO;
using System.Security.Cryptography;
using WmuxCommonCS;

namespace WmuxDALCommon.Utilites
{
    public static class FtpSecurityHelper
    {
        private const string Chars = "ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnpqrstuvwxyz23456789";
        private const int Length = 16;
        private static readonly object Sync = new object();
        private static string _password = string.Empty;

        /// <summary>
        /// The password of the program's FTPS accounts. newPassword: make a new one (done when the
        /// server starts); otherwise the current one, empty while no server was started.
        /// </summary>
        public static string GetPassword(bool newPassword = false)
        {
            lock (Sync)
            {
                if (newPassword)
                {
                    var bytes = new byte[Length];
                    using (var rng = new RNGCryptoServiceProvider())
                        rng.GetBytes(bytes);
                    var chars = new char[Length];
                    for (int i = 0; i < Length; i++)
                        chars[i] = Chars[bytes[i] % Chars.Length];
                    _password = new string(chars);
                }
                return _password;
            }
        }
    }

    public static class FtpHelperMethods
    {
        /// <summary>Folder of the "oduswu" account (003 DefaultSettings.SwuFolderPath).</summary>
        public static string SwuFolderPath
        {
            get { return Path.Combine(GlobalConsts.NmsTempFolderPath, "SWU_ULC"); }
        }

        /// <summary>Folder of the "odubackup" account (003 DefaultSettings.BackupFolderPath).</summary>
        public static string BackupFolderPath
        {
            get { return Path.Combine(GlobalConsts.NmsTempFolderPath, "Backup"); }
        }

        /// <summary>Name under which a unit fetches a restore file (RestoreService.GetDownloadCommandString).</summary>
        public static string RestoreFileName
        {
            get { return string.Format("backup_{0}.bin", System.Diagnostics.Process.GetCurrentProcess().Id); }
        }

        /// <summary>Puts a backup file where a unit fetches it for a restore; gives its size.</summary>
        public static bool UploadPackageToFtpServer(string localFilePath, out long packageSizeInBytes)
        {
            packageSizeInBytes = 0;
            try
            {
                Directory.CreateDirectory(SwuFolderPath);
                string target = Path.Combine(SwuFolderPath, RestoreFileName);
                File.Copy(localFilePath, target, true);
                packageSizeInBytes = new FileInfo(target).Length;
                GlobalMethods.Log("FTP package ready: " + target + " (" + packageSizeInBytes + " bytes)", false);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Moves the backup that a unit uploaded (remoteFileName in the backup folder) to
        /// backupFileName; an existing folder there takes the file under its own name.
        /// </summary>
        public static bool DownloadBackupFromFtpServer(string backupFileName, string remoteFileName)
        {
            try
            {
                string source = Path.Combine(BackupFolderPath, Path.GetFileName(remoteFileName ?? string.Empty));
                if (!File.Exists(source))
                {
                    ErrorLogger.addToLog("Backup file not uploaded by the unit: " + source, string.Empty, LogLevel.ERROR);
                    return false;
                }
                string target = Directory.Exists(backupFileName) ? Path.Combine(backupFileName, Path.GetFileName(source)) : backupFileName;
                string folder = Path.GetDirectoryName(Path.GetFullPath(target));
                if (!string.IsNullOrEmpty(folder))
                    Directory.CreateDirectory(folder);
                File.Copy(source, target, true);
                File.Delete(source);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
    }
}
