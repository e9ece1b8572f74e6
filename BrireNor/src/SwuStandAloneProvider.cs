using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.SwuAPI;
using BrireNor.Backup.ViewModels;
using BrireNor.Helpers;
using BrireNor.Helpers.FileTranfer;
using BrireNor.Shell.ViewModels;
using SiteForSWU = BrireNor.SiteForSWU;


namespace BrireNor
{
  /// <summary>
  /// Factory for the stand-alone upgrade, backup and restore screens and their helpers.
  /// </summary>
  public class SwuStandAloneProvider : ISwuStandAloneProvider
  {
    public IMultiWindowItemWithEvents GetSwUpgradeMainScreen(WindowKey key)
    {
      var retModel = new SwUpgradeMainScreenViewModel(key);

      return retModel;
    }

    public IMultiWindowItemWithEvents GetBackupMainScreen(WindowKey key)
    {
      var backupOpModel = new BulkBackupMainWindowViewModel(key);

      return backupOpModel;
    }

    public IMultiWindowItemWithEvents GetRestoreMainScreen(IRestorable deviceToRestore)
    {
      var restoreOpModel = BraveRo.Helpers.RestoreViewModelHelper.GetRestoreViewModel(deviceToRestore, false, true);

      return restoreOpModel;
    }


    /// <summary>
    /// Restore mode gets a RestoreHelper built on the IRestorable. Every other mode gets a
    /// BackupRestoreHelper, built on an IDevice or on the restore data a listed unit holds.
    /// </summary>
    public IBackupRestoreHelper DeviceBackupRestoreHelper(IRestorable targetDevice, GlobalConsts.BackupRestoreModes backupRestoreMode)
    {

      if (backupRestoreMode == GlobalConsts.BackupRestoreModes.Restore)
      {
        return new RestoreHelper(targetDevice);
      }
      else
      {
        var targetDev = targetDevice as IDevice;
        if (targetDev == null)
        {
          // A unit of the tools' device list is no IDevice: its restore data is.
          return new BackupRestoreHelper((targetDevice as ISwuDeviceCpe)?.DeviceDataForRestore ?? (targetDevice as ISwuDeviceBts)?.DeviceDataForRestore
            ?? (targetDevice as ISwuDeviceUlc)?.DeviceDataForRestore, targetDevice);
        }
        return new BackupRestoreHelper(targetDev);
      }

    }


    /// <summary>
    /// Each get returns a new instance, so callers that need shared state must keep their own
    /// reference. The same applies to the properties below.
    /// </summary>
    public ISourceHelper SwuSourceHelper { get { return new SourceHelper(); } }

    public ISiteForSWU SiteForSWU { get { return new SiteForSWU(); } }

    public ISwuProcessHelper SwuProcessHelper { get { return new SwuProcessHelper(); } }

    public ITaskSchedulerHelper TaskSchedulerHelper { get { return new TaskSchedulerHelper(); } }

  }

}
