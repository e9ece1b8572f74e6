/*
 * Extends the SNMP-based upgrade device with package metadata and callback-driven operations.
 * StartUpgrade and StartBackup are void and report completion by invoking Action<ISwuDeviceUlc>
 * delegates that receive the device itself. GetManagerIp reports through an Action<bool>, so
 * callers get results in callbacks rather than return values.
 */
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISwuDeviceUlc : ISnmpBasedDeviceForSwu
    {
        long PackageSizeInBytes { get;set; }
        string PackageId { get; set; }
        string RemoteFilePath { get; set; }

        /// <summary>
        /// Takes separate completion callbacks for the upgrade and for the backup, along with the
        /// withBackup and cancelReset switches.
        /// </summary>
        void StartUpgrade(bool withBackup, bool cancelReset, System.Action<ISwuDeviceUlc> swuFinished , System.Action<ISwuDeviceUlc> swuBackupFinishedAction);
        void StartBackup(string filePath, System.Action<ISwuDeviceUlc> swuFinishedAction);

        void GetManagerIp(System.Action<bool> callback);

        void ContinueUpgrade();

        
        //new restoration members
        IVxWorksRestorable DeviceDataForRestore { get; }

        eWISupportState HttpState { get; }
        bool ForceFtpUsageForSwu { get; }

        
    }
}
