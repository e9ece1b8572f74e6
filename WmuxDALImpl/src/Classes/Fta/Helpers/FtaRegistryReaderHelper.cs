using System;
using Microsoft.Win32;
using WmuxCommonCS;

namespace WmuxDALImpl.Classes.Fta.Helpers
{
    /// <summary>
    /// Reads debug and tuning options for field alignment from the current user's registry, under
    /// the application path plus "\Fta". Any missing or invalid value falls back to a default.
    /// </summary>
    class FtaRegistryReaderHelper
    {
        #region - Private constants - 

        private const int DEFAULT_STABILITY_SAMPLES_COUNT = 120;
        private const int DEFAULT_OUT_OF_SYNC_TIME = 20;

        private const int MAX_STABILITY_SAMPLES_COUNT = 1000;
        private const int MIN_STABILITY_SAMPLES_COUNT = 10;

        private const bool TESTING_SERVER_ACTIVE = true;
        private const bool LIVE_SERVER_ACTIVE = false;

        private const string ALLOW_SURVEY_WITHNO_ALIGNMENT = "AllowSurveyWithNoAlignment";
        private const string STABILITY_SAMPLES_COUNT = "StabilitySamplesCount";
        private const string FORCE_SITE_SURVEY_PRODUCT = "ForceSiteSurveyProduct";
        private const string FORCE_COMMISSION_PRODUCT = "ForceCommissionProduct";
        private const string DEFUG_PRINT_ALL_SURVEY_SAMPLES = "PrintAllSurveySamples";
        private const string ACTIVATE_DEBUG_MODE = "ActivateDebugMode";
        private const string OUT_OF_SYN_TIME = "SurveyOutOfSyncTime";
        private const string REDIRECT_TO_TESTING_SERVER = "RedirectToTestingServerActive";
        private const string IS_HTTP_LOGGER_ACTIVE = "HttpLoggingState";

        #endregion - Private constants - 

        #region - Public Mehtods - 

        /// <summary>
        /// Read from Registry value of Stability Samples Count
        /// </summary>
        /// <returns>The number which describes how many samples needed to collect</returns>
        public static int StabilitySamplesCountViaRegistry()
        {
            string pathToFtaSubKey = GetPathToFtaSubKey;
            if (!string.IsNullOrEmpty(pathToFtaSubKey))
            {
                RegistryKey key = Registry.CurrentUser.OpenSubKey(pathToFtaSubKey);
                if (key == null)
                    return DEFAULT_STABILITY_SAMPLES_COUNT;

                // The value is read as text, so both string and DWORD values are accepted.
                string registryValue = Convert.ToString(key.GetValue(STABILITY_SAMPLES_COUNT));
                if (string.IsNullOrEmpty(registryValue))
                    return DEFAULT_STABILITY_SAMPLES_COUNT;

                int result;
                if (Int32.TryParse(registryValue, out result))
                {
                    // The allowed range is 10 to 1000. A value outside it, such as 5 or 2000,
                    // gives 120 and is not clamped to the nearer limit.
                    if (result > MAX_STABILITY_SAMPLES_COUNT ||
                        result < MIN_STABILITY_SAMPLES_COUNT)
                        return DEFAULT_STABILITY_SAMPLES_COUNT;

                    return result;
                }
            }

            return DEFAULT_STABILITY_SAMPLES_COUNT;
        }

        /// <summary>
        /// Read from Registry value of Allow Survey with no alignment
        /// </summary>
        /// <returns>The value of registry record</returns>
        public static bool DebugNoAlignmentAllowedViaReg()
        {
            return GetBoolianDataViaReg(ALLOW_SURVEY_WITHNO_ALIGNMENT);
        }

        /// <summary>
        /// Read from Registry value of Force Site Survey product
        /// </summary>
        /// <returns>The value of registry record</returns>
        public static bool DebugFtaForceSiteSurveyProductViaReg()
        {
            return GetBoolianDataViaReg(FORCE_SITE_SURVEY_PRODUCT);
        }

        /// <summary>
        /// Read from Registry value of Print all samples to Log file
        /// </summary>
        /// <returns>The value of registry record</returns>
        public static bool DebugPrintAllSurveySamplesViaReg()
        {
            return GetBoolianDataViaReg(DEFUG_PRINT_ALL_SURVEY_SAMPLES);
        }

