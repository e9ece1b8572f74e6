/*
 * Step callbacks for a software change process, covering checking, downloading, validating,
 * backing up, uploading, upgrading, comparing and deleting. Finish notifications accompany these
 * steps, and error, timeout and extended-delete hooks take untyped object arrays whose order and
 * types the receiver must know.
 */
namespace WmuxDALIntefaces.Interfaces
{
  public interface ISwChangeService
  {
    void OnCheckingFile();
    void OnDownloadingFile();
    void DownloadingBackupFinished();
    void OnValidatingFile();
    void OnUpgrading();
    void OnUploadingFile(); 
    void OnUploadingFinished();
    void OnUpgradingFinishedNoReset();
    void OnBackuping();
    void OnDeletingFile();
    void OnUpgradingFinished();
    void OnComparingPackage();
    void OnErrorOccured(object[] args);
    void OnTimeoutOccured(object[] args);
    void OnInit();
    void OnDeletingFileExt(object[] args);
  }
}
