/*
 * Reads antenna alignment tuning and debug settings from the registry, below the path returned by
 * GlobalMethods.GetRegistryPath. Every getter opens the key again, so a registry change is seen on
 * the next read. Integer getters fall back to a fixed default when the subkey or value is missing,
 * empty or not an integer. Flags are false in those cases.
 */
using System;
using Microsoft.Win32;
using WmuxCommonCS;

namespace WmuxDALImpl.AntennaAlignment
{
    /// <summary>
    /// Antenna alignment process parameters from registry
    /// all register key-values are placed in HKEY_CURRENT_USER under the application's AntennaAlignment sub key
    /// </summary>
    internal class AlignmentRegistryReader
    {
        private const String POLLING_INTERVAL = "DebugAnglePollingInterval";
        private const String CREATE_FILE = "DebugCreateFile";
        private const String NO_SYNC_START = "DebugNoSincAlignmentAllowed";
        private const String BEST_CALCULATION = "DebugBestCalculationOutputRequired";
        private const String ALIGNMENT_AVERAGE_RANGE = "AlignmentAverageRange";
        private const String ALIGNMENT_ELECTRONIC_ANGLE_RANGE = "AlignmentElectronicAngleRange";
        private const String ELECTRONIC_ANGLE_FIX_THRESHOLD = "AlignmentElectronicAngleFixThreshold";
        private const String ALIGNMENT_DATA_FROM_FILE = "DebugAlignmentDataFromFile";

        /// <summary>
        /// Relative to HKEY_CURRENT_USER and rebuilt on every access.
        /// </summary>
        private static String GetPathToAlignmentSubKey
        {
            get { return GlobalMethods.GetRegistryPath("") + @"\" + @"AntennaAlignment"; }
        }

        /// <summary>
        /// Threshold used by AlignmentFinalData.IsFixAngleRequired. It is 45 when the key or value
        /// is missing, empty or not an integer; zero or negative values are returned as read.
        /// </summary>
        public static Int32 DebugAlignmentFixAngleThreshold()
        {
            String subKeyPath = GetPathToAlignmentSubKey;
            if (!String.IsNullOrEmpty(subKeyPath))
            {
                Int32 intValue;
                RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyPath);
                if (key == null) return 45;
                // The value is read as text, so both string (REG_SZ) and DWORD values
                // are accepted.
                var stringValue = Convert.ToString(key.GetValue(ELECTRONIC_ANGLE_FIX_THRESHOLD));
                if (String.IsNullOrEmpty(stringValue)) return 45;
                if (Int32.TryParse(stringValue, out intValue))
                {
                    return intValue;
                }
            }
            return 45;
        }

        /// <summary>
        /// Recieving Alignment polling intervak from Registry
        /// </summary>
        /// <returns>Polling interval in [mS]</returns>
        public static Int32 DebugAlignmentPollingIntervalViaReg()
        {
            // Returns 0 when the key or value is missing, empty or not an integer.
            String subKeyPath = GetPathToAlignmentSubKey;
            if (!String.IsNullOrEmpty(subKeyPath))
            {
                Int32 intValue;
                RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyPath);
                if (key == null) return 0;
                var stringValue = Convert.ToString(key.GetValue(POLLING_INTERVAL));
                if (String.IsNullOrEmpty(stringValue)) return 0;
                if (Int32.TryParse(stringValue, out intValue))
                {
                    return intValue;
                }
            }
            return 0;
        }

        /// <summary>
        /// Receiving flag for allowing device alignment without sync process
        /// </summary>
        /// <returns></returns>
        public static Boolean DebugNoSincAlignmentAllowedViaReg()
        {
            return GetBoolianDataViaReg(NO_SYNC_START);
        }

        /// <summary>
        /// Recieving flag if debug file will be created
        /// </summary>
        /// <returns>File created</returns>
        public static Boolean DebugCreateFileViaReg()
        {
            return GetBoolianDataViaReg(CREATE_FILE);
        }

        /// <summary>
        /// Only the exact lowercase text "true" counts. "True", or a DWORD 1 read as "1", gives
        /// false.
        /// </summary>
        private static Boolean GetBoolianDataViaReg(String keyName)
        {
            String subKeyPath = GetPathToAlignmentSubKey;
            if (String.IsNullOrEmpty(subKeyPath)) return false;

            RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyPath);
            if (key == null) return false;

            var stringValue = Convert.ToString(key.GetValue(keyName));
            if (String.IsNullOrEmpty(stringValue)) return false;

            return stringValue.Equals("true");
        }


        internal static Boolean PrintBestCalculationViaReg()
        {
            return true;
        }

        internal static Boolean DebugAlignmentDataFromFileViaReg()
        {
            return GetBoolianDataViaReg(ALIGNMENT_DATA_FROM_FILE);
        }

        /// <summary>
        /// Defaults to 3 under the same fallback rules as the other integer getters.
        /// </summary>
        internal static Int32 GetAlignmentAverageRange()
        {
            String subKeyPath = GetPathToAlignmentSubKey;
            if (!String.IsNullOrEmpty(subKeyPath))
            {
                Int32 intValue;
                RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyPath);
                if (key == null) return 3;
                var stringValue = Convert.ToString(key.GetValue(ALIGNMENT_AVERAGE_RANGE));
                if (String.IsNullOrEmpty(stringValue)) return 3;
                if (Int32.TryParse(stringValue, out intValue))
                {
                    return intValue;
                }
            }
            return 3;
        }

        /// <summary>
        /// Cap that AlignmentDebugFileHelper.ClculateElectronicAngleAvg applies to half the
        /// electronic angle sum. It is read from the AlignmentElectronicAngleRange value, with a
        /// default of 10.
        /// </summary>
        internal static Int32 GetAlignmentElectronicAntFix()
        {
            String subKeyPath = GetPathToAlignmentSubKey;
            if (!String.IsNullOrEmpty(subKeyPath))
            {
                Int32 intValue;
                RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyPath);
                if (key == null) return 10;
                var stringValue = Convert.ToString(key.GetValue(ALIGNMENT_ELECTRONIC_ANGLE_RANGE));
                if (String.IsNullOrEmpty(stringValue)) return 10;
                if (Int32.TryParse(stringValue, out intValue))
                {
                    return intValue;
                }
            }
            return 10;
        }
    }
}
