/*
 * Runtime settings contract extending ISwuSettings. It holds folders and file paths for fault
 * management, bulk configuration, inventory, system info, counters polling and XLS-to-XML
 * conversion, plus nested syslog, periodic logging and KPI settings, ApiParams, FTP and credential
 * flags, and read-only installation type and class.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;

namespace WmuxDALIntefaces.RW_Tools
{
    /// <summary>
    /// Values start at 1, so default(InstallationTypes), which is 0, matches no member.
    /// InstallationClasses below does the same.
    /// </summary>
    public enum InstallationTypes
    {
        Server = 1,
        Poller = 2,
        Console = 3,
    }

    public enum InstallationClasses
    {
        Basic = 1,
        Platinum = 2
    }

    public interface IRuntimeSettingsSnmpc : ISwuSettings
    {
        string FaultManagementConfigFolder { get; set; }
        string BulkConfigFilePath { get; set; }
        string BulkConfigSaveFolder { get; set; }
        ISyslogSettings SyslogSettings { get; set; }
        IPeriodicLoggingSettings PeriodicLoggingSettings { get; set; }
        IKpiSettings KpiSettings { get; set; }
        string InventoryConfigFolder { get; set; }
        string SystemInfoConfigFolder { get; set; }
        /// <summary>
        /// One flag per system-info column, where the list index gives the column position.
        /// </summary>
        IList<bool> SystemInfoSelectedColumns { get; set; }
        /// <summary>
        /// The polling interval is kept as a string and must be parsed before any numeric use.
        /// </summary>
        string CountersPollingInterval { get; set; }
        string CountersPollingOutputFolder { get; set; }
        string CountersConfigFolder { get; set; }
        string InputXlsFilePath { get; set; }
        string OutputXmlSaveFolder { get; set; }
        void ResetSettings();
        bool UseExternalFtpServer { get; set; }
        /// <summary>
        /// Installation type and class have no setters here, unlike the other settings.
        /// </summary>
        InstallationTypes InstallationType { get; }
        InstallationClasses InstallationClass { get; }
        ApiParams ApiParams { get; set; }
        bool UseDeviceCredentials { get; set; }
    }
}
