/*
 * Holds the SWU settings. These cover package, backup, config and bulk backup folder paths, the
 * SNMP version, indirect upgrade and backup switches, delay, device-limit and security-check
 * integers, FTP logging, and the current and prior user type.
 */
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISwuSettings
    {
        string SwuPackagePath { get; set; }

        string SwuBackupFolderPath { get; set; }

        string SwuConfigFolder { get; set; }

        SnmpMode SwuSnmpVersion{get; set;} 

        string BulkBakupFolder { get; set; }

        bool IndirectSoftwareUpgrade { get; set; }

        bool IndirectBackup { get; set; }

        int DelayTimeBeforeSwuBackRestore { get; set; }

        int SwuLimitDevices { get; set; }

        int CheckSecurityInterval { get; set; }

        bool IsFtpLogerOn { get; set; }

        eUserType UserType { get; set; }

        /// <summary>
        ///  Last logged on user 
        /// </summary>
        eUserType UserTypePriorSwu { get; set; }

        /// <summary>
        /// Nullable bool, so it has a third, unset state besides true and false that readers must
        /// handle.
        /// </summary>
        bool? FtpFileTransferring { get; set; }

        /// <summary>
        /// Get-only, unlike the settable switches around it.
        /// </summary>
        bool IsIndirectForSnmpRadius { get; }
    }
}
