using System;
using System.Collections.Generic;
using System.Linq;

using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;


namespace WmuxBusinessLogic
{
    /// <summary>
    /// Version table for the GSS line, with a single version and a single feature.
    /// </summary>
    public class CSupportedFeaturesGSS : CSupportedFeaturesObj
    {
        bool m_disposed;

        public CSupportedFeaturesGSS() : base()
        {
        }

        /// this function if m_supportedMask supports p_featureToCheck and returns true, else it returns false.
        internal bool IsFeatureSupported(eSupportedFeatures p_featureToCheck)
        {
            bool returnValue = false;
            try
            {
                if (Convert.ToBoolean(m_supportedMask & (int)p_featureToCheck))
                {//meaning the feature is supported by the current AgentVersion
                    returnValue = true;

                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// The m_disposed guard makes repeated Dispose calls reach the base class only once.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    // Call base class implementation.
                    base.Dispose(disposing);
                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }


        /// <summary>
        /// initializes the supported features table
        /// </summary>
        protected override void InitSupportedFeaturesTable()
        {
            try
            {
                // A new list replaces any earlier table, so calling this again does not add a
                // duplicate key.
                m_supportedFeaturesTable = new SortedList<int, long>();
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_5,
                                             (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_5);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }


        /// <summary>
        /// returns the last SNMP agent version with the same major version as p_majorSNMPAgentVersion. 
        /// if p_majorSNMPAgentVersion is higher than all supported versions,
        /// the highest(last) supported version will be returned
        /// </summary>
        /// <param name="p_majorSNMPAgentVersion"></param>
        /// <returns></returns>
        public override int GetLastSupportedVersion(int p_majorSNMPAgentVersion)
        {
            try
            {
                //init the return version, to be the first supported version supporting the same major version as p_majorSNMPAgentVersion
                int returnValue = (p_majorSNMPAgentVersion * 100);

                //foreach hecks the element in its order of insertion
                Array eSNMPAgentVersionsValues = Enum.GetValues(typeof(eSNMPAgentVersions));
                if (Convert.ToInt32(eSNMPAgentVersionsValues.GetValue(eSNMPAgentVersionsValues.Length - 1)) / 100 < p_majorSNMPAgentVersion)
                {//meaning p_majorSNMPAgentVersion is higher than the highest supported version
                    return Convert.ToInt32(eSNMPAgentVersionsValues.GetValue(eSNMPAgentVersionsValues.Length - 1));
                }
                else
                {
                    foreach (eSNMPAgentVersions testElement in eSNMPAgentVersionsValues)
                    {
                        //checking the versions belong to the same major
                        if ((Convert.ToInt32(testElement) / 100 == p_majorSNMPAgentVersion) &&
                             (Convert.ToInt32(testElement) > returnValue))
                        {
                            returnValue = Convert.ToInt32(testElement);
                        }
                    }
                }
                return returnValue;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// this enum holds the supported features defined for GSS 1.45
        /// the values represent the faeture mask, i.e. feature iodentifier as taken from the manual.
        /// </summary>
        internal enum eSupportedFeatures : long
        {
            eBaseGSSSupported = 0x0001,
            /// <summary>
            /// 0x03 includes bit 0x01, so it tests as supported wherever eBaseGSSSupported does.
            /// </summary>
            eNotSupported = 0x03//makes sure that the flags are not equal each other(if eNotSupported would be set to 0)
        }

        /// <summary>
        /// this enum holds the bitmask value to keep compatible with each SNMP agent version. 
        /// the list should contain all the combinations of newly added features, as
        /// the m_supportedMask value is set to the needed bitmask value.
        /// 
        /// the eSupportedFeaturesBitmaskValue_X_Y means that all features with a value equal or lower than eSupportedFeaturesBitmaskValue_X_Y are supported by the version X.Y
        /// </summary>
        private enum eSupportedFeaturesBitmaskValues : long
        {
            /// <summary>
            /// Version 9.5 supports only the base feature, mask 0x1.
            /// </summary>
            eSupportedFeaturesBitmaskValue_9_5 = (long)eSupportedFeatures.eBaseGSSSupported
        }

        /// <summary>
        /// this enum holds the SNMP agent versions for GSS 1.45
        /// an enum value represents a supporte agent version formated as MMMmmi,
        /// meaning major version as 3 digit, minor version as 2 digit and build number as 1 digit
        /// </summary>
        private enum eSNMPAgentVersions
        {
            /// <summary>
            /// Value is major * 100 + minor, so 905 maps to major 9.
            /// </summary>
            eAgentVersion_9_5 = 905
        }

    }
}
