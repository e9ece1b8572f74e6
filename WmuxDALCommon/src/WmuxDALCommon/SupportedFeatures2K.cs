using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Wmuxsupported features 2K.
    /// </summary>

    public class SupportedFeatures2K : SupportedFeaturesBase
    {
        #region Bitmask available values

        /// <summary>
        /// Unlike the Savanna class, this enum holds a mask, not agent versions;
        /// GetLastSupportedVersion reads eSNMPAgentVersions2K instead.
        /// </summary>
        public enum eSupportedFeatures2K : long
        {
            //Supported version for releases 1759-#
            SupportedBase = eSupportedFeaturesBitmaskValues2K.eSupportedFeaturesBitmaskValue_2085
        }

        #endregion

        #region Agent versions

        protected enum eSNMPAgentVersions2K
        {
            //Supported version for releases 1759-#
            // major version must appear as first digit (after multiplication by base value 100
            eAgentVersion_2085 = 2085
        }

        #endregion

        #region Bitmask values

        protected enum eSupportedFeaturesBitmaskValues2K : long
        {
            eSupportedFeaturesBitmaskValue_2085 = 1 //Supported feature 1
        }

        #endregion

        /// <summary>
        /// Reads eSNMPAgentVersions2K, whose values are the agent versions keyed in the table.
        /// </summary>
        protected override int GetLastSupportedVersion(int majorAgentVersion)
        {
            try
            {
                int lastVer = majorAgentVersion * 100;

                // This yields the agent versions, matching the table's keys.
                Array versionArray = Enum.GetValues(typeof(eSNMPAgentVersions2K));

                int arrSize = versionArray.Length;

                /*check for the case that new version that logs are received for 
                 * does not exist in the configured agent versions and is higher the last one*/
                if (Convert.ToInt32(versionArray.GetValue(arrSize - 1)) /
                    100 < majorAgentVersion)
                {
                    return Convert.ToInt32(versionArray.GetValue(arrSize - 1));
                }

                //all other cases
                foreach (eSNMPAgentVersions2K val in versionArray)
                {
                    int arrItem = Convert.ToInt32(val);
                    if (arrItem/
                        100 == majorAgentVersion && arrItem > lastVer)
                    {
                        lastVer = arrItem;
                    }
                }
                return lastVer;
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        protected override void InitSupportedFeaturesTable()
        {
            try
            {
                if (_supportedFeaturesTable == null)
                {
                    _supportedFeaturesTable = new SortedList<int, long>();
                }

                else
                {
                    _supportedFeaturesTable.Clear();
                }
                // The table's only key is 2085, i.e. major 20, minor 85.
                _supportedFeaturesTable.Add((int)eSNMPAgentVersions2K.eAgentVersion_2085,
                                            (long)eSupportedFeaturesBitmaskValues2K.eSupportedFeaturesBitmaskValue_2085);
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
