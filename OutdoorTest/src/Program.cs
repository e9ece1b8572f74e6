/*
 * Logs in to a receiver over telnet, reads its alignment and scan attributes, and writes them as
 * CSV files into a new folder for each run. Main connects first, then BuildPropeties reads the
 * settings, creates the folder and trial number, and overwrites the angle step, peak count and
 * sample count that the later parsers depend on, so it must run before PrintTables. PrintTables
 * writes the peaks and throughput tables first and stops if the device printed no results; only
 * then does it parse the RSS tables. The methods share static state: the telnet client, the output
 * path, the trial number that starts each data row, and m_words, which each parser refills with
 * its own command output.
 */
using System;
using System.Linq;

namespace OutdoorTest
{
    public class Program
    {
        /// <summary>
        /// The scan grid starts at -30 and ends at 30 on the HBS side and starts at -30 on the HSU
        /// side. The step, peak and sample defaults below are replaced by device values in
        /// BuildPropeties.
        /// </summary>
        private static int HBS_START_ANGLE = -30;
        private static int HBS_STOP_ANGLE = 30;
        private static int CPE_START_ANGLE = -30;
        private static int CPE_ANGLE_STEP = 3;
        private static int HBS_ANGLE_STEP = 3;
        /// <summary>
        /// Derived from the step, not read directly: (30 - (-30)) / 3 + 1 = 21 for a step of 3.
        /// Each RSS table is expected to have this many rows and columns.
        /// </summary>
        private static int NUM_OF_ANGLES = 21;
        private static int NUM_OF_CHAINS = 2;
        private static int NUM_OF_SAMPLES = 3;
        private static int NUM_OF_PEAKS = 5;
        /// <summary>
        /// Builds up the readable chain tables across ParseTable calls. Nothing resets it, so it
        /// assumes PrintRssTable runs once per process.
        /// </summary>
        private static string m_sNewLine = "";
        private static string Headlines = "";
        /// <summary>
        /// Set in BuildPathName as the local date and time. It is written as the first column of
        /// every data row, so rows from different CSV files of one run can be joined.
        /// </summary>
        private static string m_sTrialNumber = "";

        /// <summary>
        /// Used as regex split patterns. The characters are literal in a regex, so each one splits
        /// device output at a full-width ruler line. m_line3 splits at a shorter ruler.
        /// </summary>
        private static string m_line = "\r\n" + "===================================================================================================================================" + "\r\n  ";
        private static string m_line2 = "\r\n" + "===================================================================================================================================" + "\r\n  ";
        private static string m_line3 = "\r\n" +              "===========================" + "\r\n  ";

        /// <summary>
        /// Refilled by PrintRssTable, PrintRssTableForQlikviewRawData and
        /// PrintPeaksTableAndTputForQlikview. PrintRssTableForQlikview reads the copy left by
        /// PrintRssTable, so the call order in PrintTables matters.
        /// </summary>
        private static string[] m_words; //output tables
        private static string m_sTestId = ""; //number of the test
        private static string m_sTestPath; //folder that all the files are saved in
        /// <summary>
        /// Created in ReceiverConnect. Every later method sends its commands through it and assumes
        /// it is logged in.
        /// </summary>
        private static CTelnetClient RxTelnet = null;

        /// <summary>
        /// The column order here must match the order of the cells each throughput row ends up with
        /// after the separator rewrites, plus the trailing YES/NO.
        /// </summary>
        private static string TputTableHead = "Trial Number, Configuration, Peak Number, HBS Angle1, HBS Angle2, HBS Angle3, HSU Angle1, HSU Angle2, HSU Angle3, RSS1, RSS2, RSS3, LNA1, LNA2, LNA3, MCS-DL, GI-DL, PER-DL, Tput-DL, MCS-UL, GI-UL, PER-UL, Tput-UL, Agg Tput, Duraqtion[ms], Best";
        private static string PeaksTableHead = "Trial Number, Chain, HBS Angle, HSU Angle,RSS,";
        private static string RssRawDataTableHead = "Trial Number, Chain, HBS Angle, HSU Angle,RSS,LNA,";
        private static string RssTableHead = "Trial Number, Chain, HBS Angle, HSU Angle,RSS,";

