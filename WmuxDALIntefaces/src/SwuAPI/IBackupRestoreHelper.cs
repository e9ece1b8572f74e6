/*
 * Backup and restore entry points: data backup, software backup, rollback, and full or partial
 * data restore. It has settable file paths, cancel and license-keeping flags and a backup
 * configuration. Results arrive through OnFinishBackupRestore as a BackupRestoreStatus, and
 * further events cover the start of an FTP restore, opening the restore window and validation
 * messages.
 */
using System;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALIntefaces.SwuAPI
{
  public interface IBackupRestoreHelper
  {
    event Action<BackupRestoreStatus> OnFinishBackupRestore;
    event Action<string, string, bool> OnStartFtpRestore;
    event Action OnOpenRestoreWindow;
    event Action<string> OnValidationMessage;
    bool IsCanceled { get; set; }
    string DefaultBackupFilePath { get; set; }
    string DefaultBackupFileName { get; set; }
    string FileToRestore { get; set; }
    IBackupConfiguration BackupConfiguration { get; set; }
    bool KeepLicense { get; set; }
    void BackupData();
    void BackUpSoftware();
    void RollBack();
    /// <summary>
    /// fullRestore picks a full or a partial data restore. The outcome comes through
    /// OnFinishBackupRestore, not a return value.
    /// </summary>
    void RestoreData(bool fullRestore);
    string GetBackupReleaseData();
  }
}
