/*
 * Keeps per-device and aggregate KPI CSV files (availability, quality, integrity) on an hourly
 * schedule, and maps software-upgrade statuses to description text. Each KPI entry point resolves
 * the runtime settings and stores the day, month and year paths in static fields that the private
 * helpers read. It then runs Build before Update for each period: Build rotates a finished file
 * into History and lays out a zero-filled skeleton, and Update overwrites one row by index. Month
 * and year rows are written only at 01:xx, by averaging the file archived moments earlier in the
 * same call.
 */
using System;
using System.IO;
using Caliburn.Micro;
using WmuxCommonCS;

using System.Collections.Generic;
using System.Linq;

using System.Text.RegularExpressions;

using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALCommon.Helpers
{
    public class SwuSnmpBasedDeviceBaseHelper
    {
        /// <summary>
        /// These are the paths for whichever target the last entry point set up. The private
        /// helpers read them instead of taking parameters, so they may run only after an entry
        /// point has assigned all three.
        /// </summary>
        private static string _currentDayDataFile;
        private static string _currentMonthDataFile;
        private static string _currentYearDataFile;

        /// <summary>
        /// Resolved from the IoC container at the start of each entry point. UpdateMonthFile and
        /// UpdateYearFile read the output folder from here rather than from a parameter.
        /// </summary>
        private static IRuntimeSettingsSnmpc _runTimeSettings;

        /// <summary>
        /// Used when a device can't be polled. It still creates the folders and rotates or rebuilds
        /// the files, but writes no row, so this hour keeps what it held, or zeros if the file was
        /// just built. No month or year averaging happens on this path.
        /// </summary>
        public static void UpdateKpiFilesForNotAvailableDevices(string ipAddress, DateTime currentDate)
        {
            try
            {
                _runTimeSettings = IoC.Get<IRuntimeSettingsSnmpc>();
                // Paths are joined with backslashes, giving <output>\<ip>\<ip>_day.csv.
                _currentDayDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + ipAddress + "\\" + ipAddress + "_day.csv";
                _currentMonthDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + ipAddress + "\\" + ipAddress + "_month.csv";
                _currentYearDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + ipAddress + "\\" + ipAddress + "_year.csv";
                BuildDirectories(ipAddress, _runTimeSettings);
                BuildFullDayFile(ipAddress, _runTimeSettings, currentDate);
                // Month files are also kept when only yearly output is on, because each year row
                // is averaged from an archived month file.
                if (_runTimeSettings.KpiSettings.IsMontly || _runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullMonthFile(ipAddress, _runTimeSettings, currentDate);
                }

                if (_runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullYearFile(ipAddress, _runTimeSettings, currentDate);
                }
            }
            catch (Exception exc)
            {
                // Only the stack trace and message are logged; the caller gets no signal that the
                // files weren't updated.
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Writes one combined row for all given devices into files under an "aggregate" folder,
        /// which the Build and Update helpers treat as one more device name.
        /// </summary>
        public static void UpdateAggregateKpiFiles(List<IKpiData> kpiData, DateTime currentDate)
        {
            try
            {
                _runTimeSettings = IoC.Get<IRuntimeSettingsSnmpc>();
                _currentDayDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_day.csv";
                _currentMonthDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_month.csv";
                _currentYearDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_year.csv";
                BuildDirectories("aggregate", _runTimeSettings);
                BuildFullDayFile("aggregate", _runTimeSettings, currentDate);
                // Must follow BuildFullDayFile, because the row update indexes into the 25-line
                // file that BuildFullDayFile guarantees.
                UpdateAggregateDayFile(kpiData, currentDate);
                if (_runTimeSettings.KpiSettings.IsMontly || _runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullMonthFile("aggregate", _runTimeSettings, currentDate);
                    // Aggregate month and year rows are averaged from the aggregate day and month
                    // archives, the same way as a device's.
                    UpdateMonthFile("aggregate", currentDate);
                }

                if (_runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullYearFile("aggregate", _runTimeSettings, currentDate);
                    UpdateYearFile("aggregate", currentDate);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Averages the entries' last-hour values with integer division; availabilities of 100, 90
        /// and 85 give 275/3 = 91. Integrity is 100 only if no entry reports 0. An empty list
        /// throws DivideByZeroException before the file is written, and the caller logs it.
        /// </summary>
        private static void UpdateAggregateDayFile(List<IKpiData> kpiData, DateTime currentDate)
        {
            int availability = 0;
            int quality = 0;
            bool integrity = true;

            foreach (IKpiData data in kpiData)
            {
                availability += data.LastHourAvailabilityPrecent;
                quality += data.LastHourQualityPrecent;
                if (data.LastHourIntegrity == 0)
                    integrity = false;
            }

            // Stamped one hour back so that the 00:xx run, which fills row 24, carries the
            // previous day's date.
            string date = currentDate.AddHours(-1).ToString("MM/dd/yyyy");
            // Hour 0 is written as row 24 (the previous day's last hour, dated that day), because row 0 is the
            // title and rows 1..24 hold hours 01..24. For example, 09:xx replaces row 9, stamped
            // "09:00:00.000".
            int hourcount = currentDate.Hour == 0 ? 24 : currentDate.Hour;
            string hour = hourcount < 10 ? "0" + hourcount : "" + hourcount;

            // The whole file is read and rewritten to replace a single row, so it must have at
            // least hourcount + 1 lines.
            string[] arrLine = File.ReadAllLines(_currentDayDataFile);

            arrLine[hourcount] = "\"" + date + " " + hour + ":00:00.000\",\"" +
                                 Convert.ToString(availability / kpiData.Count) + "\",\"" +
                                 Convert.ToString(quality / kpiData.Count) + "\",\"" +
                                 (integrity ? "100" : "0") + "\"";

            File.WriteAllLines(_currentDayDataFile, arrLine);
        }

        /// <summary>
        /// Per-device path: the files are named after device.IpAddress and the hour's row is
        /// computed from the polled SNMP results. The finally block calls device.OnFinishKpiProcess
        /// whether or not the update threw.
        /// </summary>
        public static void UpdateKpiFiles(Dictionary<string, SNMPVariable> Results, SwuSnmpBasedDeviceBase device, DateTime currentDate)
        {
            try
            {
                _runTimeSettings = IoC.Get<IRuntimeSettingsSnmpc>();
                _currentDayDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + device.IpAddress + "\\" + device.IpAddress + "_day.csv";
                _currentMonthDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + device.IpAddress + "\\" + device.IpAddress + "_month.csv";
                _currentYearDataFile = _runTimeSettings.KpiSettings.PathOutputFolder + "\\" + device.IpAddress + "\\" + device.IpAddress + "_year.csv";
                BuildDirectories(device.IpAddress, _runTimeSettings);
                BuildFullDayFile(device.IpAddress, _runTimeSettings, currentDate);
                UpdateDayFile(Results, device, _runTimeSettings, currentDate);
                if (_runTimeSettings.KpiSettings.IsMontly || _runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullMonthFile(device.IpAddress, _runTimeSettings, currentDate);
                    UpdateMonthFile(device.IpAddress, currentDate);
                }

                if (_runTimeSettings.KpiSettings.IsYearly)
                {
                    BuildFullYearFile(device.IpAddress, _runTimeSettings, currentDate);
                    UpdateYearFile(device.IpAddress, currentDate);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            finally
            {
                device.OnFinishKpiProcess();
            }
        }

        /// <summary>
        /// Creates &lt;output&gt;\&lt;name&gt; and its History subfolder, where the Build methods
        /// archive finished files.
        /// </summary>
        private static void BuildDirectories(string deviceName, IRuntimeSettingsSnmpc runTimeSettings)
        {
            // make relevant directories
            string deviceFolder = runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName;
            if (!Directory.Exists(deviceFolder))
            {
                Directory.CreateDirectory(deviceFolder);
            }

            string historyFolder = runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History";
            if (!Directory.Exists(historyFolder))
            {
                Directory.CreateDirectory(historyFolder);
            }
        }

        private static void UpdateDayFile(Dictionary<string, SNMPVariable> results, SwuSnmpBasedDeviceBase device, IRuntimeSettingsSnmpc runTimeSettings, DateTime currentDate)
        {
            // The two device families report different counters. JalnoVia devices report
            // unavailable seconds, and the others report active seconds.
            bool isTimeUnderRedundancy = device is ISwuDeviceJalnoVia;

            string intervalName = "";
            if (isTimeUnderRedundancy)
            {
                intervalName = MibAttributes.PerfMonIntervalUAS;
            }
            else
            {
                intervalName = MibAttributes.PerfMonEthIntervalActiveSeconds;
            }

            // Both lists are indexed 0 to 3 in the loop below, so each must hold at least four
            // entries. The errored-block counter is looked up with the list that starts at 101.
            List<string> tableIndexes = TypeQueryBase.CreateIndexesList(1, 4); // [1,4] - for all IDU/ODU desired interfaces
            List<string> tableIndexes2 = TypeQueryBase.CreateIndexesList(101, 4);

            int inactiveSecondsSum = 0;
            int erroredBlockSecondsSum = 0;
            bool isIntegritySuccess = true;

            for (int i = 0; i < 4; ++i)
            {
                string inactiveSeconds;
                string erroredBlockSeconds;
                string integrityState;
                // An interface counts only when all three values are present. If any one is
                // missing, none of its values are summed and its integrity is not checked.
                if (device.TryExtractStringVal(results, intervalName + tableIndexes[i], out inactiveSeconds) &&
                    device.TryExtractStringVal(results, MibAttributes.PerfMonAirIntervalBBERThresh1Exceed + tableIndexes2[i], out erroredBlockSeconds) &&
                    device.TryExtractStringVal(results, MibAttributes.PerfMonIntervalIntegrity + tableIndexes[i], out integrityState))
                {
                    if (integrityState.Equals("0")) // Meaning: Is NOT Valid
                        isIntegritySuccess = false;
                    // Convert.ToInt32 throws on non-numeric text. The exception reaches
                    // UpdateKpiFiles, which logs it, and the day row is left unwritten.
                    inactiveSecondsSum += Convert.ToInt32(inactiveSeconds);
                    erroredBlockSecondsSum += Convert.ToInt32(erroredBlockSeconds);
                }
            }

            // Counters are seconds within a 3600-second hour, summed over the four interfaces. For
            // JalnoVia, 360 unavailable seconds give 100 - 36000/3600 = 90. For other devices,
            // 3240 active seconds give 324000/3600 = 90. Integer division truncates, so 3599
            // active seconds give 99.
            int deviceAvailability;
            if (isTimeUnderRedundancy)
            {
                deviceAvailability = 100 - (inactiveSecondsSum * 100 / (60 * 60)); // Inactive/Total we have to calculate according to the specification of Gen4
            }
            else
            {
                deviceAvailability = inactiveSecondsSum * 100 / (60 * 60); // AVC Unavailability/Total
            }

            // Quality uses the same scale on errored-block seconds: 180 seconds give 100 - 5 = 95.
            int deviceQuality = 100 - (erroredBlockSecondsSum * 100 / (60 * 60));
            int deviceIntegrity = isIntegritySuccess ? 100 : 0;

            string date = currentDate.AddHours(-1).ToString("MM/dd/yyyy");
            int hourcount = currentDate.Hour == 0 ? 24 : currentDate.Hour;
            string hour = hourcount < 10 ? "0" + hourcount : "" + hourcount;

            string[] arrLine = File.ReadAllLines(_currentDayDataFile);

            arrLine[hourcount] = "\"" + date + " " + hour + ":00:00.000\",\"" +
                                 Convert.ToString(deviceAvailability) + "\",\"" +
                                 Convert.ToString(deviceQuality) + "\",\"" +
                                 Convert.ToString(deviceIntegrity) + "\"";

            File.WriteAllLines(_currentDayDataFile, arrLine);
            // The values are copied to device.KpiData only after the file write succeeds.
            device.KpiData.LastHourAvailabilityPrecent = deviceAvailability;
            device.KpiData.LastHourQualityPrecent = deviceQuality;
            device.KpiData.LastHourIntegrity = deviceIntegrity;
        }

        /// <summary>
        /// At 01:xx the previous day's file is moved into History as
        /// &lt;name&gt;_day_&lt;yesterday&gt;.csv. A run on the 15th of March saves it as
        /// _day_03-14-yyyy, and a fresh file is then started for the new day.
        /// </summary>
        private static void BuildFullDayFile(string deviceName, IRuntimeSettingsSnmpc runTimeSettings, DateTime currentDate)
        {
            if ((currentDate.Hour == 1) && (File.Exists(_currentDayDataFile)))
            {
                string yesterday = currentDate.AddDays(-1).ToString("MM-dd-yyyy");
                string targetFile = runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_day_" + yesterday + ".csv";
                // File.Copy without overwrite throws if the target exists, so an existing archive
                // with that name is removed first.
                if (File.Exists(targetFile))
                {
                    File.Delete(targetFile);
                }

                File.Copy(_currentDayDataFile, targetFile);
                File.Delete(_currentDayDataFile);
            }

            if (!File.Exists(_currentDayDataFile))
            {
                // A new file is a title row plus 24 rows for hours 01 to 24, all dated currentDate
                // with 0 values, so the row for hour h is line h.
                using (StreamWriter file = new StreamWriter(_currentDayDataFile, true))
                {
                    //Write 'Day' file title
                    file.WriteLine(GetTitle("day"));

                    for (int i = 1; i <= 24; ++i)
                    {
                        string date = currentDate.ToString("MM/dd/yyyy");
                        string hour = i < 10 ? "0" + i : "" + i;
                        file.WriteLine("\"" + date + " " + hour + ":00:00.000\",\"0\",\"0\",\"0\"");
                    }
                }
            }
        }

        /// <summary>
        /// Same rotation, but only at 01:xx on the 1st. On March 1st the finished month is archived
        /// as _month_02-28-yyyy (02-29 in a leap year), named after yesterday.
        /// </summary>
        private static void BuildFullMonthFile(string deviceName, IRuntimeSettingsSnmpc runTimeSettings, DateTime currentDate)
        {
            int dayOfMonth = currentDate.Day;
            int hour = currentDate.Hour;

            if ((dayOfMonth == 1) && (hour == 1) && (File.Exists(_currentMonthDataFile)))
            {
                string yesterday = currentDate.AddDays(-1).ToString("MM-dd-yyyy");
                string targetFile = runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_month_" + yesterday + ".csv";
                if (File.Exists(targetFile))
                {
                    File.Delete(targetFile);
                }

                File.Copy(_currentMonthDataFile, targetFile);
                File.Delete(_currentMonthDataFile);
            }

            if (!File.Exists(_currentMonthDataFile))
            {
                using (StreamWriter file = new StreamWriter(_currentMonthDataFile, true))
                {
                    //Write 'Month' file title
                    file.WriteLine(GetTitle("month"));

                    // One row per day of the month, stamped 01:00, so day d is line d; April gets
                    // 30 data rows.
                    int days = DateTime.DaysInMonth(currentDate.Year, currentDate.Month);
                    for (int i = 1; i <= days; ++i)
                    {
                        string date = new DateTime(currentDate.Year, currentDate.Month, i).ToString("MM/dd/yyyy");
                        file.WriteLine("\"" + date + " 01:00:00.000\",\"0\",\"0\",\"0\"");
                    }
                }
            }
        }

        /// <summary>
        /// Yearly rotation happens only at 01:xx on January 1st, and the archive is named after
        /// December 31st of the year just ended.
        /// </summary>
        private static void BuildFullYearFile(string deviceName, IRuntimeSettingsSnmpc runTimeSettings, DateTime currentDate)
        {
            int hour = currentDate.Hour;
            int dayOfMonth = currentDate.Day;
            int month = currentDate.Month;
            string yesterday = currentDate.AddDays(-1).ToString("MM-dd-yyyy");
            if ((hour == 1) && (dayOfMonth == 1) && (month == 1) && (File.Exists(_currentYearDataFile)))
            {
                string targetFile = runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_year_" + yesterday + ".csv";
                if (File.Exists(targetFile))
                {
                    File.Delete(targetFile);
                }

                File.Copy(_currentYearDataFile, targetFile);
                File.Delete(_currentYearDataFile);
            }

            if (!File.Exists(_currentYearDataFile))
            {
                using (StreamWriter file = new StreamWriter(_currentYearDataFile, true))
                {
                    //Write 'Year' file title
                    file.WriteLine(GetTitle("year"));

                    // Twelve rows, with month m on line m, each dated on that month's last day,
                    // such as 02/29 in a leap year.
                    for (int i = 1; i <= 12; ++i)
                    {
                        int itemDaysNumber = DateTime.DaysInMonth(currentDate.Year, i);
                        string date = new DateTime(currentDate.Year, i, itemDaysNumber).ToString("MM/dd/yyyy");
                        file.WriteLine("\"" + date + " 01:00:00.000\",\"0\",\"0\",\"0\"");
                    }
                }
            }
        }

        /// <summary>
        /// At 01:xx the archived day file for yesterday is averaged into yesterday's row of its
        /// month's file, dated yesterday. If there is no archive, for example on the first run,
        /// the row stays unchanged.
        /// </summary>
        private static void UpdateMonthFile(string deviceName, DateTime currentDate)
        {
            int hour = currentDate.Hour;

            if (hour == 1 && File.Exists(_currentMonthDataFile))
            {
                string yesterday = currentDate.AddDays(-1).ToString("MM-dd-yyyy");
                string prevDayFile = _runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_day_" + yesterday + ".csv";
                // On the 1st, yesterday's month was already moved to History by BuildFullMonthFile.
                string monthFile = currentDate.Day == 1 ? _runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_month_" + yesterday + ".csv" : _currentMonthDataFile;
                if (File.Exists(prevDayFile) && File.Exists(monthFile))
                {
                    using (StreamReader sr = new StreamReader(prevDayFile))
                    {
                        List<string> availability = new List<string>();
                        List<string> quality = new List<string>();
                        bool isAllHourIntegritySuccess = true;
                        // Skips the title line. Every remaining line is counted, including hours
                        // still holding their 0 placeholder.
                        sr.ReadLine();
                        while (!sr.EndOfStream)
                        {
                            var line = sr.ReadLine().Split(',');

                            // Each line is split on commas and the first run of digits is taken
                            // from each quoted field, so the field "87" gives 87.
                            availability.Add(Regex.Match(line[1], @"\d+").Value);
                            quality.Add(Regex.Match(line[2], @"\d+").Value);

                            if (Regex.Match(line[3], @"\d+").Value.Equals("0"))   // 0 means it is NOT Valid
                                isAllHourIntegritySuccess = false;
                        }

                        string day = currentDate.AddDays(-1).ToString("MM/dd/yyyy");
                        string[] arrLine = File.ReadAllLines(monthFile);
                        // Averages with integer division over all data rows read; 24 availability
                        // values summing to 2300 give 95. The target line is yesterday's day
                        // number, such as 14 for March 14th.
                        arrLine[currentDate.AddDays(-1).Day] = "\"" + day + " 01:00:00.000\",\"" +
                                                   Convert.ToString(availability.Sum<string>(x => Convert.ToInt32(x)) / availability.Count) + "\",\"" +
                                                   Convert.ToString(quality.Sum<string>(x => Convert.ToInt32(x)) / quality.Count) + "\",\"" +
                                                   (isAllHourIntegritySuccess ? "100" : "0") + "\"";

                        File.WriteAllLines(monthFile, arrLine);
                    }
                }
            }
        }

        /// <summary>
        /// At 01:xx on the 1st, the month archive that BuildFullMonthFile just wrote, with its last
        /// day already filled in by UpdateMonthFile, is averaged into the year row for that month.
        /// </summary>
        private static void UpdateYearFile(string deviceName, DateTime currentDate)
        {
            int hour = currentDate.Hour;
            int dayOfMonth = currentDate.Day;

            // Checks the live year file, which BuildFullYearFile has just ensured, even when the
            // row goes into the archived one.
            if (dayOfMonth == 1 && hour == 1 && File.Exists(_currentYearDataFile))
            {
                string yesterday = currentDate.AddDays(-1).ToString("MM-dd-yyyy");
                string prevMonthFile = _runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_month_" + yesterday + ".csv";
                // On January 1st, the finished month's year was already moved to History by BuildFullYearFile.
                string yearFile = currentDate.Month == 1 ? _runTimeSettings.KpiSettings.PathOutputFolder + @"\" + deviceName + @"\History\" + deviceName + "_year_" + yesterday + ".csv" : _currentYearDataFile;
                // Nothing is written unless both the month archive and the target year file exist,
                // as on a first run.
                if (File.Exists(prevMonthFile) && File.Exists(yearFile))
                {
                    using (StreamReader sr = new StreamReader(prevMonthFile))
                    {
                        List<string> availability = new List<string>();
                        List<string> quality = new List<string>();
                        bool isAllHourIntegritySuccess = true;
                        sr.ReadLine();
                        while (!sr.EndOfStream)
                        {
                            string[] line = sr.ReadLine().Split(',');

                            availability.Add(Regex.Match(line[1], @"\d+").Value);
                            quality.Add(Regex.Match(line[2], @"\d+").Value);

                            if (Regex.Match(line[3], @"\d+").Value.Equals("0"))   // 0 means it is NOT Valid
                                isAllHourIntegritySuccess = false;
                        }

                        string[] arrLine = File.ReadAllLines(yearFile);
                        // The row is the month just ended, dated on its last day (yesterday).
                        string day = currentDate.AddDays(-1).ToString("MM/dd/yyyy");
                        // The line index is the finished month's number, such as 2 when run on
                        // March 1st or 12 on January 1st. Every day row in the archive counts
                        // once, including any still at 0.
                        arrLine[currentDate.AddDays(-1).Month] = "\"" + day + " 01:00:00.000\",\"" +
                                                     Convert.ToString(availability.Sum(x => Convert.ToInt32(x)) / availability.Count) + "\",\"" +
                                                     Convert.ToString(quality.Sum(x => Convert.ToInt32(x)) / quality.Count) + "\",\"" +
                                                     (isAllHourIntegritySuccess ? "100" : "0") + "\"";

                        File.WriteAllLines(yearFile, arrLine);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the CSV header: a date-time column followed by Availability, Quality and
        /// Integrity columns whose names include GlobalConsts.COMPUTER_NAME and the period label.
        /// An unknown type is labelled as daily.
        /// </summary>
        private static string GetTitle(string type)
        {
            string kpiType;
            switch (type)
            {
                case "day":
                    kpiType = "KPIdaily";
                    break;
                case "month":
                    kpiType = "KPImonthly";
                    break;
                case "year":
                    kpiType = "KPIyearly";
                    break;
                default:
                    kpiType = "KPIdaily";
                    break;
            }

            return "\"(PDH-CSV-Date&Time)\",\"\\\\\\\\" + GlobalConsts.COMPUTER_NAME + "\\" + kpiType + "\\Availability\",\"\\\\\\\\" + GlobalConsts.COMPUTER_NAME + "\\" + kpiType + "\\Quality\",\"\\\\\\\\" + GlobalConsts.COMPUTER_NAME + "\\" + kpiType + "\\Integrity\"";
        }

        /// <summary>
        /// Maps an upgrade status to the text shown for the device. In-progress statuses clear the
        /// text, UpgradeSwuSuccess keeps currentDescription unchanged, and HscDeviceStatusError
        /// returns the status name itself.
        /// </summary>
        public static string GenerateDeviceDescription(SwuStatus state, string currentDescription)
        {
            switch (state)
            {
                case SwuStatus.Undefined:
                case SwuStatus.DeviceDiscovery:
                case SwuStatus.DeviceIsAlreadyInDB:
                case SwuStatus.DownloadPackageSuccess:
                case SwuStatus.ExtractIP1000Package:
                case SwuStatus.CheckPackageVersion:
                case SwuStatus.UploadPackageToFtp:
                case SwuStatus.DownloadingConfigFiles:
                case SwuStatus.ConnectToDevice:
                    return string.Empty;
                case SwuStatus.UpgradeSwuSuccess:
                    return currentDescription;
                case SwuStatus.BackupSwuToFtpSuccess:
                    return GlobalResource.genMsgBackUpSWU;
                case SwuStatus.BackupSwuToFtpFailed:
                    return GlobalResource.genMsgBackUpFailed;
                case SwuStatus.ProductCodeIncmaptible:
                    return GlobalResource.ERROR_3001_InvalidOEM;
                case SwuStatus.NoConnectionToDevice:
                    return GlobalResource.ERROR_3002_NoConnection;
                case SwuStatus.FailedToDownloadConfigFiles:
                    return GlobalResource.ERROR_3026_FailedDownloadConfigFiles;
                case SwuStatus.SnmpWriteCommunityIncorrect:
                    return GlobalResource.ERROR_3030_WriteCommunityIncorrect;
                case SwuStatus.NoConnectionToFtp_Server:
                    return GlobalResource.ERROR_3003_NoFTPConnection;
                case SwuStatus.UpgradeSwuFailed:
                    return GlobalResource.ERROR_3005_UploadSWUFailed;
                case SwuStatus.UnableToIdetifyProduct:
                    return GlobalStringsSnmpc.unableToIdentifyProduct;
                case SwuStatus.PackageIncompatible:
                    return GlobalStringsSnmpc.packageIncompatible;
                case SwuStatus.DeviceIsNotInDb:
                    return GlobalStringsSnmpc.deviceIsNotInDb;
                case SwuStatus.PackageDownloadFailed:
                    return GlobalStringsSnmpc.packageDownloadFailed;
                case SwuStatus.PackageDownloadFailedDueToTimeout:
                    return GlobalStringsSnmpc.packageDownloadFailedDueToTimeout;
                case SwuStatus.ReadingCurrentReleaseFailed:
                    return GlobalStringsSnmpc.readingCurrentReleaseFailed;
                case SwuStatus.InternalError:
                case SwuStatus.SwuFailedInternalErrorOccurred:
                    return GlobalStringsSnmpc.internalErrorOccurred;
                case SwuStatus.SwuFailedNotAuthorizedError:
                    return GlobalResource.ERROR_3031_AuthorizationError;
                case SwuStatus.SnmpV3ReadOnlyUsersNotSupportSwu:
                    return GlobalResource.ERROR_3032_SnmpV3ReadOnly;
                case SwuStatus.IndirectNotSupported:
                    return GlobalResource.IndirectNotSupported;
                case SwuStatus.IndirectNotSupportedUnregisteredHsu:
                    return GlobalResource.IndirectNotSupportedUnregisteredHSU;
                case SwuStatus.DirectOperationInvalidInIndirectMode:
                    return GlobalResource.DirectOperationIsNotApplicableInInDirectMode;
                case SwuStatus.IndirectBaseIpv6NotSupported:
                    return GlobalResource.IndirectBaseIpV6NotSupported;
                case SwuStatus.HscDeviceStatusError:
                    return state.ToString();
                case SwuStatus.ExternalWarning:
                    return "ExternalWarning";
                case SwuStatus.UpgradeCompatibilityError:
                    return GlobalResource.Gen4UpgradeCompatibilityWarning;
                case SwuStatus.PackageNotFound:
                    return GlobalStringsSnmpc.packageNotFound;
                case SwuStatus.UploadToFtpFailed:
                    return GlobalStringsSnmpc.uploadToFtpFailed;
                case SwuStatus.FtpFailedPortOrFirewall:
                    return GlobalResource.FtpFailedPortOrFirewall;
                case SwuStatus.SwuFailedToGenerateConfigDescription:
                    return GlobalResource.SwuFailedToGenerateConfigDescription;
                case SwuStatus.SwuFailedToCompressConfig:
                    return GlobalResource.SwuFailedToCompressConfig;
                case SwuStatus.SwuUpgardingDevice:
                    return GlobalResource.SwuUpgardingDevice;
                case SwuStatus.SwuFailedToProcessConfiguration:
                    return GlobalResource.SwuFailedToProcessConfiguration;
                // A status without a case is logged as an error and shown by its enum name.
                default:
                    ErrorLogger.addToLog(string.Format("ERROR - SwuDeviceStateToStringConverter::GenerateDeviceDescription: Incorrect State ({0})", state), string.Empty, LogLevel.ERROR);
                    return state.ToString();
            }
        }
    }
}
