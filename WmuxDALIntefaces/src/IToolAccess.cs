/*
 * Aggregates the tool services behind one access point: the upgrade provider, the restore
 * provider, and the periodic logger, scheduled backup and KPI managers. It offers Init and
 * Dispose, and maps a sysObjectId string to an eProjectType.
 */
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces.Interfaces.SwuAPI;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALIntefaces
{
    public interface IToolAccess
    {
        ISoftwareUpgradeProvider SwuProvider { get; }

        IRestoreProvider RestoreProvider { get; }

        IPeriodicLoggerManager PeriodicLogger { get; }

        IScheduledBackupManager ScheduledBackupManager { get; }

        IKpiManager KpiManager { get; }

        void Init();

        /// <summary>
        /// Declared as a plain method rather than through IDisposable, so a using statement cannot
        /// dispose an IToolAccess reference; callers must call it explicitly.
        /// </summary>
        void Dispose();

        eProjectType GetMyProjectType(string sysObjectId);
    }
}
