/*
 * Software change service that also accepts a backup file name, which is write-only.
 */
namespace WmuxDALIntefaces.Interfaces
{
  public interface IBackupService : ISwChangeService
  { 
    string BackupFileName { set; }
  }
}