        /// <summary>
        /// The order must match the order in which BuildPropeties appends values. The manual angle
        /// appears in the tenth column, right after the mechanical shift.
        /// </summary>
        private static string TablePropertiesHead = "Trial Number, TxPower, CBW, CurrFreq, MaxNumAnglePairs,BidirectionalScanningNumOfSamples, MinAnglesDiffBetweenRssPeaks, BsaBidirectionalScanningResolution, MaxMechanicalAngleShiftInLpe, AlignmentFinalManualAngleDeg, AlignmentLastReportTputUpSector, " +
                                                    "AlignmentLastReportTputDownSector, BsaAlignmentLastReportRssChain1, BsaAlignmentLastReportRssChain2, BsaAlignmentLastReportRssChain3, BsaAlignmentLastReportMcsIndexUp, BsaAlignmentLastReportMcsIndexDown, BsaAlignmentLastReportState, ScannedBeams, TotalTxPowerFull, TotalTxPowerHalf";

        /// <summary>
        /// args[0] optionally overrides the receiver address and args[1] sets the test id used in
        /// the folder name. Any exception from connecting or parsing ends the process with exit
        /// code 1.
        /// </summary>
        public static void Main(string[] args)
        {
            string ReceiverIP = "";
            if (args.Length == 0)
            {
                ReceiverIP = "10.0.0.121";
            }
            else
            {
                ReceiverIP = args[0];   
            }
            try
            {
                if (args.Count() > 1)
                {
                    m_sTestId = args[1];
                }

                // "0" is the sentinel ReceiverConnect returns after recording a failed connection.
                // A login reply that is literally "0" also stops the run here.
                string login = ReceiverConnect(ReceiverIP);
                if (login == "0")
                {
                    return;
                }

                // Must come before PrintTables: it creates m_sTestPath and m_sTrialNumber and sets
                // NUM_OF_ANGLES and NUM_OF_PEAKS, which the table parsers use for row counts and
                // array sizes.
                BuildPropeties();

                PrintTables();

            }
            catch (Exception)
            {
                Environment.Exit(1);
            }
        }

        /// <summary>
        /// Creates Documents/AlignmentDebugInfo/AntennaAlignment_&lt;testId&gt; if it is missing.
        /// It then creates a run folder inside it named
        /// day-month-year_hour.minute.second_&lt;angle&gt;_deg. The seconds give folder names a
        /// one-second resolution.
        /// </summary>
        public static void BuildPathName(string p_sAngle)
        {
            DateTime time = DateTime.Now;
            string dateOnly = String.Format("{0:d2}-{1:d2}-{2:d4}", time.Day, time.Month, time.Year);
            string timeOnly = time.ToString("HH:mm:ss");

            string sEquId = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "//AlignmentDebugInfo//AntennaAlignment_" + m_sTestId;
            
            if (!System.IO.Directory.Exists(sEquId))
                System.IO.Directory.CreateDirectory(sEquId);

            m_sTestPath = sEquId + "//" + String.Format("{0:d2}-{1:d2}-{2:d4}_{3:d2}.{4:d2}.{5:d2}", time.Day, time.Month, time.Year, time.Hour, time.Minute, time.Second) + "_" + p_sAngle + "_deg";
            System.IO.Directory.CreateDirectory(m_sTestPath);

            // Uses colons in the time, unlike the folder name, because it is only written as a
            // cell value.
            m_sTrialNumber = dateOnly + "_" + timeOnly;
        }

        public static string ReceiverConnect(string ReceiverIP)
        {
            // The security manager on the receiver is stopped before the telnet login, and both
            // steps use a 10000 timeout.
            CSecurityMgr.Stop(ReceiverIP, 10000);

            RxTelnet = new CTelnetClient(CTelnetClient.EMode.Normal, ReceiverIP, "service", "<password>");

            string login_res = RxTelnet.Login(10000);

            if (!RxTelnet.IsConnected())
            {
                // With no angle known yet, the folder gets an empty angle part. An empty
                // NoTelnetConnection.csv marks the failed run.
                BuildPathName("");
                System.IO.File.WriteAllText(m_sTestPath + "\\NoTelnetConnection.csv", "");
                return "0";
            }
            return login_res;
        }

