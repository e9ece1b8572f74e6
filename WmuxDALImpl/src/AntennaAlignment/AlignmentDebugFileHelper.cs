/*
 * Static helpers that record antenna alignment runs for debugging and testing. WriteToDebugFile
 * and ReNewDebugFile keep a small trace file under C:\Temp and act only while DebugMode is set.
 * CollectDebugInfoData launches an external tool with the device IP address, a run id and a
 * measurement counter, and ResetAlignmentProcessId sets both of those last two values. If no reset
 * has run yet, the id argument is empty. FlashTableData exports the measured angles as a CSV
 * report. The Print* methods share one DebugBestCalculationData.csv: PrintBestCalculationData
 * overwrites it and the others append sections. GetAlignmentDataFromFile loads per-angle
 * measurements from a CSV file, and ClculateElectronicAngleAvg computes the capped electronic
 * correction angle.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using IDevice = WmuxDALIntefaces.IDevice;
// ReSharper disable InconsistentNaming

namespace WmuxDALImpl.AntennaAlignment
{
    /// <summary>
    /// Class that represents the debug file functionality.
    /// This class is designed integration and tests purpose
    /// </summary>
    internal class AlignmentDebugFileHelper
    {
        /// <summary>
        /// Fixed absolute path; if C:\Temp does not exist, the writes fail and are only logged by
        /// the catch blocks below.
        /// </summary>
        private const String DEBUG_FILE_NAME = @"C:\Temp\Alignment.dbg";
        /// <summary>
        /// Looked up next to the executing assembly by CollectDebugInfoData, not through the PATH.
        /// </summary>
        private const String DEBUG_EXECUTABLE_FILE_NAME = "AlignmentDebugInfo.exe";
        /// <summary>
        /// Read from the user's documents folder (SpecialFolder.Personal) by
        /// GetAlignmentDataFromFile.
        /// </summary>
        private const String INPUT_ALIGNMENT_DATA_FILE_NAME = @"AlignmentDebugData.csv";
        private const String DEFAULT_DELIMETER = ",";

        /// <summary>
        /// Passed as the third argument to the external tool. ResetAlignmentProcessId sets it to 0
        /// and each successful launch increments it, so successive launches in one run pass 0, 1, 2
        /// and so on.
        /// </summary>
        private static Int32 measurementCounter;

        /// <summary>
        /// Checked only by WriteToDebugFile and ReNewDebugFile; the other methods here ignore it.
        /// </summary>
        internal static Boolean DebugMode { get; set; }

        public static Boolean DebugDataFromFileMode { get; set; }

        /// <summary>
        /// Unique id that represents process id (test id)
        /// </summary>
        internal static String AlignmentProcessId { get; private set; }

        /// <summary>
        /// Writes the message to file in port.
        /// This function is designed for integration purpose
        /// </summary>
        /// <param name="aimingElement">Aiming element (with angle)</param>
        /// <param name="currentAngle"></param>
        /// <param name="isTheBest">if This this is best - use different notation</param>
        internal static void WriteToDebugFile(AimingElement aimingElement, Int32 currentAngle, Boolean isTheBest = false)
        {
            // Returns without touching the file when debug mode is off, so callers need no check
            // of their own.
            if (!DebugMode)
            {
                return;
            }
            String txType = isTheBest ? "StartBest" : "Start";
            Int32 testAngle = aimingElement.OwnAngle;
            Int32 currentCpeAngle = currentAngle;
            // One comma-separated line per call. For example, own angle 30, current angle 10 and
            // isTheBest true give "StartBest,30,10".
            String messageToAdd = $"{txType},{testAngle},{currentCpeAngle}{Environment.NewLine}";
            try
            {
                // Appends, and creates the file if it is missing; ReNewDebugFile empties it at the
                // start of a run.
                File.AppendAllText(DEBUG_FILE_NAME, messageToAdd);
            }
            catch (Exception e)
            {
                // I/O errors are logged and swallowed, so a failed trace write never reaches the
                // caller.
                ErrorLogger.AddToLog(e.Message, e.StackTrace);
            }
        }

        /// <summary>
        /// Leaves an empty trace file for a new run by deleting any existing file and creating a
        /// fresh one. Does nothing unless DebugMode is set.
        /// </summary>
        internal static void ReNewDebugFile()
        {
            if (!DebugMode)
            {
                return;
            }
            try
            {
                File.Delete(DEBUG_FILE_NAME);
                // File.Create returns an open FileStream; disposing it at once releases the
                // handle, so later AppendAllText calls can open the file.
                File.Create(DEBUG_FILE_NAME).Dispose();
            }
            catch(Exception e)
            {
                ErrorLogger.AddToLog(e.Message, e.StackTrace);
            }
        }

        /// <summary>
        /// Launches AlignmentDebugInfo.exe in the background with three space-separated arguments:
        /// the device IP address from IRuntimeSettings, AlignmentProcessId and measurementCounter.
        /// It does not wait for the process to exit and does not check DebugMode.
        /// </summary>
        internal static void CollectDebugInfoData()
        {
            // Resolves the tool beside this assembly's own file, so it has to be deployed in the
            // same folder.
            String fullPathToExecutable = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), DEBUG_EXECUTABLE_FILE_NAME);
            if (!File.Exists(fullPathToExecutable))
            {
                // A missing executable is logged rather than thrown, and the counter is not
                // advanced.
                ErrorLogger.addToLog("Antenna alignment: AlignmentDebugInfo.exe not found.", String.Empty);
                return;
            }
            try
            {
                // Started without the shell and with no window, so no console appears. A null
                // AlignmentProcessId is formatted as an empty string by string.Format.
                var start = new Process
                    {
                        StartInfo =
                            {
                                FileName = fullPathToExecutable,
                                Arguments = string.Format("{0} {1} {2}",
                                                          IoC.Get<IRuntimeSettings>().IpAddress,
                                                          AlignmentProcessId,
                                                          measurementCounter),
                                UseShellExecute = false,
                                WindowStyle = ProcessWindowStyle.Hidden,
                                CreateNoWindow = true
                            }
                    };
                start.Start();
                // Runs only after Start returns without throwing, so a failed launch leaves the
                // counter at the same value for the next call.
                measurementCounter++;
            }
            catch (Exception e)
            {
                // Failures from Start are logged and leave measurementCounter unchanged.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Starts a new run: the counter returns to 0 and the run id becomes the current local time
        /// formatted with GlobalResource.DateAndTimeFormat.
        /// </summary>
        internal static void ResetAlignmentProcessId()
        {
            measurementCounter = 0;
            String processDateNow = DateTime.Now.ToString(GlobalResource.DateAndTimeFormat);
            AlignmentProcessId = processDateNow;
            AlignmentProcessId = processDateNow;
        }

        /// <summary>
        /// Exports the current alignment results as a CSV report. The report has a block with
        /// sector id, band, frequency and channel bandwidth, then a blank line and a column header.
        /// After that comes one row per element of the data layer's AimingElementsCollection. There
        /// is no try/catch, so I/O and data-layer exceptions reach the caller.
        /// </summary>
        internal static void FlashTableData(AlignmentCollectionHelper collectionHelper, String delimeter = DEFAULT_DELIMETER)
        {
            // Resolved through Caliburn.Micro's IoC container on each call, so IDataAccess has to
            // be registered before an export.
            IAntennaAlignmentElement antAlignment = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            var aimingElementsCollection = antAlignment.AimingElementsCollection;
            ICpeDirect cpeDirect = antAlignment.CpeDevice;
            var convertor = new BandDescriptionConverter();
            var sb = new StringBuilder();
            // Frequency and bandwidth go through UnitsAddConvert with "sf" and "bw", so they carry
            // unit suffixes such as " [MHz]" or " [GHz]".
            sb
                .Append("Sector ID:")
                .Append(delimeter)
                .Append(cpeDirect.SectorId)
                .Append(Environment.NewLine)
                .Append("Band:")
                .Append(delimeter)
                .Append(convertor.Convert(new Object[] { cpeDirect.BandDescription, cpeDirect }, null, null, null))
                .Append(Environment.NewLine)
                .Append("Frequency:")
                .Append(delimeter)
                .Append(UnitsAddConvert(cpeDirect.ChannelManager.Frequency, "sf"))
                .Append(Environment.NewLine)
                .Append("Channel BW:")
                .Append(delimeter)
                .Append(UnitsAddConvert(cpeDirect.ChannelManager.ChannelBW, "bw"))
                .Append(Environment.NewLine)
                .Append(Environment.NewLine);

            sb.Append("Angle, Downlink [Mbps], Uplink [Mbps], RSS [dBm], Configuration, Is Best")
                .Append(Environment.NewLine);

            // Each row ends with a trailing delimeter before the newline. With the default comma,
            // angle 3, DL 120, UL 40, RSS -55, "2 spatial streams" and IsBest true give
            // "3,120,40,-55,2 spatial streams,True,".
            foreach (var aimingElement in aimingElementsCollection)
            {
                sb
                    .Append(aimingElement.FinalData.ManualAngle)
                    .Append(delimeter)
                    .Append(aimingElement.FinalData.DownlinkTput)
                    .Append(delimeter)
                    .Append(aimingElement.FinalData.UplinkTput)
                    .Append(delimeter)
                    .Append(aimingElement.FinalData.RssChain1)
                    .Append(delimeter)
                    .Append(aimingElement.FinalData.Configuration)
                    .Append(delimeter)
                    .Append(aimingElement.IsBest)
                    .Append(delimeter)
                    .Append(Environment.NewLine);
            }
            // Exports whose timestamps format to the same text overwrite each other, because
            // WriteAllText replaces an existing file.
            String dateNowString = DateTime.Now.ToString(GlobalResource.DateAndTimeFormat);
            // An AntennaAlignment subfolder of GlobalMethods.MyDocFolder, created on first use.
            String folderPath = Path.Combine(GlobalMethods.MyDocFolder, "AntennaAlignment");
            if (!Directory.Exists(folderPath))
            {
                Directory.CreateDirectory(folderPath);
            }
            File.WriteAllText(Path.Combine(folderPath,$@"AntennaAlignment_{dateNowString}.csv"), sb.ToString());
            sb.Clear();
        }

        /// <summary>
        /// Convert with units addition
        /// </summary>
        /// <param name="value">value to convert</param>
        /// <param name="parameter">units converter</param>
        /// <returns>converted value</returns>
        public static Object UnitsAddConvert(Object value, Object parameter)
        {
            // A null value or null parameter returns the value unchanged; otherwise the value's
            // ToString text is what the cases below work on.
            if (value == null || parameter == null) return value;

            String strValueReal = value.ToString();
            var prmStr = parameter.ToString();
            switch (prmStr)
            {
                case "f":
                    return strValueReal + " [Fps]";

                case "Mb":
                    return strValueReal + " [Mbps]";

                // Values above 1,000,000 are divided by 1000 and shown as MHz with at least four
                // integer digits, so 5800000 gives "5800.00 [MHz]". Smaller numbers are also
                // divided by 1000 but shown as GHz, so 5800 gives "5.800 [GHz]". Text that does
                // not parse as a Double just gets " [GHz]" appended.
                case "sf":
                    Double strValue;
                    if (Double.TryParse(strValueReal, out strValue))
                    {
                        if (strValue > 1000000)
                        {
                            return String.Format("{0:0000.00} [MHz]", strValue / 1000.0);
                        }
                        return String.Format("{0:0.000} [GHz]", strValue / 1000.0);
                    }
                    return strValueReal + " [GHz]";

                case "bw":
                    return strValueReal + " [MHz]";
                
                // The text "-1" is replaced by the GlobalResource evaluating message; any other
                // value gets the Mbps suffix.
                case "Evaluating":
                    if (strValueReal == "-1")
                    {
                        return GlobalResource.LinkQualityCtrlMsg_Evaluating;
                    }
                    return strValueReal + " [Mbps]";
                // Negative integers are clamped to 0. Non-integer text also yields "0", because
                // TryParse sets the out value to 0 on failure. So "-3" and "abc" both give "0",
                // while "7" gives "7".
                case "ZeroBase":
                    Int32 avgValueInt = 0;
                    if (Int32.TryParse(strValueReal, out avgValueInt) && avgValueInt < 0)
                    {
                        avgValueInt = 0;
                    }
                    return avgValueInt.ToString();

                default:
                    return strValueReal;
            }
        }

        /// <summary>
        /// Starts DebugBestCalculationData.csv in the documents folder with a "whole results"
        /// table, overwriting any earlier file. PrintWeightedCalculationData,
        /// PrintRatioCalculationData, PrintSortByRssCalculationData and PrintElectronicAnngleData
        /// append to the same file. If this method is not called first in a run, their sections
        /// follow whatever an older run left there.
        /// </summary>
        internal static void PrintBestCalculationData(IList<IAimingElement> dataList)
        {
            try
            {
                // Writes only when PrintBestCalculationViaReg returns true. Any exception in this
                // method is logged and swallowed.
                if (!AlignmentRegistryReader.PrintBestCalculationViaReg())
                {
                    return;
                }
                // SpecialFolder.Personal is the user's documents folder.
                String desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                String fileToCreate = Path.Combine(desktopFolder, "DebugBestCalculationData.csv");
                var sb = new StringBuilder("whole results")
                    .Append(Environment.NewLine);
                // Nine columns and a trailing comma. Every row below follows the same order: own
                // angle, DL, UL, SumTput, WeightedSum, DownLinkRatio, then the three chain RSS
                // values.
                sb.Append("Angle,DL,UL,Aggregated,Weighted,DL Ratio,Chain1,Chain2,Chain3,")
                    .Append(Environment.NewLine);


                dataList.ForEach(a =>
                                 {
                                     sb.Append(a.OwnAngle)
                                         .Append(",")
                                         .Append(a.FinalData.DownlinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.UplinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.SumTput)
                                         .Append(",")
                                         .Append(a.FinalData.WeightedSum)
                                         .Append(",")
                                         .Append(a.FinalData.DownLinkRatio)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain1)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain2)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain3)
                                         .Append(",")
                                         .Append(Environment.NewLine);
                                 });
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
                // WriteAllText replaces the file here, unlike the AppendAllText used by the other
                // Print methods.
                File.WriteAllText(fileToCreate, sb.ToString());
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Appends a "Sorted weighted data" section with the same columns as
        /// PrintBestCalculationData. Rows are written in the list's order, so any sorting is done
        /// by the caller.
        /// </summary>
        internal static void PrintWeightedCalculationData(List<AimingElement> dataList)
        {
            try
            {
                if (!AlignmentRegistryReader.PrintBestCalculationViaReg())
                {
                    return;
                }
                String desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                String fileToCreate = Path.Combine(desktopFolder, "DebugBestCalculationData.csv");
                var sb = new StringBuilder("Sorted weighted data")
                    .Append(Environment.NewLine);
                sb.Append("Angle,DL,UL,Aggregated,Weighted,DL Ratio,Chain1,Chain2,Chain3,")
                    .Append(Environment.NewLine);


                dataList.ForEach(a =>
                                 {
                                     sb.Append(a.OwnAngle)
                                         .Append(",")
                                         .Append(a.FinalData.DownlinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.UplinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.SumTput)
                                         .Append(",")
                                         .Append(a.FinalData.WeightedSum)
                                         .Append(",")
                                         .Append(a.FinalData.DownLinkRatio)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain1)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain2)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain3)
                                         .Append(",")
                                         .Append(Environment.NewLine);
                                 });
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
                File.AppendAllText(fileToCreate, sb.ToString());
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Appends a "Suitable ratio table" section in the same column layout, with rows in the
        /// order given.
        /// </summary>
        internal static void PrintRatioCalculationData(List<AimingElement> dataList)
        {
            try
            {
                if (!AlignmentRegistryReader.PrintBestCalculationViaReg())
                {
                    return;
                }
                String desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                String fileToCreate = Path.Combine(desktopFolder, "DebugBestCalculationData.csv");
                var sb = new StringBuilder("Suitable ratio table")
                    .Append(Environment.NewLine);
                sb.Append("Angle,DL,UL,Aggregated,Weighted,DL Ratio,Chain1,Chain2,Chain3,")
                    .Append(Environment.NewLine);


                dataList.ForEach(a =>
                                 {
                                     sb.Append(a.OwnAngle)
                                         .Append(",")
                                         .Append(a.FinalData.DownlinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.UplinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.SumTput)
                                         .Append(",")
                                         .Append(a.FinalData.WeightedSum)
                                         .Append(",")
                                         .Append(a.FinalData.DownLinkRatio)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain1)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain2)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain3)
                                         .Append(",")
                                         .Append(Environment.NewLine);
                                 });
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
                File.AppendAllText(fileToCreate, sb.ToString());
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Appends a "Sorted by RSS table" section in the same column layout, with rows in the
        /// order given.
        /// </summary>
        internal static void PrintSortByRssCalculationData(List<AimingElement> dataList)
        {
            try
            {
                if (!AlignmentRegistryReader.PrintBestCalculationViaReg())
                {
                    return;
                }
                String desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                String fileToCreate = Path.Combine(desktopFolder, "DebugBestCalculationData.csv");
                var sb = new StringBuilder("Sorted by RSS table")
                    .Append(Environment.NewLine);
                sb.Append("Angle,DL,UL,Aggregated,Weighted,DL Ratio,Chain1,Chain2,Chain3,")
                    .Append(Environment.NewLine);


                dataList.ForEach(a =>
                                 {
                                     sb.Append(a.OwnAngle)
                                         .Append(",")
                                         .Append(a.FinalData.DownlinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.UplinkTput)
                                         .Append(",")
                                         .Append(a.FinalData.SumTput)
                                         .Append(",")
                                         .Append(a.FinalData.WeightedSum)
                                         .Append(",")
                                         .Append(a.FinalData.DownLinkRatio)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain1)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain2)
                                         .Append(",")
                                         .Append(a.FinalData.RssChain3)
                                         .Append(",")
                                         .Append(Environment.NewLine);
                                 });
                sb.Append(Environment.NewLine).Append(Environment.NewLine);
                File.AppendAllText(fileToCreate, sb.ToString());
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Appends a text block showing how the final angle is derived for the best element. Worked
        /// example: ElectronicAnglesSum 30, cap 10, fix required, own angle 20. The correction is
        /// min(30/2, 10) = 10, so the total is 30.
        /// </summary>
        internal static void PrintElectronicAnngleData(AimingElement best)
        {
            try
            {
                if (!AlignmentRegistryReader.PrintBestCalculationViaReg())
                {
                    return;
                }
                String desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                String fileToCreate = Path.Combine(desktopFolder, "DebugBestCalculationData.csv");
                IAlignmentFinalData finalData = best.FinalData;
                var strBuilder = new StringBuilder();
                // The Ch0–Ch2 line appears only when there are exactly three electronic angles,
                // but the lines below are written for any count.
                if (finalData.ElectronicAngles.Count == 3)
                {
                    strBuilder.Append(String.Format("Electronic angles are: Ch0: ({0}), Ch1: ({1}), Ch2: ({2})",
                                                    finalData.ElectronicAngles[0], finalData.ElectronicAngles[1],
                                                    finalData.ElectronicAngles[2]));
                    strBuilder.Append(Environment.NewLine);
                }
                var electronicAngle = ClculateElectronicAngleAvg(best);
                // Read here only for the "Delta" line; ClculateElectronicAngleAvg reads the same
                // registry value again.
                Int32 FIX_ELECTRONIC_ANT = AlignmentRegistryReader.GetAlignmentElectronicAntFix(); 
                strBuilder.Append(String.Format("Sum of electronic angle (min + max) is {0}", finalData.ElectronicAnglesSum))
                    .Append(Environment.NewLine);
                strBuilder.Append(String.Format("Best physical angle is {0}", best.OwnAngle))
                    .Append(Environment.NewLine);
                strBuilder.Append(String.Format("Delta is {0}", FIX_ELECTRONIC_ANT))
                    .Append(Environment.NewLine);
                strBuilder.Append(String.Format("Min of (sumOfElectric/2 and Delta) is {0})", electronicAngle))
                    .Append(Environment.NewLine);
                strBuilder.Append(String.Format("Sum of angles (bestAngle + calculated electric angle) is: ({0}) + ({1}) = {2}", best.OwnAngle, electronicAngle, best.OwnAngle+electronicAngle));
                strBuilder.Append(Environment.NewLine).Append(Environment.NewLine);
                File.AppendAllText(fileToCreate, strBuilder.ToString());
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Loads one angle's measurements from AlignmentDebugData.csv in the documents folder. Each
        /// line is "angle,DL,UL,RSS1,RSS2,RSS3,E0,E1,E2" with integer fields, for example
        /// "30,120,40,-55,-60,-95,10,-20,129". Returns true with data set when some line's first
        /// field equals the angle; if several lines match, the last one wins. MCS indices stay 0.
        /// </summary>
        internal static Boolean GetAlignmentDataFromFile(Int32 angle, out IAlignmentFinalData data)
        {
            data = null;
            try
            {
                var filePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                                            INPUT_ALIGNMENT_DATA_FILE_NAME);
                if (!File.Exists(filePath))
                {
                    ErrorLogger.AddToLog(string.Empty, "No Input file found for GetAlignmentDataFromFile");
                    return false;
                }

                var fileData = File.ReadAllLines(filePath);
                // Counts lines only, not distinct angles, so any file with 8 or more lines passes
                // this check.
                if (fileData.Length < 8)
                {
                    ErrorLogger.AddToLog(string.Empty, "Not All angles are set for GetAlignmentDataFromFile");
                    return false;
                }
                var dataFromFile = new List<string[]>();
                // Splits on commas only; int.Parse below accepts surrounding spaces but not
                // decimals.
                fileData.ForEach(a => dataFromFile.Add(a.Split(new [] {','})));

                foreach (var dataString in dataFromFile)
                {
                    // Exact text comparison, so " 30" or "030" in the file do not match angle 30.
                    if (dataString[0].Equals(angle.ToString()))
                    {
                        var finalData = new AlignmentFinalData(angle)
                               {
                                   DownlinkTput = int.Parse(dataString[1]), 
                                   UplinkTput = int.Parse(dataString[2]),
                                   RssChain1 = int.Parse(dataString[3]),
                                   RssChain2 = int.Parse(dataString[4]),
                                   RssChain3 = int.Parse(dataString[5]),
                               };
                        var electricData = new List<int> {int.Parse(dataString[6]), int.Parse(dataString[7]), int.Parse(dataString[8])};
                        finalData.ElectronicAngles = electricData;
                        data = finalData;
                    }
                }

                return data != null;

            }
            catch (Exception e)
            {
                // A matching line with fewer than nine fields, or with a non-integer field,
                // throws; the exception is logged here and the method returns false.
                ErrorLogger.AddToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Returns the electronic correction to add to the best physical angle. It is 0 unless
        /// IsFixAngleRequired; otherwise it is half of ElectronicAnglesSum, limited to plus or
        /// minus GetAlignmentElectronicAntFix (default 10).
        /// </summary>
        internal static Int32 ClculateElectronicAngleAvg(AimingElement best)
        {
            if (!best.FinalData.IsFixAngleRequired)
            {
                return 0;
            }

            // Integer division truncates toward zero: a sum of 15 gives 7 and a sum of -15 gives
            // -7.
            var electronicAngleAvg = best.FinalData.ElectronicAnglesSum / 2;
            var fixAngle = AlignmentRegistryReader.GetAlignmentElectronicAntFix();
            // With cap 10, an average of -25 gives -10, -4 stays -4, and 25 gives 10.
            if (electronicAngleAvg < 0)
            {
                return (electronicAngleAvg < -fixAngle) ? -fixAngle : electronicAngleAvg;
            }
            if (electronicAngleAvg > 0)
            {
                return (electronicAngleAvg > fixAngle) ? fixAngle : electronicAngleAvg;
            }
            return 0;
        }
    }
}
