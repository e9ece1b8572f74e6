/*
 * Reads debug settings from values under an "Advanced" subkey of the application's registry path
 * in the current-user hive. A boolean counts as set only when its value's text is exactly "true";
 * a missing path, subkey or value gives false, and the HSU count falls back to 0.
 */
namespace WmuxBusinessLogicCS.Utilites
{
    using System;

    using Microsoft.Win32;

    using WmuxCommonCS;

    internal class RegistryReaderHelper
    {
        #region Fields

        private const int DEFAULT_NUMBER_OF_HSUS = 0;

        private const string IS_DEBUG_MULTIPLIER_ACTIVE = "IsDebugMultiplierActive";
        private const string DESIRED_NUMBER_OF_HSUS = "DesiredNumberOfHsus";
        private const string IS_FULL_MONITOR_REQUIRED = "IsFullMonitorRequired";

        #endregion

        public static bool IsDebugModeActiveViaReg()
        {
            return GetBoolianDataViaReg(IS_DEBUG_MULTIPLIER_ACTIVE);
        }

        public static bool IsFullMonitorRequestActiveViaReg()
        {
            return GetBoolianDataViaReg(IS_FULL_MONITOR_REQUIRED);
        }

        /// <summary>
        /// Returns 0 if the key or value is missing, empty, not an integer, or not positive. The
        /// value is read as text, so string and DWORD values are both accepted.
        /// </summary>
        public static int DesiredNumberOfHsusViaRegistry()
        {
            var keyString = GetPathToSubKey;

            if (!string.IsNullOrEmpty(keyString))
            {
                // OpenSubKey with only a name opens the subkey read-only.
                var subKey = Registry.CurrentUser.OpenSubKey(keyString);
                if (subKey == null)
                {
                    return DEFAULT_NUMBER_OF_HSUS;
                }

                var data = Convert.ToString(subKey.GetValue(DESIRED_NUMBER_OF_HSUS));

                if (string.IsNullOrEmpty(data))
                {
                    return DEFAULT_NUMBER_OF_HSUS;
                }

                int result;

                if (int.TryParse(data, out result))
                {
                    // Zero or negative counts are treated as missing and give 0; text such as "5"
                    // gives 5.
                    return result <= 0 ? DEFAULT_NUMBER_OF_HSUS : result;    
                } 
            }
            
            return DEFAULT_NUMBER_OF_HSUS;
        }

        #region Private methdos

        /// <summary>
        /// Both readers rebuild this path on each call.
        /// </summary>
        private static string GetPathToSubKey
        {
            get
            {
                var result = GlobalMethods.GetRegistryPath("");
                result += "\\Advanced";
                return result;
            }
        }

        private static bool GetBoolianDataViaReg(string keyName)
        {
            var keyString = GetPathToSubKey;

            if (string.IsNullOrEmpty(keyString))
            {
                return false;
            }

            var subKey = Registry.CurrentUser.OpenSubKey(keyString);

            if (subKey == null)
            {
                return false;
            }

            // Convert.ToString turns a missing value's null into an empty string, which the next
            // check catches.
            var data = Convert.ToString(subKey.GetValue(keyName));

            if (string.IsNullOrEmpty(data))
            {
                return false;
            }

            // The comparison is case-sensitive and ordinal, so "True", "TRUE" or a DWORD 1 (read
            // as "1") all give false.
            return data.Equals("true");
        }

        #endregion
    }
}
