using System;
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxDALIntefaces.RW_Tools;
using BrireNor.Helpers;

namespace BraneRex
{
    /// <summary>
    /// The tools program's settings (IRuntimeSettingsSnmpc, with the upgrade settings of ISwuSettings):
    /// output folders of the scheduled backup, periodic logging and KPI files, syslog, and the start
    /// parameters of this run. ShellBootstrapper registers one instance, loaded from and saved to the
    /// user's settings file; ApiParams and UseDeviceCredentials belong to the run and are not saved.
    /// </summary>
    public class RuntimeSettingsSnmpc : IRuntimeSettingsSnmpc
    {
        public RuntimeSettingsSnmpc()
        {
            ResetSettings();
        }

        /// <summary>The user's settings file of the tools program.</summary>
        public static string SettingsFile
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ToolsManager", "RuntimeSettings.json"); }
        }

        /// <summary>The folder under the user's documents that the default output folders sit in.</summary>
        public static string DefaultFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ToolsManager"); }
        }

        #region IRuntimeSettingsSnmpc

        public string FaultManagementConfigFolder { get; set; }
        public string BulkConfigFilePath { get; set; }
        public string BulkConfigSaveFolder { get; set; }
        public ISyslogSettings SyslogSettings { get; set; }
        public IPeriodicLoggingSettings PeriodicLoggingSettings { get; set; }
        public IKpiSettings KpiSettings { get; set; }
        public string InventoryConfigFolder { get; set; }
        public string SystemInfoConfigFolder { get; set; }
        public IList<bool> SystemInfoSelectedColumns { get; set; }
        public string CountersPollingInterval { get; set; }
        public string CountersPollingOutputFolder { get; set; }
        public string CountersConfigFolder { get; set; }
        public string InputXlsFilePath { get; set; }
        public string OutputXmlSaveFolder { get; set; }
        public bool UseExternalFtpServer { get; set; }
        public InstallationTypes InstallationType { get { return InstallationTypes.Console; } }
        public InstallationClasses InstallationClass { get { return InstallationClasses.Basic; } }

        [JsonIgnore]
        public ApiParams ApiParams { get; set; }

        [JsonIgnore]
        public bool UseDeviceCredentials { get; set; }

        public void ResetSettings()
        {
            SyslogSettings = new SyslogSettings { Port = 514, ServerIp = "127.0.0.1" };
            PeriodicLoggingSettings = new PeriodicLoggingSettings
            {
                RunLogging = true,
                RunBackup = true,
                XmlOutputFolder = Path.Combine(DefaultFolder, "Logging"),
                BackupOutputFolder = Path.Combine(DefaultFolder, "Backup")
            };
            KpiSettings = new KpiSettings { IsEnabled = true, IsDaily = true, PathOutputFolder = Path.Combine(DefaultFolder, "KPI") };
            BulkBakupFolder = Path.Combine(DefaultFolder, "BulkBackup");
            SwuBackupFolderPath = BulkBakupFolder;
            SwuSnmpVersion = GlobalConsts.SnmpMode.V1;
            SwuLimitDevices = 100;
            DelayTimeBeforeSwuBackRestore = 0;
            CheckSecurityInterval = 60;
            SystemInfoSelectedColumns = new List<bool>();
        }

        #endregion

        #region ISwuSettings

        public string SwuPackagePath { get; set; }
        public string SwuBackupFolderPath { get; set; }
        public string SwuConfigFolder { get; set; }
        public GlobalConsts.SnmpMode SwuSnmpVersion { get; set; }
        public string BulkBakupFolder { get; set; }
        public bool IndirectSoftwareUpgrade { get; set; }
        public bool IndirectBackup { get; set; }
        public int DelayTimeBeforeSwuBackRestore { get; set; }
        public int SwuLimitDevices { get; set; }
        public int CheckSecurityInterval { get; set; }
        public bool IsFtpLogerOn { get; set; }
        public GlobalConsts.eUserType UserType { get; set; }
        public GlobalConsts.eUserType UserTypePriorSwu { get; set; }
        public bool? FtpFileTransferring { get; set; }

        /// <summary>The tools reach each unit directly (no RADIUS session through a base).</summary>
        public bool IsIndirectForSnmpRadius
        {
            get { return false; }
        }

        #endregion

        #region Load and save

        private static readonly JsonSerializerSettings JsonSettings = new JsonSerializerSettings
        {
            ObjectCreationHandling = ObjectCreationHandling.Reuse,
            Formatting = Formatting.Indented
        };

        /// <summary>Reads the saved settings over the defaults; a missing or unreadable file leaves the defaults.</summary>
        public void Load(string fileName)
        {
            try
            {
                if (File.Exists(fileName))
                {
                    JsonConvert.PopulateObject(File.ReadAllText(fileName), this, JsonSettings);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, "RuntimeSettingsSnmpc.Load: " + ex.Message);
            }
        }

        public void Save(string fileName)
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(fileName));
                File.WriteAllText(fileName, JsonConvert.SerializeObject(this, JsonSettings));
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, "RuntimeSettingsSnmpc.Save: " + ex.Message);
            }
        }

        #endregion
    }

    /// <summary>
    /// When and where the periodic runs put their files: the backups (one file a device) and the
    /// inventory/configuration XML files, each optionally in a folder of the day.
    /// </summary>
    public class PeriodicLoggingSettings : Model, IPeriodicLoggingSettings
    {
        public bool RunLogging { get; set; }
        public bool RunBackup { get; set; }
        public GlobalConsts.PeriodicLoggingTimeType TimeTypeBackup { get; set; }
        public TimeSpan LoggingTimeBackup { get; set; }
        public string LoggingDayBackup { get; set; }
        public GlobalConsts.PeriodicLoggingTimeType TimeTypeXml { get; set; }
        public TimeSpan LoggingTimeXml { get; set; }
        public string LoggingDayXml { get; set; }
        public string XmlOutputFolder { get; set; }
        public string BackupOutputFolder { get; set; }
        public bool MakeDateFoldersBackup { get; set; }
        public bool MakeDateFoldersXml { get; set; }

        /// <summary>With backups the run also backs each unit up; otherwise it logs the decoded configuration only.</summary>
        public GlobalConsts.PeriodicLoggingMode GetLoggingMode()
        {
            return RunBackup ? GlobalConsts.PeriodicLoggingMode.BackupAndDecodedConfig : GlobalConsts.PeriodicLoggingMode.DecodedAndConfigOnly;
        }

        public string GetBackupFullPath(string ipAddress)
        {
            return SwuProcessHelper.GetPeriodicLoggingBackupFullName(CycleFolder(BackupOutputFolder, MakeDateFoldersBackup), ipAddress);
        }

        /// <summary>The folder of this run's XML files (created).</summary>
        public string GetXmlFullPath()
        {
            return CycleFolder(XmlOutputFolder, MakeDateFoldersXml);
        }

        private static string CycleFolder(string folder, bool dateFolder)
        {
            var path = dateFolder ? Path.Combine(folder, DateTime.Now.ToString("yyyy-MM-dd")) : folder;
            Directory.CreateDirectory(path);
            return path;
        }

        public bool Equals(IPeriodicLoggingSettings other)
        {
            return other != null && RunLogging == other.RunLogging && RunBackup == other.RunBackup
                   && TimeTypeBackup == other.TimeTypeBackup && LoggingTimeBackup == other.LoggingTimeBackup && LoggingDayBackup == other.LoggingDayBackup
                   && TimeTypeXml == other.TimeTypeXml && LoggingTimeXml == other.LoggingTimeXml && LoggingDayXml == other.LoggingDayXml
                   && XmlOutputFolder == other.XmlOutputFolder && BackupOutputFolder == other.BackupOutputFolder
                   && MakeDateFoldersBackup == other.MakeDateFoldersBackup && MakeDateFoldersXml == other.MakeDateFoldersXml;
        }

        public IPeriodicLoggingSettings Clone()
        {
            return (IPeriodicLoggingSettings)MemberwiseClone();
        }
    }

    /// <summary>Whether KPIs are collected, which summaries are kept, and where the KPI files go.</summary>
    public class KpiSettings : Model, IKpiSettings
    {
        public bool IsEnabled { get; set; }
        public bool IsDaily { get; set; }
        public bool IsMontly { get; set; }
        public bool IsYearly { get; set; }
        public string PathOutputFolder { get; set; }

        public IKpiSettings Clone()
        {
            return (IKpiSettings)MemberwiseClone();
        }
    }
}
