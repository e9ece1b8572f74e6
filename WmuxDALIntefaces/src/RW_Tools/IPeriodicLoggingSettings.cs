/*
 * Cloneable, equatable LogoFX model that schedules two independent jobs, backup and XML logging.
 * Each job has its own run flag, time type, TimeSpan time, day string, output folder and
 * date-folder flag. GetLoggingMode returns a mode from these settings, and the two path methods
 * return output paths.
 */
using System;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces.RW_Tools
{
    public interface IPeriodicLoggingSettings : IModel, IModel<int>, IEquatable<IPeriodicLoggingSettings>, IClonable<IPeriodicLoggingSettings>
    {
        bool RunLogging { get; set; }
        bool RunBackup { get; set; }

        //backup
        GlobalConsts.PeriodicLoggingTimeType TimeTypeBackup { get; set; }
        TimeSpan LoggingTimeBackup { get; set; }
        string LoggingDayBackup { get; set; }

        //xml
        GlobalConsts.PeriodicLoggingTimeType TimeTypeXml { get; set; }
        TimeSpan LoggingTimeXml { get; set; }
        string LoggingDayXml { get; set; }

        string XmlOutputFolder { get; set; }
        string BackupOutputFolder { get; set; }
        bool MakeDateFoldersBackup { get; set; }
        bool MakeDateFoldersXml { get; set; }
        GlobalConsts.PeriodicLoggingMode GetLoggingMode();
        /// <summary>
        /// The backup path takes an IP address, so each device can get its own path. The XML path
        /// takes no argument.
        /// </summary>
        string GetBackupFullPath(string ipAddress);
        string GetXmlFullPath();
    }
}
