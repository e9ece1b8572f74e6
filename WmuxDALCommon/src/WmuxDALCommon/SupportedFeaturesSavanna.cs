/*
 * Supplies the Savanna feature table, where agent versions 101, 201, 301 and 401 map to the
 * cumulative masks 1, 3, 7 and 15. GetLastSupportedVersion lets the base class cap reported
 * versions: it gives the highest listed version for a major, or 401 for a major above every listed
 * one. eSupportedFeaturesSav exposes the single bit that each step adds, for testing against
 * SupportedMask.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// Wmuxsupported features Savanna.
    /// </summary>

    public class SupportedFeaturesSavanna : SupportedFeaturesBase
    {
        #region Bitmask available values

        /// <summary>
        /// Each member is a difference between cumulative masks, for example Supported_6_2_5_1 = 7
        /// - 3 = 4. eNotSupported is 16, a bit outside the full mask 15.
        /// </summary>
        public enum eSupportedFeaturesSav : long
        {
            Supported_6_2_1 = eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_1,
            Supported_6_2_5 = eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_2 - eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_1,
            Supported_6_2_5_1 = eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_3 - eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_2,
            Supported_6_2_5_2 = eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_4 - eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_3,

            //must be the MAX bitmask value
            eNotSupported = eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_4 + 1
        }

        #endregion

        #region Agent versions

        /// <summary>
        /// Enum.GetValues returns these in ascending order, so GetLastSupportedVersion treats the
        /// last element as the highest.
        /// </summary>
        protected enum eSNMPAgentVersionsSav
        {
            //major version must appear as first digit (after multiplication by base value 100
            eAgentVersion_1 = 101,
            eAgentVersion_2 = 201,
            eAgentVersion_3 = 301,
            eAgentVersion_4 = 401
        }

    #endregion

        #region Bitmask values

        /// <summary>
        /// Cumulative: each value adds the next power of two, giving 1, 3, 7 and 15.
        /// </summary>
        protected enum eSupportedFeaturesBitmaskValuesSav : long
        {
            eSupportedFeaturesBitmaskValue_1 = 1,//Supported feature 1
            eSupportedFeaturesBitmaskValue_2 = eSupportedFeaturesBitmaskValue_1 + 2, //Supported features 1,2
            eSupportedFeaturesBitmaskValue_3 = eSupportedFeaturesBitmaskValue_2 + 4, //Supported features 1,2,3
            eSupportedFeaturesBitmaskValue_4 = eSupportedFeaturesBitmaskValue_3 + 8, //Supported features 1,2,3,4
        }

        #endregion

        /// <summary>
        /// Example: major 3 starts lastVer at 300, and 301 replaces it; major 9 gives 401, since
        /// 401/100 is 4, below 9. A major with no listed version returns major*100.
        /// </summary>
        protected override int GetLastSupportedVersion(int majorAgentVersion)
        {
            try
            {
                int lastVer = majorAgentVersion * 100;

                Array versionArray = Enum.GetValues(typeof(eSNMPAgentVersionsSav));

                int arrSize = versionArray.Length;

                /*check for the case that new version that logs are received for 
                 * does not exist in the configured agent versions and is higher the last one*/

                if (Convert.ToInt32(versionArray.GetValue(arrSize - 1)) /
                    MAJOR_AGENT_VERSION_MULT < majorAgentVersion)
                {
                    return Convert.ToInt32(versionArray.GetValue(arrSize - 1));
                }

                //all other cases
                foreach (eSNMPAgentVersionsSav val in versionArray)
                {
                    int arrItem = Convert.ToInt32(val);
                    if (arrItem /
                        MAJOR_AGENT_VERSION_MULT == majorAgentVersion && arrItem > lastVer)
                    {
                        lastVer = arrItem;
                    }
                }
                return lastVer;
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Returning 0 makes any positive agent version exceed it, so the base class caps
                // it to 0, finds no such key and sets ReleaseNotSupported.
                return 0;
            }
        }

        /// <summary>
        /// Clears an existing table before refilling it, so repeated calls avoid SortedList.Add's
        /// duplicate-key exception.
        /// </summary>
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
                _supportedFeaturesTable.Add((int)eSNMPAgentVersionsSav.eAgentVersion_1,
                                            (long)eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_1);

                _supportedFeaturesTable.Add((int)eSNMPAgentVersionsSav.eAgentVersion_2,
                                            (long)eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_2);

                _supportedFeaturesTable.Add((int)eSNMPAgentVersionsSav.eAgentVersion_3,
                                            (long)eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_3);

                _supportedFeaturesTable.Add((int)eSNMPAgentVersionsSav.eAgentVersion_4,
                                            (long)eSupportedFeaturesBitmaskValuesSav.eSupportedFeaturesBitmaskValue_4);
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
