using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;

namespace WmuxCommonCS
{
    /// <summary>
    /// Program-wide helpers: logging, number and bit checks, the manager's registry settings
    /// (HKCU\SOFTWARE\&lt;company&gt;\&lt;manager without spaces&gt;), command-line and address
    /// parsing, display texts of device enums, rounding, SNMP date octets and rate tables.
    /// </summary>
    public static class GlobalMethods
    {
        #region Nested types
        /// <summary>Rounding rules of GetRounded (values in tenths, or hundredths for Percentage).</summary>
        public enum eRoundTypes
        {
            eRoundByHalf,        // nearest 5 (half a percent in tenths)
            eRoundUpToFloor,     // up to a multiple of 5: a minimum stays inside the device range
            eRoundDownToCeiling, // down to a multiple of 5: a maximum stays inside the device range
            Near,                // nearest 10 (whole percent in tenths)
            Percentage,          // nearest 100 (whole percent in hundredths, 0..10000)
            FlexibleTDD,         // nearest 5
            Slots,               // down to a multiple of 10
            Strict               // up to a multiple of 10
        }

        /// <summary>GbE layout of the management and SFP ports; the two naming sets share values.</summary>
        public enum CombinedGbeState
        {
            None = 0,
            PortsGbe = 1,
            PortsGbeManagementSFP = 2,
            PortsGbeSfp = 3,
            SFP_Uplink = PortsGbeManagementSFP,
            Double_GbE_SFP_Downlink = PortsGbeSfp
        }

        /// <summary>Trunk bits of a desired-trunks mask.</summary>
        public enum eTrunks
        {
            eTrunks_1 = 1
        }
        #endregion

        #region Logging, numbers, bits
        /// <summary>
        /// Writes a trace line to the error log. Plain calls log at info level (written when the
        /// registry enables it); regular or log = true log at user level, which AlwaysWriteToFile
        /// also admits.
        /// </summary>
        public static void Log(string message, bool regular = false, bool log = false)
        {
            Trace.WriteLine(message, "Log");
            ErrorLogger.addToLog(message ?? string.Empty, string.Empty, (regular || log) ? LogLevel.LL_USER : LogLevel.LL_INFO);
        }

