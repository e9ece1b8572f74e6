/*
 * Entry point for the upgrade tooling. It returns the upgrade, backup and restore main screens as
 * windows with events, and builds a backup/restore helper for a restorable device in a chosen
 * BackupRestoreModes value. It also exposes the source, site, process and task scheduler helpers
 * as read-only properties.
 */
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.SwuAPI;

namespace WmuxDALIntefaces
{
    public interface ISwuStandAloneProvider
    {
        IMultiWindowItemWithEvents GetSwUpgradeMainScreen(WindowKey key);
        IMultiWindowItemWithEvents GetBackupMainScreen(WindowKey key);
        
        IBackupRestoreHelper DeviceBackupRestoreHelper(IRestorable targetDevice, BackupRestoreModes backupRestoreMode);
        ISourceHelper SwuSourceHelper { get; }
        ISiteForSWU SiteForSWU { get; }
        ISwuProcessHelper SwuProcessHelper { get; }
        ITaskSchedulerHelper TaskSchedulerHelper { get;  }


        IMultiWindowItemWithEvents GetRestoreMainScreen(IRestorable deviceToRestore);
    }
}