        private static void StartBss()
        {
            RxTelnet.Cmd("BSA_StartBidirectionalScanning", -1);

            System.Text.RegularExpressions.Regex reg = new System.Text.RegularExpressions.Regex("The value in dec is:\\s+(\\-?\\d+)");
            string currentBssState;
            do
            {
                currentBssState = RxTelnet.Cmd("getattr 46336, 1627", -1);
                currentBssState = reg.Match(currentBssState).Groups[1].Captures[0].Value;
            } while (currentBssState == "7");
        }

        /// <summary>
        /// Each attribute is read with getattr, and the number after "The value in dec is:" is
        /// appended as one CSV cell. If the pattern does not match, the cell is left empty. The
        /// values that are parsed to int (peaks, samples, resolution) instead throw, and Main then
        /// exits.
        /// </summary>
        private static void BuildPropeties()
        {
            string szOut = "";

            string res_ANGLE = RxTelnet.Cmd("getattr 46336, 1620", -1);
            // This pattern allows a sign, so negative angles keep their minus sign in both the
            // folder name and the table.
            System.Text.RegularExpressions.Match match1 = System.Text.RegularExpressions.Regex.Match(res_ANGLE, @"The value in dec is: ([+-]?\d+)");
            string angle = match1.Groups[1].Value;

            BuildPathName(angle);

            szOut += TablePropertiesHead;
            szOut += String.Format(Environment.NewLine);
            szOut = szOut + m_sTrialNumber + ",";

            string res_TXPOWER = RxTelnet.Cmd("getattr 36864,645,0", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_TXPOWER, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string startPower = match1.Groups[1].Value;

            string res_CBW = RxTelnet.Cmd("getattr 36864, 803, 0", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_CBW, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_FREQ = RxTelnet.Cmd("getattr 36864,679,0", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_FREQ, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_MAX_NUM_ANGLE_PAIRS = RxTelnet.Cmd("getattr 46336, 1635", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_MAX_NUM_ANGLE_PAIRS, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";
            // Later used to size the peak-row array in PrintPeaksTableAndTputForQlikview (twice
            // this value).
            NUM_OF_PEAKS = int.Parse(match1.Groups[1].Value);

            string res_SAMPLES = RxTelnet.Cmd("getattr 46336, 1633", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_SAMPLES, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";
            NUM_OF_SAMPLES = int.Parse(match1.Groups[1].Value);


            string res_MIN_ANGLE = RxTelnet.Cmd("getattr 46336, 1636", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_MIN_ANGLE, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_RESOLUTION = RxTelnet.Cmd("getattr 46336, 1632", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_RESOLUTION, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";
            // Both axes take the same resolution. A resolution of 0 causes a DivideByZeroException
            // on the next line, which ends the run.
            HBS_ANGLE_STEP = int.Parse(match1.Groups[1].Value);
            CPE_ANGLE_STEP = int.Parse(match1.Groups[1].Value);
            NUM_OF_ANGLES = (HBS_STOP_ANGLE - HBS_START_ANGLE) / HBS_ANGLE_STEP + 1;


            string res_MAX_MECH_ANGLE_SHIFT = RxTelnet.Cmd("getattr 46336, 1637", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_MAX_MECH_ANGLE_SHIFT, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            szOut = szOut + angle + ",";

            string res_TPUT_SECTOR = RxTelnet.Cmd("getattr 46336, 1621", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_TPUT_SECTOR, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_TPUT_DOWN_SECTOR = RxTelnet.Cmd("getattr 46336, 1622", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_TPUT_DOWN_SECTOR, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_RSS_CHAIN1 = RxTelnet.Cmd("getattr 46336, 1623", -1);
            // This pattern requires a minus sign, so a reading of zero or a positive RSS value
            // leaves the cell empty.
            match1 = System.Text.RegularExpressions.Regex.Match(res_RSS_CHAIN1, @"The value in dec is: (-\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_RSS_CHAIN2 = RxTelnet.Cmd("getattr 46336, 1624", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_RSS_CHAIN2, @"The value in dec is: (-\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_RSS_CHAIN3 = RxTelnet.Cmd("getattr 46336, 1625", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_RSS_CHAIN3, @"The value in dec is: (-\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_MCS_UP = RxTelnet.Cmd("getattr 46336, 1652", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_MCS_UP, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_MCS_DOWN = RxTelnet.Cmd("getattr 46336, 1626", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_MCS_DOWN, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            string res_STATE = RxTelnet.Cmd("getattr 46336, 1627", -1);
            match1 = System.Text.RegularExpressions.Regex.Match(res_STATE, @"The value in dec is: (\d+)");
            szOut = szOut + match1.Groups[1].Value + ",";

            // ScannedBeams is the full grid size, for example 21 * 21 = 441 when the step is 3.
            szOut = szOut + (NUM_OF_ANGLES * NUM_OF_ANGLES).ToString() + ",";

            // Adds 10*log10(8) ≈ 9.03 dB or 10*log10(4) ≈ 6.02 dB to the read power; a power of 10
            // gives 19.03 and 16.02. The double is formatted with the current culture.
            double szTotalTxPowerFull = Double.Parse(startPower) + 10 * Math.Log10(1 * 8);
            double szTotalTxPowerHalf = Double.Parse(startPower) + 10 * Math.Log10(1 * 4);

            szOut += szTotalTxPowerFull + ",";
            szOut += szTotalTxPowerHalf + ",";


            System.IO.File.WriteAllText(m_sTestPath + "\\TableProperties.csv", szOut);
        }

        private static void PrintTables() // Main function for printing tables
        {
            // A false result means the peaks output had fewer than three sections. In that case no
            // RSS command is sent.
            if (!PrintPeaksTableAndTputForQlikview())
            {
                return;
            }

            // PrintRssTable must precede PrintRssTableForQlikview because it loads m_words with
            // the chain tables the latter reads. The raw-data method then overwrites m_words.
            PrintRssTable();
            PrintRssTableForQlikview();
            PrintRssTableForQlikviewRawData();

        }

        private static void PrintRssTable()
        {
            string res = RxTelnet.Cmd("BSA_PrintRssTable", -1);

            m_words = System.Text.RegularExpressions.Regex.Split(res, m_line);

            // Line index 4 of the preamble is taken as the column heading row of HSU angles.
            string[] fltemp = System.Text.RegularExpressions.Regex.Split(m_words[0], "\r\n");
            
            Headlines = "HSU/HBS" + fltemp[4];   // headline for the Chain tables

            // Sections 1 and 2 after the ruler lines are the two chain tables, labelled 0 and 1.
            ParseTable(m_words[1], "0");

            ParseTable(m_words[2], "1");

            // Turns the '|'-separated device rows into commas so the readable table opens as CSV.
            string szNewLine_toFile = m_sNewLine.Replace('|', ',');

            System.IO.File.WriteAllText(m_sTestPath + "\\RssMedianTableReadable.csv", szNewLine_toFile);
        }

        /// <summary>
        /// Appends a chain label, the shared heading and the first NUM_OF_ANGLES lines of the
        /// section. A section with fewer lines throws IndexOutOfRangeException.
        /// </summary>
        private static void ParseTable(string line, string chainNum)
        {
            string[] line_temp = System.Text.RegularExpressions.Regex.Split(line, "\r\n");
            line_temp[0].Remove(0, 1);
            m_sNewLine = m_sNewLine + "Chain #" + chainNum + ":";
            m_sNewLine += String.Format(Environment.NewLine);
            m_sNewLine = m_sNewLine + Headlines + String.Format(Environment.NewLine);
            for (int i = 0; i < NUM_OF_ANGLES; ++i)
            {
                m_sNewLine += line_temp[i];
                m_sNewLine += String.Format(Environment.NewLine);
            }
        }

        private static void PrintRssTableForQlikview() // create Rss_table for qlikview parsing
        {
            // Reads the chain sections that PrintRssTable left in m_words.
            string[] chain1 = System.Text.RegularExpressions.Regex.Split(m_words[1], "\r\n");
            chain1[0].Remove(0, 1);

            string[] chain2 = System.Text.RegularExpressions.Regex.Split(m_words[2], "\r\n");
            chain2[0].Remove(0, 1);

            string finalMat = "";
            int hbs_temp = HBS_START_ANGLE;
            int hsu_temp = CPE_START_ANGLE;

            finalMat += String.Format(RssTableHead);
            finalMat += String.Format(Environment.NewLine);

            string[] rss_temp;
            
            for (int i = 0; i < NUM_OF_CHAINS; i++)  // 0 for Chain0, 1 for Chain1
            {
                string[] ch_temp;

                if (i == 0)
                {
                    ch_temp = chain1;
                }
                else
                {
                    ch_temp = chain2;
                }

                // Each row j is one HBS angle and each cell k is one HSU angle. With a step of 3,
                // each chain yields 21 * 21 = 441 rows, starting at HBS -30, HSU -30.
                hbs_temp = HBS_START_ANGLE;

                for (int j = 0; j < NUM_OF_ANGLES; ++j)
                {
                    rss_temp = ch_temp[j].Split('|');
                    // Drops the text before the first '|'. The next line then drops the element
                    // after the last angle value, so each row keeps NUM_OF_ANGLES RSS cells.
                    rss_temp = rss_temp.Take(0).Concat(rss_temp.Skip(1)).ToArray();
                    rss_temp = rss_temp.Take(NUM_OF_ANGLES).Concat(rss_temp.Skip(NUM_OF_ANGLES + 1)).ToArray();

                    for (int k = 0; k < NUM_OF_ANGLES; ++k)
                    {
                        finalMat = finalMat + m_sTrialNumber + ",";
                        finalMat += String.Format("{0:0},", i);
                        finalMat += String.Format("{0:0},", hbs_temp);
                        finalMat += String.Format("{0:0},", hsu_temp);
                        // The "{0:0}" format has no effect on a string argument, so the cell text
                        // is copied as is.
                        finalMat += String.Format("{0:0},", rss_temp[k]);
                        hsu_temp += CPE_ANGLE_STEP;
                        finalMat += String.Format(Environment.NewLine);
                    }   // end for(k
                    hbs_temp += HBS_ANGLE_STEP;
                    // The HSU angle restarts for every HBS row. The HBS angle restarts for each
                    // chain at the top of the outer loop.
                    hsu_temp = CPE_START_ANGLE;
                }   // end for j
            }   // end for i


            System.IO.File.WriteAllText(m_sTestPath + "\\RssMedianTable.csv", finalMat);
        }

        private static void PrintRssTableForQlikviewRawData()
        {
            // The argument 1 asks for the per-sample tables. Only the text before "median table "
            // is used, and it is split into parts at the "Chain 1" marker.
            string res = RxTelnet.Cmd("BSA_PrintRssTable 1", -1);

            m_words = System.Text.RegularExpressions.Regex.Split(res, "median table ");
            string[] header = System.Text.RegularExpressions.Regex.Split(m_words[0], "Chain 1");

            // Takes the single character after each "LNA " marker. Index 0 is skipped, so
            // arrLna[n] lines up with sample section n below.
            string[] lna = System.Text.RegularExpressions.Regex.Split(m_words[0], "LNA "); // for parsing out the LNA valuess
            string[] arrLna = new string[25];
            for(int i = 1; i < lna.Length; i++) // exclude 1st element
            {
                arrLna[i] = lna[i].Substring(0, 1);
            }

            // Fixed capacity of 25: more than 24 LNA markers or sections throws
            // IndexOutOfRangeException. The jagged arrays are reused across chain parts, so they
            // hold the current part's sections.
            string[][] chain = new string[25][];

            string finalMat = "";
            int hbs_temp = HBS_START_ANGLE;
            int hsu_temp = CPE_START_ANGLE;

            finalMat += String.Format(RssRawDataTableHead);
            finalMat += String.Format(Environment.NewLine);

            string[][] rss_temp = new string[25][];

            // The chain column written below is i, the index of the part produced by splitting at
            // "Chain 1".
            for (int i = 0; i < header.Length; i++)  // 0 for Chain0,1 for Chain1,... 
            {
                string[] current_chain = System.Text.RegularExpressions.Regex.Split(header[i], m_line2);
                for (int w = 1; w < current_chain.Length; w++)
                {
                    chain[w] = System.Text.RegularExpressions.Regex.Split(current_chain[w], "\r\n");

                }
                hbs_temp = HBS_START_ANGLE;
                for (int k = 0; k < NUM_OF_ANGLES; k++) // iterates NUM_OF_ANGLE times
                {
                    // Row k of every sample section n is trimmed to its NUM_OF_ANGLES RSS cells
                    // before any output. This lets each grid point emit one row per section.
                    for (int l = 1; l < current_chain.Length; l++)
                    {
                        // rss_temp[l] is chain 1 / chain2 on current angle
                        rss_temp[l] = chain[l][k].Split('|');
                        // Same trimming as in the median table: drop the leading cell, then keep
                        // NUM_OF_ANGLES values by removing the element after them.
                        rss_temp[l] = rss_temp[l].Take(0).Concat(rss_temp[l].Skip(1)).ToArray();
                        rss_temp[l] = rss_temp[l].Take(NUM_OF_ANGLES).Concat(rss_temp[l].Skip(NUM_OF_ANGLES + 1)).ToArray();
                    }
                    for (int m = 0; m < NUM_OF_ANGLES; m++)
                    {
                        // For one HBS/HSU pair, emits one row per sample section, each with that
                        // section's RSS cell and LNA character.
                        for (int n = 1; n < current_chain.Length; n++)
                        {
                            finalMat = finalMat + m_sTrialNumber + ",";
                            finalMat += String.Format("{0:0},", i);
                            finalMat += String.Format("{0:0},", hbs_temp);
                            finalMat += String.Format("{0:0},", hsu_temp);
                            finalMat += String.Format("{0:0},", rss_temp[n][m]);
                            finalMat += String.Format("{0:0},",arrLna[n]);
                            finalMat += String.Format(Environment.NewLine);
                        }    
                        hsu_temp += CPE_ANGLE_STEP;
                    }   // end for m
                    hbs_temp += HBS_ANGLE_STEP;
                    hsu_temp = CPE_START_ANGLE;
                }   // end for k
            }   // end for i
             
            System.IO.File.WriteAllText(m_sTestPath + "\\RssTable.csv", finalMat);
        }

        private static bool PrintPeaksTableAndTputForQlikview() 
        {
            string res = RxTelnet.Cmd("BSA_PrintPeaksTable", -1);

            // Splits at the short ruler. Part 1 holds the header line and part 2 holds the peak
            // rows.
            m_words = System.Text.RegularExpressions.Regex.Split(res, m_line3);
            

            if (m_words.Length < 3)
            {
                System.IO.File.WriteAllText(m_sTestPath + "\\NoResults.csv", "");
                return false;
            }
            string[][] fltemp = new string[NUM_OF_PEAKS * 2][];
            string[] sz_headLines = System.Text.RegularExpressions.Regex.Split(m_words[1], "\r\n");
            sz_headLines[0].Remove(0, 1);
            sz_headLines[0] = sz_headLines[0].Replace(" ", String.Empty);
            string[] sz_headers = sz_headLines[0].Split('|');
            string finalMat = "";

            finalMat += String.Format(PeaksTableHead);
            finalMat += String.Format(Environment.NewLine);
            finalMat = finalMat + m_sTrialNumber + ",";
            finalMat += String.Format("{0:0},", "0"); //gives hardcoded output for no of chain
            // Writes header cells until the first empty one, which comes from the trailing '|'. A
            // header without an empty cell runs past the array and throws.
            for (int i = 0; sz_headers[i] != ""; ++i)
            {
                finalMat += String.Format("{0:0},", sz_headers[i]);
            }
            finalMat += String.Format(Environment.NewLine);
            string[] pt_str = System.Text.RegularExpressions.Regex.Split(m_words[2], "Total LPE Time");
            pt_str = System.Text.RegularExpressions.Regex.Split(m_words[2], "\r\n");
            // Rows are read until the first empty line. Each row has its spaces removed and
            // contributes its first three cells with the chain column set to "1". More than
            // NUM_OF_PEAKS * 2 rows overflows fltemp.
            for (int i = 0; pt_str[i] != ""; ++i)  // number of the rows of peaks table
            {
                pt_str[i] = pt_str[i].Replace(" ", String.Empty);
                fltemp[i] = pt_str[i].Split('|');                
                finalMat = finalMat + m_sTrialNumber + ",";
                finalMat += String.Format("{0:0},", "1");
                for (int j = 0; j < 3; ++j)
                {
                    finalMat += String.Format("{0:0},", fltemp[i][j]);
                }
                finalMat += String.Format(Environment.NewLine);               
            }
            System.IO.File.WriteAllText(m_sTestPath + "\\PeaksTable.csv", finalMat);
            
            
             

            /////////////////////
            // Print Tput Table//
            /////////////////////
            string[] size = System.Text.RegularExpressions.Regex.Split(m_words[2], "\r\n");
            size[0].Remove(0, 1);
            // Lines after the "Peaks Results" marker; line index 4 is the first row written to the
            // throughput table.
            size = System.Text.RegularExpressions.Regex.Split(res, "Peaks Results");  // size is headerline
            size = System.Text.RegularExpressions.Regex.Split(size[1], "\r\n"); 

            string[] glt_str_best = System.Text.RegularExpressions.Regex.Split(res, "Best Peak:");
            glt_str_best = System.Text.RegularExpressions.Regex.Split(glt_str_best[1], "\r\n");
            string[] best = glt_str_best[1].Split('|');
            finalMat = "";

            finalMat += String.Format(TputTableHead);
            finalMat += String.Format(Environment.NewLine);
            string[] glt_temp = size[4].Split('|');
            // Only row 4 gets these suffixes. When '/' is later replaced by ',', each of cells 2
            // to 5 gains an extra "X" cell.
            glt_temp[2] += "/X";
            glt_temp[3] += "/X";
            glt_temp[4] += "/X";
            glt_temp[5] += "/X";

            int num = 0;
            if (glt_str_best[0] != "")
            {
                num = System.Convert.ToInt32(glt_str_best[0]);
            }

            size[4] = String.Join("|", glt_temp);

            for (int i = 4; size[i] != ""; i++)
            {
                glt_temp = size[i].Split('|');
                string yesno; 
                // Without a best-peak number, a row is marked YES only if cells 1 to 3 match the
                // best row ignoring whitespace and case. A 2x2 configuration that matches the best
                // row's " 2x2" is also marked YES. Substring(0, 4) throws if cell 1 is shorter
                // than four characters.
                if (glt_str_best[0] == "") // Due to BW change no best peak will be printed
                {
                    int cnt = 0;
                    for (int k = 1; k < 4; k++)
                    {
                        String glt_test = System.Text.RegularExpressions.Regex.Replace(glt_temp[k], @"\s", "");
                        String glt_test_2 = System.Text.RegularExpressions.Regex.Replace(best[k], @"\s", "");

                        if (String.Equals(glt_test, glt_test_2, StringComparison.OrdinalIgnoreCase))
                        {
                            cnt += 1;
                        }
                    }
                    yesno = cnt == 3 ? "YES" : "NO";
                    if ((glt_temp[1].Substring(0, 4) == " 2x2") && (best[1] == " 2x2"))
                    {
                        yesno = "YES";
                    }
                }
                else
                {
                    // Otherwise the row's first cell is parsed as an int and compared with the
                    // best peak number.
                    yesno = System.Convert.ToInt32(glt_temp[0]) == num ? "YES" : "NO";
                }

                size[i] = String.Join("|", glt_temp);
                // Adds a separator after the configuration so it becomes its own column. The '/'
                // pairs then become two columns, and doubled separators collapse before all '|'
                // become commas. For example, "a/b|" becomes "a,b,".
                size[i] = size[i].Replace("2x2 ", "2x2 |");
                size[i] = size[i].Replace("3x3 ", "3x3 |");
                size[i] = size[i].Replace("/", ",");
                size[i] = size[i].Replace("||", "|");
                size[i] = size[i].Replace("|", ",");
                finalMat = finalMat + m_sTrialNumber + ",";
                // The YES/NO value is appended directly after the converted cells and fills the
                // Best column.
                finalMat = finalMat + String.Format("{0:0}", size[i] + yesno + String.Format(Environment.NewLine));

            }

            System.IO.File.WriteAllText(m_sTestPath + "\\ThroughputTable.csv", finalMat);            
            return true;
        }
    }
}
