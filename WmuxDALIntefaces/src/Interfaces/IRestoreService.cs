/*
 * Extends the software-change steps for restore. It adds a write-only package size, backup file
 * name and PreserveIp flag, and callbacks for metadata, failed checking, restoring and validation
 * errors.
 */
namespace WmuxDALIntefaces.Interfaces
{
  public interface IRestoreService : ISwChangeService
  {    
    long PackageSizeInBytes { set; }

    //Download backup
    string BackupFileName { set; }

    //Get metadata info
    void OnCheckingFileFailed();    

    //Restore
    void OnRestoring();
    void OnRestoringFinished();
    void OnGettingMetadata();
    void OnValidatingError();

    bool PreserveIp { set; }
  }
}