        /// <summary>
        /// Read from Registry value of Force Product to Commission
        /// </summary>
        /// <returns>The value of registry record</returns>
        public static bool DebugFtaForceCommissionProductViaReg()
        {
            return GetBoolianDataViaReg(FORCE_COMMISSION_PRODUCT);
        }

        /// <summary>
        /// Read from Registry value of debug mode of FTA test case.
        /// </summary>
        /// <returns>The value of registry record</returns>
        public static bool IsDebugModeActiveViaReg()
        {
            return GetBoolianDataViaReg(ACTIVATE_DEBUG_MODE);
        }

        #endregion - Public Mehtods - 

        #region - Private Help Methods - 

        private static string GetPathToFtaSubKey
        {
            get {
                return GlobalMethods.GetRegistryPath("") + @"\Fta";
            }
        }

        /// <summary>
        /// Read from registry io gibven key wlue of boolean.
        /// </summary>
        /// <param name="keyName">Registry key name.</param>
        /// <returns>The value of registry record</returns>
        private static bool GetBoolianDataViaReg(string keyName)
        {
            var pathToFtaSubKey = GetPathToFtaSubKey;
            if (string.IsNullOrEmpty(pathToFtaSubKey))
            {
                // No registry path means every debug flag is off.
                return false; ;
            }

            var key = Registry.CurrentUser.OpenSubKey(pathToFtaSubKey);
            if (key == null)
            {
                return false;
            }

            var registryValue = Convert.ToString(key.GetValue(keyName));
            if (string.IsNullOrEmpty(registryValue))
            {
                return false;
            }

            // The comparison is ordinal and case-sensitive, so "True" counts as false.
            return registryValue.Equals("true");
        }

        #endregion - Private Help Methods - 

        /// <summary>
        /// Read from Registry value of out of sych time.
        /// </summary>
        /// <returns>The number with out of sych time.</returns>
        internal static int SiteSurveyOutOfSynchTimeViaRegistry()
        {
            string pathToFtaSubKey = GetPathToFtaSubKey;
            if (!string.IsNullOrEmpty(pathToFtaSubKey))
            {
                var key = Registry.CurrentUser.OpenSubKey(pathToFtaSubKey);
                if (key == null)
                    return DEFAULT_OUT_OF_SYNC_TIME;

                var registryValue = Convert.ToString(key.GetValue(OUT_OF_SYN_TIME));
                if (string.IsNullOrEmpty(registryValue))
                    return DEFAULT_OUT_OF_SYNC_TIME;

                int result;
                if (Int32.TryParse(registryValue, out result))
                {
                    // Twenty is the minimum. A stored 15 or 20 gives 20, and 30 gives 30.
                    if (result <= DEFAULT_OUT_OF_SYNC_TIME)
                    {
                        return DEFAULT_OUT_OF_SYNC_TIME;
                    }

                    return result;
                }
            }

            return DEFAULT_OUT_OF_SYNC_TIME;
        }

        /// <summary>
        /// Read from Registry value of redirection to testing server.
        /// </summary>
        /// <returns>Data about should be status of redirection to testing server.</returns>
        internal static bool TestServerRedirectionIsAtive()
        {
            string pathToFtaSubKey = GetPathToFtaSubKey;
            if (!string.IsNullOrEmpty(pathToFtaSubKey))
            {
                var key = Registry.CurrentUser.OpenSubKey(pathToFtaSubKey);
                if (key == null)
                    return false;

                var registryValue = Convert.ToString(key.GetValue(REDIRECT_TO_TESTING_SERVER));
                if (string.IsNullOrEmpty(registryValue))
                    return false;

                bool result;
                // Boolean.TryParse ignores case, unlike the other flags here. Both "True" and
                // "true" enable the redirection.
                if (Boolean.TryParse(registryValue, out result))
                {
                    if (!result)
                    {
                        return false;
                    }

                    return true;
                }
            }

            return false;
        }

        public static bool IsHttpLoggerEnabled()
        {
            string pathToFtaSubKey = GetPathToFtaSubKey;
            if (!string.IsNullOrEmpty(pathToFtaSubKey))
            {
                var key = Registry.CurrentUser.OpenSubKey(pathToFtaSubKey);
                if (key == null)
                    return false;

                var registryValue = Convert.ToString(key.GetValue(IS_HTTP_LOGGER_ACTIVE));
                if (string.IsNullOrEmpty(registryValue))
                    return false;
                
                // The logger is on only when the value is exactly "httpLogging". Any other text
                // counts as off.
                return registryValue.Equals("httpLogging");
            }

            return false;
        }
    }
}