        /// <summary>True for numeric values and for text that parses as a number.</summary>
        public static bool IsNumeric(object value)
        {
            if (value == null || value is DBNull) return false;
            if (value is bool || value is char) return false;
            if (value is IConvertible && !(value is string)) return true;
            double d;
            string s = value.ToString().Trim();
            return s.Length > 0 && (double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out d) ||
                                    double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out d));
        }

        /// <summary>True when value has any bit of mask set.</summary>
        public static bool BitCompare(int value, int mask)
        {
            return (value & mask) != 0;
        }

        /// <summary>Number of trunks in a trunk mask (the low 16 bits; the T1 flag above them and negative "no service" codes count none).</summary>
        public static int bitmaskToTrueCount(int mask)
        {
            if (mask <= 0) return 0;
            int count = 0;
            for (int bits = mask & 0xFFFF; bits != 0; bits &= bits - 1) count++;
            return count;
        }

        /// <summary>Mask with the low n bits set: 3 trunks give 7.</summary>
        public static int TrunksNbr2BitMaskConvertion(int trunks)
        {
            if (trunks <= 0) return 0;
            return trunks >= 31 ? int.MaxValue : (1 << trunks) - 1;
        }

        public static BitArray convertIntToBitArray(int value)
        {
            return new BitArray(new[] { value });
        }

        public static int convertBitArrayToInt(BitArray bits)
        {
            int value = 0;
            for (int i = 0; bits != null && i < bits.Length && i < 32; i++)
                if (bits[i]) value |= 1 << i;
            return value;
        }

        public static int Min(int a, int b)
        {
            return Math.Min(a, b);
        }

        public static bool CheckRange(int value, int min, int max)
        {
            return value >= min && value <= max;
        }

        /// <summary>Checks that text is a whole number in [min, max]; sets err otherwise.</summary>
        public static bool IsInRange(string value, ref string err, int min, int max)
        {
            int n;
            if (int.TryParse((value ?? string.Empty).Trim(), out n) && n >= min && n <= max) return true;
            err = string.Format("Enter a value between {0} and {1}.", min, max);
            return false;
        }

        /// <summary>Checks a channel frequency: a number in [low, high] on the increment grid from low.</summary>
        public static bool CheckChannelRange(string value, ref string err, int low, int high, int increment)
        {
            double f;
            if (double.TryParse((value ?? string.Empty).Trim(), NumberStyles.Float, CultureInfo.CurrentCulture, out f) &&
                f >= low && f <= high && f == Math.Floor(f) && (increment <= 0 || ((long)f - low) % increment == 0))
            {
                return true;
            }
            err = increment > 0
                ? string.Format("Enter a value between {0} and {1} in steps of {2}.", low, high, increment)
                : string.Format("Enter a value between {0} and {1}.", low, high);
            return false;
        }

        /// <summary>Rounds a ratio by the rule of roundType (see eRoundTypes).</summary>
        public static int GetRounded(int value, eRoundTypes roundType)
        {
            switch (roundType)
            {
                case eRoundTypes.eRoundUpToFloor: return RoundTo(value, 5, 1);
                case eRoundTypes.eRoundDownToCeiling: return RoundTo(value, 5, -1);
                case eRoundTypes.Near: return RoundTo(value, 10, 0);
                case eRoundTypes.Percentage: return RoundTo(value, 100, 0);
                case eRoundTypes.Slots: return RoundTo(value, 10, -1);
                case eRoundTypes.Strict: return RoundTo(value, 10, 1);
                default: return RoundTo(value, 5, 0);
            }
        }

        private static int RoundTo(int value, int step, int direction)
        {
            double q = (double)value / step;
            double r = direction > 0 ? Math.Ceiling(q) : direction < 0 ? Math.Floor(q) : Math.Round(q, MidpointRounding.AwayFromZero);
            return (int)r * step;
        }

        /// <summary>Windows error code of an exception (e.g. -2147024784 for a full disk).</summary>
        public static int HResult(Exception ex)
        {
            return ex == null ? 0 : ex.HResult;
        }
        #endregion

        #region Text checks
        public static bool IsStringValueEmpty(object value)
        {
            return value == null || string.IsNullOrWhiteSpace(value.ToString());
        }

        public static bool IsThisUnicode(string text)
        {
            return !string.IsNullOrEmpty(text) && text.Any(c => c > 127);
        }

        /// <summary>True when a name holds anything but letters, digits, '.', '-' and '_'.</summary>
        public static bool ContainsProhibitedCharacters(string text)
        {
            return !string.IsNullOrEmpty(text) && !Regex.IsMatch(text, @"^[A-Za-z0-9._\-]+$");
        }

        /// <summary>Replaces characters that a file name cannot hold with the replacement.</summary>
        public static string SanitizeFilename(string name, string replacement)
        {
            if (string.IsNullOrEmpty(name)) return name ?? string.Empty;
            var invalid = Path.GetInvalidFileNameChars().Concat(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }).ToArray();
            var sb = new System.Text.StringBuilder();
            foreach (char c in name) sb.Append(invalid.Contains(c) ? replacement : c.ToString());
            return sb.ToString();
        }

        public static string ValidateStringForFileName(string name)
        {
            return SanitizeFilename(name, "_");
        }

        /// <summary>
        /// Checks a community: not empty, printable ASCII without spaces. A failure sets
        /// errMessage (the read-write wording when isReadWrite).
        /// </summary>
        public static bool isCommunityTextValid(string community, ref string errMessage, string macAddress, bool isReadWrite = true)
        {
            if (string.IsNullOrEmpty(community))
            {
                errMessage = GlobalConsts.WmuxCommunityStringEmpty;
                return false;
            }
            if (community.Any(c => c <= ' ' || c > '~'))
            {
                errMessage = isReadWrite ? GlobalConsts.WmuxInValidReadWriteCommunity : GlobalConsts.WmuxBadChar;
                return false;
            }
            return true;
        }

        /// <summary>A new community may not end with "-bru&lt;number&gt;": that postfix addresses a remote unit.</summary>
        public static bool isCommunityPostfixValid(string community, ref string errMessage)
        {
            if (community != null && Regex.IsMatch(community, @"-bru\d+$", RegexOptions.IgnoreCase))
            {
                errMessage = GlobalConsts.WmuxBadChar;
                return false;
            }
            return true;
        }

        /// <summary>The value encrypted as the stored communities are (CAESCrypto hex).</summary>
        public static string GetEncryptedString(string value)
        {
            return string.IsNullOrEmpty(value) ? string.Empty : CAESCrypto.EncryptString(value);
        }
        #endregion

        #region Registry and settings
        private static string s_company;
        private static string s_manager;

        private static string Company
        {
            get { return string.IsNullOrEmpty(s_company) ? GlobalConsts.WmuxCompany : s_company; }
        }

        private static string Manager
        {
            get { return (string.IsNullOrEmpty(s_manager) ? GlobalConsts.SeltaVelName : s_manager ?? string.Empty).Replace(" ", ""); }
        }

        /// <summary>"SOFTWARE\&lt;company&gt;\&lt;manager&gt;" + subPath, relative to HKCU or HKLM; empty when no names are set.</summary>
        public static string GetRegistryPath(string subPath)
        {
            if (string.IsNullOrEmpty(Company) || string.IsNullOrEmpty(Manager)) return string.Empty;
            string path = "SOFTWARE\\" + Company + "\\" + Manager;
            string sub = (subPath ?? string.Empty).Trim('\\');
            return sub.Length == 0 ? path : path + "\\" + sub;
        }

        /// <summary>Reads a value of the manager's key (or its subKey) into value; false when absent.</summary>
        public static bool GetRegistryValues(string name, ref string value, string subKey = "")
        {
            try
            {
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(GetRegistryPath(subKey), false))
                {
                    object o = key == null ? null : key.GetValue(name);
                    if (o == null) return false;
                    value = o.ToString();
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>Writes a string value under the manager's key (or its subKey), creating keys as needed.</summary>
        public static bool SetRegistryValues(string name, string value, string subKey = "")
        {
            try
            {
                string path = GetRegistryPath(subKey);
                if (path.Length == 0) return false;
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(path))
                {
                    key.SetValue(name, value ?? string.Empty, RegistryValueKind.String);
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>A value of the manager's key under HKLM (set by the installer); empty when absent.</summary>
        public static string GetLocalRegistryValue(string name)
        {
            try
            {
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(GetRegistryPath(""), false))
                {
                    object o = key == null ? null : key.GetValue(name);
                    return o == null ? string.Empty : o.ToString();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }

        private static int ReadAdvancedInt(string name, int defaultValue)
        {
            string s = string.Empty;
            int v;
            return GetRegistryValues(name, ref s, "Advanced") && int.TryParse(s, out v) ? v : defaultValue;
        }

        private static bool IsTrue(string s)
        {
            s = (s ?? string.Empty).Trim().ToLowerInvariant();
            return s == "1" || s == "true" || s == "yes" || s == "enabled" || s == "on";
        }

        /// <summary>Creates HKCU\SOFTWARE\company\manager and makes it the key that the registry helpers use.</summary>
        public static void CreateUserCompanyRegistry(string company, string manager)
        {
            s_company = company;
            s_manager = manager;
            try
            {
                Registry.CurrentUser.CreateSubKey(GetRegistryPath(""))?.Close();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the brand names from the manager program's name without "Manager" (e.g.
        /// "RENRELOR", "AirMux", "Link"); false for a name no brand has (stand-alone start).
        /// </summary>
        public static bool SetManagerNames(string name)
        {
            string n = (name ?? string.Empty).Trim().ToUpperInvariant();
            string manager, company, oem, product, mib;
            if (n == "RENRELOR")
            {
                manager = "RENRELOR Manager"; company = "RENRELOR"; oem = "RENRELOR"; product = "RENRELOR"; mib = "RENRELOR-MIB-WINLINK1000";
            }
            else if (n == "AIRMUX" || n == "RAD")
            {
                manager = "AirMux Manager"; company = "Northwind Networks"; oem = "RAD"; product = "AirMux"; mib = "RENRELOR-MIB-WINLINK1000";
            }
            else if (n == "LINK" || n == "TALSANIA")
            {
                manager = "Link Manager"; company = "TALSANIA"; oem = "TALSANIA"; product = "Link"; mib = "WI-LINKS-MIB-TALSANIA";
            }
            else
            {
                return false;
            }
            GlobalConsts.SeltaVelName = manager;
            GlobalConsts.SeltaVel = manager;
            GlobalConsts.WmuxCompany = company;
            GlobalConsts.WmuxOEMName = oem;
            GlobalConsts.WmuxProductName = product;
            GlobalConsts.MIBObjectName = mib;
            s_company = null;
            s_manager = null;
            return true;
        }

        /// <summary>The EMS brand name that the installer wrote (value ProductName of SOFTWARE\NMS, HKCU then HKLM).</summary>
        public static string GetProductNameFromRegistry()
        {
            foreach (RegistryKey root in new[] { Registry.CurrentUser, Registry.LocalMachine })
            {
                try
                {
                    using (RegistryKey key = root.OpenSubKey("SOFTWARE\\NMS", false))
                    {
                        object o = key == null ? null : key.GetValue("ProductName");
                        if (o != null && o.ToString().Length > 0) return o.ToString();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
            return string.Empty;
        }

        public static string GetAppSettingsKey(string key)
        {
            try
            {
                return ConfigurationManager.AppSettings[key] ?? string.Empty;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }

        public static string getMessageBoxRegKeyPath()
        {
            return GetRegistryPath("MessageBox");
        }

        public static string GetCultureFormRegistry()
        {
            string culture = string.Empty;
            GetRegistryValues("Language", ref culture);
            return culture;
        }

        /// <summary>Loads GlobalConsts.GSSLocationFormat from the value frmOptions stores (its number).</summary>
        public static void GetGSSLocationFormatFromRegistry()
        {
            string s = string.Empty;
            int v;
            if (GetRegistryValues("GSSLocationFormat", ref s) && int.TryParse(s, out v) &&
                Enum.IsDefined(typeof(GlobalConsts.eGSSLocationFormat), v))
            {
                GlobalConsts.GSSLocationFormat = (GlobalConsts.eGSSLocationFormat)v;
            }
        }

        public static bool IsSurveyModeEnabledViaReg()
        {
            string s = string.Empty;
            return GetRegistryValues("SurveyMode", ref s) && IsTrue(s);
        }

        public static bool CanWriteToFtpLog()
        {
            string s = string.Empty;
            return GetRegistryValues("FtpLogger", ref s, "Advanced") && IsTrue(s);
        }

        /// <summary>Seconds between security checks (Advanced\CheckSecurityInterval, default 30).</summary>
        public static int GetCheckSecurityIntervalFromReg()
        {
            return ReadAdvancedInt("CheckSecurityInterval", 30);
        }

        /// <summary>Milliseconds to wait before a backup/restore after SWU (default 180000).</summary>
        public static int GetDelayTimeBeforeSwuBackRestoreFromReg()
        {
            return ReadAdvancedInt("DelayTimeBeforeSwuBackRestore", 180000);
        }

        /// <summary>Milliseconds between fragmented packets (default 0).</summary>
        public static int GetDelayOfFregmentedPacketsFromReg()
        {
            return ReadAdvancedInt("DelayOfFregmentedPackets", 0);
        }

        /// <summary>Devices upgraded at once (default 10).</summary>
        public static int GetSwuLimitDevicesFromReg()
        {
            return ReadAdvancedInt("SwuLimitDevices", 10);
        }

        /// <summary>Reads the four SNMP timing values (Advanced); false when any is missing.</summary>
        public static bool GetSNMPIntervals(ref int timeout, ref int interval, ref int maxRetries, ref int simultaneousPackets)
        {
            int[] v = new int[4];
            string[] names = { "ShortInterval", "BackgroundInterval", "MaxSNMPRetries", "SimultaneousPackets" };
            for (int i = 0; i < 4; i++)
            {
                string s = string.Empty;
                if (!GetRegistryValues(names[i], ref s, "Advanced") || !int.TryParse(s, out v[i])) return false;
            }
            timeout = v[0]; interval = v[1]; maxRetries = v[2]; simultaneousPackets = v[3];
            return true;
        }

        public static void SetSNMPIntervals(int timeout, int interval, int maxRetries, int simultaneousPackets)
        {
            SetRegistryValues("ShortInterval", timeout.ToString(CultureInfo.InvariantCulture), "Advanced");
            SetRegistryValues("BackgroundInterval", interval.ToString(CultureInfo.InvariantCulture), "Advanced");
            SetRegistryValues("MaxSNMPRetries", maxRetries.ToString(CultureInfo.InvariantCulture), "Advanced");
            SetRegistryValues("SimultaneousPackets", simultaneousPackets.ToString(CultureInfo.InvariantCulture), "Advanced");
        }

        /// <summary>Stores an encrypted community (ROC, RWC) under the manager's key.</summary>
        public static void updateCommunityRegistryValues(string name, string encryptedValue)
        {
            SetRegistryValues(name, encryptedValue);
        }

        /// <summary>Stores the encrypted default communities when none are stored yet.</summary>
        public static void SetDefaultCommunities()
        {
            string s = string.Empty;
            if (!GetRegistryValues("ROC", ref s))
                updateCommunityRegistryValues("ROC", CAESCrypto.EncryptString(GlobalConsts.m_defaultReadOnlyCommunity));
            s = string.Empty;
            if (!GetRegistryValues("RWC", ref s))
                updateCommunityRegistryValues("RWC", CAESCrypto.EncryptString(GlobalConsts.m_defaultReadWriteCommunity));
        }

        /// <summary>Makes culture the culture of this thread and of new threads.</summary>
        public static void SetDefaultCulture(CultureInfo culture)
        {
            if (culture == null) return;
            Thread.CurrentThread.CurrentCulture = culture;
            Thread.CurrentThread.CurrentUICulture = culture;
            CultureInfo.DefaultThreadCurrentCulture = culture;
            CultureInfo.DefaultThreadCurrentUICulture = culture;
        }

        /// <summary>The message for an info-file error; empty when the error does not stop the start.</summary>
        public static string promptInfoFileError(GlobalConsts.eErrorsNumbers errorNumber)
        {
            switch (errorNumber)
            {
                case GlobalConsts.eErrorsNumbers.eNoError:
                case GlobalConsts.eErrorsNumbers.nNoErr:
                case GlobalConsts.eErrorsNumbers.OP_OK:
                case GlobalConsts.eErrorsNumbers.eInfoVersionIsMissing:
                    return string.Empty;
                case GlobalConsts.eErrorsNumbers.eMissingInfoFile:
                    return GlobalResource.infoMsgWmuxInfoFileIsMissing;
                default:
                    return GlobalResource.infoMsgWmuxInfoFileIsCorrupted;
            }
        }
        #endregion

        #region Folders and files
        public static string MyDocFolder
        {
            get { return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments); }
        }

        public static string GetMyDocumentsFolderPath()
        {
            return MyDocFolder;
        }

        /// <summary>Folder of the installed managers: the folder of this program.</summary>
        public static string GetNmsServicePath()
        {
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        /// <summary>
        /// The ULC loader of the extracted SWU package (SWU\Source&lt;pid&gt;\SWUpgrade\ULC); the
        /// limited (duo) loader when limited.
        /// </summary>
        public static string GetSwuUlcSourceFilePath(bool limited)
        {
            string folder = Path.Combine(GlobalConsts.NmsTempFolderPath, "SWU", "Source" + Process.GetCurrentProcess().Id, "SWUpgrade", "ULC");
            return Path.Combine(folder, limited ? "SWUL_5k_ltd.swul" : "SWUL_5k.swul");
        }
        #endregion

        #region Command line, addresses
        /// <summary>
        /// Parses the manager's options: -t unit[:port], -s proxy[:port], -r/-w communities,
        /// -v V1|V2|V3, -u/-p SNMPv3 user and password, -au/-en auth and privacy, -q quick
        /// launch. Words before the first option (the program) are skipped; null on a bad option.
        /// </summary>
        public static NMSParams GetNMSParams(string[] args)
        {
            var p = new NMSParams { SnmpVersion = GlobalConsts.SnmpMode.V2 };
            if (args == null) return p;
            try
            {
                for (int i = 0; i < args.Length; i++)
                {
                    string opt = (args[i] ?? string.Empty).Trim();
                    if (opt.Length == 0 || !opt.StartsWith("-")) continue;
                    if (opt.Equals("-q", StringComparison.OrdinalIgnoreCase))
                    {
                        p.QuickLaunchMode = true;
                        continue;
                    }
                    if (i + 1 >= args.Length) return null;
                    string val = args[++i].Trim().Trim('"');
                    switch (opt.ToLowerInvariant())
                    {
                        case "-t": p.ODUIPENDPoint = GetIPEndPointFromString(val); if (p.ODUIPENDPoint == null) return null; break;
                        case "-s": p.ProxyIPENDPoint = GetIPEndPointFromString(val); if (p.ProxyIPENDPoint == null) return null; break;
                        case "-r": p.ReadCommunity = val; break;
                        case "-w": p.ReadWriteCommunity = val; break;
                        case "-u": p.SnmpUserName = val; break;
                        case "-p": p.SnmpPassword = val; break;
                        case "-au": p.authenticationMode = GetAuthMode(val); break;
                        case "-en": p.privacyMode = GetPrivacyMode(val); break;
                        case "-v": p.SnmpVersion = GetSnmpMode(val); break;
                        default: return null;
                    }
                }
                return p;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>SNMP version from "V3", "snmpV3", "3", "V1" ...; anything else is V2.</summary>
        public static GlobalConsts.SnmpMode GetSnmpMode(string protocol)
        {
            string s = (protocol ?? string.Empty).ToLowerInvariant();
            if (s.EndsWith("3")) return GlobalConsts.SnmpMode.V3;
            if (s.EndsWith("1")) return GlobalConsts.SnmpMode.V1;
            return GlobalConsts.SnmpMode.V2;
        }

        public static GlobalConsts.AuthenticationMode GetAuthMode(string authType)
        {
            string s = (authType ?? string.Empty).ToLowerInvariant();
            if (s.Contains("sha")) return GlobalConsts.AuthenticationMode.Sha1;
            if (s.Contains("md5")) return GlobalConsts.AuthenticationMode.Md5;
            return GlobalConsts.AuthenticationMode.None;
        }

        public static GlobalConsts.SnmpV3PrivacyMode GetPrivacyMode(string encryptType)
        {
            string s = (encryptType ?? string.Empty).ToLowerInvariant();
            if (s.Contains("aes")) return GlobalConsts.SnmpV3PrivacyMode.Aes128;
            if (s.Contains("des")) return GlobalConsts.SnmpV3PrivacyMode.Des;
            return GlobalConsts.SnmpV3PrivacyMode.None;
        }

        /// <summary>Privacy protocol name for the trap service: "aes", "des" or "none".</summary>
        public static string GetPrivacyModeAsString(GlobalConsts.SnmpV3PrivacyMode mode)
        {
            string s = mode.ToString().ToLowerInvariant();
            return s.Contains("aes") && !s.Contains("noaes") ? "aes" : s.Contains("des") ? "des" : "none";
        }

        /// <summary>An IPv4 (dotted quad) or IPv6 address, or null when text is not one.</summary>
        public static IPAddress GetIpValue(string text)
        {
            IPAddress ip;
            text = (text ?? string.Empty).Trim();
            if (!IPAddress.TryParse(text, out ip)) return null;
            if (ip.AddressFamily == AddressFamily.InterNetwork &&
                !Regex.IsMatch(text, @"^\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}$"))
            {
                return null;
            }
            return ip;
        }

        /// <summary>"ip", "ip:port" or "[ipv6]:port" as an end point; the SNMP port 161 when none is given.</summary>
        public static IPEndPoint GetIPEndPointFromString(string text)
        {
            text = (text ?? string.Empty).Trim();
            string host = text;
            int port = 161;
            if (text.StartsWith("["))
            {
                int close = text.IndexOf(']');
                if (close < 0) return null;
                host = text.Substring(1, close - 1);
                if (close + 2 < text.Length && text[close + 1] == ':' && !int.TryParse(text.Substring(close + 2), out port)) return null;
            }
            else if (text.Count(c => c == ':') == 1)
            {
                host = text.Substring(0, text.IndexOf(':'));
                if (!int.TryParse(text.Substring(text.IndexOf(':') + 1), out port)) return null;
            }
            IPAddress ip = GetIpValue(host);
            return ip == null || port < 0 || port > 65535 ? null : new IPEndPoint(ip, port);
        }

        /// <summary>The IPv4 addresses of this machine's interfaces that are up.</summary>
        public static List<string> GetIpList()
        {
            var list = new List<string>();
            try
            {
                foreach (NetworkInterface nic in NetworkInterface.GetAllNetworkInterfaces())
                {
                    if (nic.OperationalStatus != OperationalStatus.Up) continue;
                    foreach (UnicastIPAddressInformation a in nic.GetIPProperties().UnicastAddresses)
                        if (a.Address.AddressFamily == AddressFamily.InterNetwork && !IPAddress.IsLoopback(a.Address))
                            list.Add(a.Address.ToString());
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return list;
        }

        /// <summary>The connection type reported by the unit (its number); an unreadable value is a transparent link.</summary>
        public static GlobalConsts.eConnectionTypes ConvertConnectionValueToType(string value)
        {
            int v;
            return int.TryParse((value ?? string.Empty).Trim(), out v)
                ? (GlobalConsts.eConnectionTypes)v
                : GlobalConsts.eConnectionTypes.CT_Transparent;
        }

        /// <summary>The tools feature named on the command line; an unknown name gives -1.</summary>
        public static GlobalConsts.eSNMPcFeatures GetFeature(string feature)
        {
            GlobalConsts.eSNMPcFeatures f;
            // The names that the tools' command line and web links use (015 App, AppInitHelperV2);
            // the others (the Thrift clients') are the feature names themselves.
            switch ((feature ?? string.Empty).Trim().ToLowerInvariant())
            {
                case "backup": return GlobalConsts.eSNMPcFeatures.BACKUP_LOG;
                case "bulkbackup": return GlobalConsts.eSNMPcFeatures.BULK_BACKUP;
                case "restore": return GlobalConsts.eSNMPcFeatures.SHOW_RESTORE_ALL_TAB;
                case "periodicbackup": return GlobalConsts.eSNMPcFeatures.PERIODIC_LOGGING;
            }
            return Enum.TryParse((feature ?? string.Empty).Trim(), true, out f) && Enum.IsDefined(typeof(GlobalConsts.eSNMPcFeatures), f)
                ? f
                : (GlobalConsts.eSNMPcFeatures)(-1);
        }

        /// <summary>The general MIB prefix of the brand, from the product-info file.</summary>
        public static string RetrieveMibPrefix(string company)
        {
            try
            {
                Info info = GlobalConsts.m_Info;
                if (info == null)
                {
                    bool failed = false;
                    var err = GlobalConsts.eErrorsNumbers.eNoError;
                    info = new Info((company ?? string.Empty).Split(' ')[0], ref failed, ref err);
                    if (failed) return string.Empty;
                }
                return info.GetKey("GeneralMIBPrefix") ?? string.Empty;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }

        /// <summary>The product family of a sysObjectID (same rules as the data layer's project detection).</summary>
        public static GlobalConsts.eProjectType GetMyProjectType(string sysObjectId)
        {
            if (string.IsNullOrEmpty(sysObjectId)) return GlobalConsts.eProjectType.PT_NA;
            if (sysObjectId.Contains("odu2K") || sysObjectId.Contains(".20.3.1")) return GlobalConsts.eProjectType.PT_HALO2K;
            if (sysObjectId.Contains("oduGSU") || sysObjectId.EndsWith(".20.4.1.2")) return GlobalConsts.eProjectType.PT_NEPTUNE;
            if (sysObjectId.Contains("oduHBS") || sysObjectId.Contains(".20.5.1")) return GlobalConsts.eProjectType.PT_ORION;
            if (sysObjectId.Contains("oduHSU") || sysObjectId.Contains(".20.6.1")) return GlobalConsts.eProjectType.PT_VENUS;
            if (sysObjectId.Contains("hssGSU") || sysObjectId.EndsWith(".20.4.2.2")) return GlobalConsts.eProjectType.PT_URANUS_3K;
            if (sysObjectId.Contains("hssISU") || sysObjectId.EndsWith(".20.4.2.1")) return GlobalConsts.eProjectType.PT_URANUS;
            string prefix = RetrieveMibPrefix(GlobalConsts.WmuxCompany);
            return prefix.Length > 0 && sysObjectId.Contains(prefix) ? GlobalConsts.eProjectType.PT_SEC : GlobalConsts.eProjectType.PT_NA;
        }
        #endregion

        #region Time
        /// <summary>The moment of the last boot from sysUpTime (hundredths of a second).</summary>
        public static DateTime CalcSysUpTime(double sysUpTimeTicks)
        {
            return DateTime.Now.AddMilliseconds(-sysUpTimeTicks * 10);
        }

        /// <summary>An event time given as sysUpTime ticks, shown as the date it happened; other text is returned as it is.</summary>
        public static string GetDateTimeStrNew(string ticks, DateTime rebootTime)
        {
            double v;
            return double.TryParse(ticks, NumberStyles.Float, CultureInfo.InvariantCulture, out v)
                ? rebootTime.AddMilliseconds(v * 10).ToString("G", CultureInfo.CurrentCulture)
                : ticks;
        }

        /// <summary>An event time given as seconds since 1970 (UTC), shown in local time; other text is returned as it is.</summary>
        public static string GetDateTimeStr(string seconds)
        {
            double v;
            return double.TryParse(seconds, NumberStyles.Float, CultureInfo.InvariantCulture, out v)
                ? new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(v).ToLocalTime().ToString("G", CultureInfo.CurrentCulture)
                : seconds;
        }

        /// <summary>SNMP DateAndTime octets: year (2), month, day, hour, minute, second, deci-second.</summary>
        public static byte[] ConvertDateToOctet(DateTime time)
        {
            return new[]
            {
                (byte)(time.Year >> 8), (byte)(time.Year & 0xFF), (byte)time.Month, (byte)time.Day,
                (byte)time.Hour, (byte)time.Minute, (byte)time.Second, (byte)(time.Millisecond / 100)
            };
        }

        /// <summary>DateTime of SNMP DateAndTime octets; DateTime.MinValue when they are short or invalid.</summary>
        public static DateTime ConvertOctetToDate(byte[] octets)
        {
            try
            {
                if (octets == null || octets.Length < 7) return DateTime.MinValue;
                var t = new DateTime(octets[0] * 256 + octets[1], octets[2], octets[3], octets[4], octets[5], octets[6]);
                return octets.Length > 7 ? t.AddMilliseconds(octets[7] * 100) : t;
            }
            catch (ArgumentOutOfRangeException)
            {
                return DateTime.MinValue;
            }
        }
        #endregion

        #region Display texts and colours
        private static string LanText(string name)
        {
            string n = name.ToLowerInvariant();
            if (n.Contains("notconnected")) return GlobalResource.genMsg_WmuxLANNotConnected;
            if (n.Contains("noaction")) return GlobalConsts.WmuxLANNoAction;
            if (n.Contains("poe")) return GlobalResource.genMsg_WmuxLANDisabledPoe;
            if (n.Contains("disable") || n.Contains("disconnect") || n.Contains("inactive")) return GlobalConsts.WmuxLANDisabled;
            if (n.Contains("autosense")) return GlobalResource.genMsg_WmuxLANAutoSense;
            if (n.Contains("auto")) return GlobalConsts.WmuxLANAutoDetect;
            bool half = n.Contains("half") || n.Contains("hd");
            if (n.Contains("1g")) return half ? GlobalResource.genMsg_WmuxLAN1G_HD : GlobalConsts.WmuxLAN1G_FD;
            if (n.Contains("100")) return half ? GlobalConsts.WmuxLAN100_HD : GlobalConsts.WmuxLAN100_FD;
            if (n.Contains("10")) return half ? GlobalConsts.WmuxLAN10_HD : GlobalConsts.WmuxLAN10_FD;
            return GlobalConsts.WmuxNA;
        }

        /// <summary>Text of a LAN port's operating state.</summary>
        public static string CEMCurStatusNameByEnum(GlobalConsts.eLanCurrentStatus status)
        {
            return LanText(status.ToString());
        }

        /// <summary>Text of a LAN port's desired state (one of the items of the port's list).</summary>
        public static string CEMDesStatusNameByEnum(GlobalConsts.eLanDesiredStatus status)
        {
            return LanText(status.ToString());
        }

        /// <summary>Text of a LAN port's failure action.</summary>
        public static string CEMDesFAStatusByEnum(GlobalConsts.eLanFAStatus status)
        {
            return LanText(status.ToString());
        }

        /// <summary>Desired-state items of the management port: the 1 Gbps mode is offered only with GbE.</summary>
        public static string[] GetDesiredLanPortStates(CombinedGbeState state)
        {
            var items = new List<string> { GlobalConsts.WmuxLAN10_HD, GlobalConsts.WmuxLAN100_HD, GlobalConsts.WmuxLAN10_FD, GlobalConsts.WmuxLAN100_FD };
            if (state != CombinedGbeState.None) items.Add(GlobalConsts.WmuxLAN1G_FD);
            items.Add(GlobalConsts.WmuxLANAutoDetect);
            items.Add(GlobalConsts.WmuxLANDisabled);
            return items.ToArray();
        }

        /// <summary>
        /// GbE layout: none without GbE on the ODU; with an SFP (or IDU) port, the SFP is the
        /// uplink unless the IDU has GbE too (then both GbE, SFP downlink).
        /// </summary>
        public static CombinedGbeState GetCombinegGbeState(bool oduGbeSupported, bool sfpPortExists, bool iduGbeSupported)
        {
            if (!oduGbeSupported) return CombinedGbeState.None;
            if (!sfpPortExists) return CombinedGbeState.PortsGbe;
            return iduGbeSupported ? CombinedGbeState.PortsGbeSfp : CombinedGbeState.PortsGbeManagementSFP;
        }

        /// <summary>The management port can be configured when the unit has GbE.</summary>
        public static bool MngPortGbeEnabled(CombinedGbeState state)
        {
            return state != CombinedGbeState.None;
        }

        public static string getEAIAdminStateByEnum(GlobalConsts.eAdminState state)
        {
            string n = state.ToString().ToLowerInvariant();
            if (n.Contains("dis") || n == "off") return GlobalConsts.WmuxEAIState_Disabled;
            if (n.Contains("enab") || n == "on" || n.Contains("activ")) return GlobalConsts.WmuxEAIState_Enabled;
            return GlobalConsts.WmuxNA;
        }

        public static string getEAIStatusByEnum(GlobalConsts.eEAIStatus status)
        {
            string n = status.ToString().ToLowerInvariant();
            if (n.Contains("notactive") || n == "disconnected") return "Not Active";
            if (n.Contains("active") || n == "connected") return "Active";
            return GlobalConsts.WmuxNA;
        }

        /// <summary>"n x E1/T1" for n services, the no-services text for 0, N/A when unknown (negative).</summary>
        public static string getServicesDisplayValue(int servicesNumber, GlobalConsts.eTrunksType trunksType)
        {
            if (servicesNumber < 0) return GlobalConsts.WmuxNA;
            if (servicesNumber == 0) return GlobalResource.genMsg_NoServices;
            string type = trunksType.ToString().ToUpperInvariant();
            string name = type.Contains("T1") && !type.Contains("ET1") ? GlobalResource.genTxt_T1 : GlobalResource.genTxt_E1;
            return servicesNumber + " x " + name;
        }

        /// <summary>Text of an HSS RFP state.</summary>
        public static string GetRFPDispalyValue(GlobalConsts.eRFPState state)
        {
            switch (state.ToString().ToLowerInvariant())
            {
                case "supported": return "Supported";
                case "unsupported": return "Unsupported";
                case "unmonitored": return "Unmonitored";
                case "ppscannotbesupported": return "PPS cannot be supported";
                case "nvol": return "NVOL";
                case "off": return "Off";
                case "edonotavailable": return GlobalConsts.WmuxNA;
                default: return string.Empty;
            }
        }

        /// <summary>Colour of a GSS RFP state: green when supported, red when not, black when not defined.</summary>
        public static Color GetRFPDispalyColor(GlobalConsts.eRFPStateGSS state)
        {
            string n = state.ToString().ToLowerInvariant();
            if (n.Contains("notdefined")) return Color.Black;
            if (n.Contains("unsupported") || n.Contains("not")) return Color.Red;
            return n.Contains("supported") ? Color.Green : Color.Black;
        }

        /// <summary>Colour of a trap severity (GlobalConsts.TrapColor*).</summary>
        public static Color ColorBySeverity(GlobalConsts.eTrapType severity)
        {
            string n = severity.ToString().ToLowerInvariant();
            if (n.Contains("critical")) return GlobalConsts.TrapColorCritical;
            if (n.Contains("severe")) return GlobalConsts.TrapColorSevere;
            if (n.Contains("major")) return GlobalConsts.TrapColorMajor;
            if (n.Contains("minor")) return GlobalConsts.TrapColorMinor;
            if (n.Contains("warning")) return GlobalConsts.TrapColorWarning;
            if (n.Contains("normal") || n.Contains("clear")) return GlobalConsts.TrapColorNormal;
            return GlobalConsts.TrapColorInfo;
        }

        /// <summary>Extra EIRP of the antenna type in dB: 3 for two transmitting antennas, 4.8 for three.</summary>
        public static double GetTxCoefficient(GlobalConsts.eAntennaType antennaType)
        {
            string n = antennaType.ToString().ToLowerInvariant();
            if (n.Contains("triple")) return 4.8;
            if (n.Contains("dual") || n.Contains("two") || n.Contains("both") || n.Contains("diversity")) return 3.0;
            return 0.0;
        }

        /// <summary>SFP vendor name, part number and version from the unit's SFP properties text.</summary>
        public static void GetSfpParameters(string sfpProperties, out string vendorName, out string vendorPn, out string version)
        {
            string[] parts = (sfpProperties ?? string.Empty).Split(new[] { ',', ';', '|', '\n' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(s => { int i = s.IndexOfAny(new[] { ':', '=' }); return (i >= 0 ? s.Substring(i + 1) : s).Trim(); })
                .ToArray();
            vendorName = parts.Length > 0 ? parts[0] : string.Empty;
            vendorPn = parts.Length > 1 ? parts[1] : string.Empty;
            version = parts.Length > 2 ? parts[2] : string.Empty;
        }
        #endregion

        #region Rate tables
        private static readonly double[] s_rate20MHz = { 6.5, 13, 19.5, 26, 39, 52, 58.5, 65, 78, 86.7 };
        private static readonly string[] s_modulation =
            { "BPSK 1/2", "QPSK 1/2", "QPSK 3/4", "16QAM 1/2", "16QAM 3/4", "64QAM 2/3", "64QAM 3/4", "64QAM 5/6", "256QAM 3/4", "256QAM 5/6" };

        /// <summary>
        /// Air rate in Mbps by channel width (MHz) and rate index 100*streams + MCS: 100..107 and
        /// 200..207, plus MCS 8-9 and three streams (300..309) with 802.11ac.
        /// </summary>
        public static Dictionary<int, SortedList<int, double>> GetRateMappingTable(bool acSupported)
        {
            var table = new Dictionary<int, SortedList<int, double>>();
            foreach (int cbw in new[] { 5, 7, 10, 14, 20, 40, 80 })
            {
                var rates = new SortedList<int, double>();
                for (int streams = 1; streams <= (acSupported ? 3 : 2); streams++)
                    for (int mcs = 0; mcs < (acSupported ? 10 : 8); mcs++)
                        rates[streams * 100 + mcs] = Math.Round(s_rate20MHz[mcs] * streams * cbw / 20.0, 1);
                table[cbw] = rates;
            }
            return table;
        }

        /// <summary>Modulation text by rate index, e.g. 207 is "64QAM 5/6 x2".</summary>
        public static Dictionary<int, string> GetMcsIndexTable()
        {
            var table = new Dictionary<int, string>();
            for (int streams = 1; streams <= 3; streams++)
                for (int mcs = 0; mcs < 10; mcs++)
                    table[streams * 100 + mcs] = s_modulation[mcs] + " x" + streams;
            return table;
        }

        /// <summary>Splits the items (their text) into numbered packets of at most packetSize.</summary>
        public static Dictionary<int, List<string>> GetDevidedPackets(IEnumerable items, int packetSize)
        {
            var packets = new Dictionary<int, List<string>>();
            if (items == null) return packets;
            int size = Math.Max(1, packetSize);
            int n = 0;
            foreach (object item in items)
            {
                int index = n++ / size;
                if (!packets.ContainsKey(index)) packets[index] = new List<string>();
                packets[index].Add(Convert.ToString(item, CultureInfo.InvariantCulture));
            }
            return packets;
        }
        #endregion

        #region Mobility
        /// <summary>Fixed subscriber units (no mobility level applies).</summary>
        public static bool IsFixedHsu(this BLConsts.MobilityTypes type)
        {
            return type == BLConsts.MobilityTypes.Fixed || type == BLConsts.MobilityTypes.Fixed_ULC ||
                   type == BLConsts.MobilityTypes.eFixedHsu || type == BLConsts.MobilityTypes.MobilityType_Fixed;
        }

        /// <summary>Subscriber units that move (mobile or nomadic): the mobility levels apply to them.</summary>
        public static bool IsMobileNomadicHsu(this BLConsts.MobilityTypes type)
        {
            return type == BLConsts.MobilityTypes.Mobile || type == BLConsts.MobilityTypes.Nomadic ||
                   type == BLConsts.MobilityTypes.MobilityType_Mobile || type == BLConsts.MobilityTypes.MobilityType_Nomadic ||
                   type == BLConsts.MobilityTypes.eRoamingHsu;
        }

        /// <summary>Residential subscriber units.</summary>
        public static bool IsResidentialHsu(BLConsts.MobilityTypes type)
        {
            return type == BLConsts.MobilityTypes.Residential || type == BLConsts.MobilityTypes.UlcResidential ||
                   type == BLConsts.MobilityTypes.WirelessResidential || type == BLConsts.MobilityTypes.ResidentialHsu;
        }
        #endregion

        #region WinForms
        /// <summary>True when the screen runs at the standard 96 dpi ("small fonts").</summary>
        public static bool IsScreenFontSmall()
        {
            try
            {
                using (Graphics g = Graphics.FromHwnd(IntPtr.Zero))
                {
                    return g.DpiX <= 96;
                }
            }
            catch (Exception)
            {
                return true;
            }
        }

        /// <summary>Sets a control's text, on its own thread when called from another.</summary>
        public static void SetText(Control control, string text)
        {
            if (control == null) return;
            if (control.InvokeRequired)
                control.BeginInvoke(new Action(() => control.Text = text));
            else
                control.Text = text;
        }

        /// <summary>Shows a site name in a label (the fallback text when empty) with the full "title: name" as tooltip.</summary>
        public static void SetSiteName(string siteName, Label label, ToolTip toolTip, string title)
        {
            string text = string.IsNullOrEmpty(siteName) ? title : siteName;
            SetText(label, text);
            if (toolTip != null && label != null) toolTip.SetToolTip(label, title + ": " + siteName);
        }

        /// <summary>Tells the user that the dialog closes because the link to the unit was lost.</summary>
        public static void DialogClosingDueToDisconnectionMsg(string title)
        {
            MessageBox.Show(GlobalResource.genMsgLinkDisconnectionDetected, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        #endregion
    }
}
