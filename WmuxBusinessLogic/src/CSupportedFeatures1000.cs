using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;


namespace WmuxBusinessLogic
{
    //draft class for 1000 FW features.
    public class CSupportedFeatures1000 : CSupportedFeaturesObj
    {
        bool m_disposed;

        public CSupportedFeatures1000() : base()
        {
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
                    // Set only after the base call returns, so if the base throws, a later Dispose
                    // retries it.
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
                // A new list replaces any earlier table, so calling this again does not hit
                // duplicate-key errors from Add.
                m_supportedFeaturesTable = new SortedList<int, long>();
                // Keys are the version numbers, for example 605 for 6.5; the SortedList keeps them
                // in ascending order whatever the insertion order.
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_6, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_6);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_7, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_7);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_9, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_9);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_10, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_10);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_6_20, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_6_20);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_7_10, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_7_10);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_7_50, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_7_50);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_7_70, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_7_70);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_7_90, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_7_90);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_7_95, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_7_95);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_8_1, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_8_1);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_8_2, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_8_2);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_8_3, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_8_3);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_1, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_1);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_2, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_2);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_4, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_4);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_5);
                // Adding a version needs a matching entry in both private enums, or this line will
                // not compile.
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_9_6, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_9_6);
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
                // Enum.GetValues returns values sorted by numeric value, so the last element is
                // the highest version.
                if (Convert.ToInt32(eSNMPAgentVersionsValues.GetValue(eSNMPAgentVersionsValues.Length - 1)) / 100 < p_majorSNMPAgentVersion)
                {//meaning p_majorSNMPAgentVersion is higher than the highest supported version
                    return Convert.ToInt32(eSNMPAgentVersionsValues.GetValue(eSNMPAgentVersionsValues.Length - 1));
                }
                else
                {
                    // The loop keeps the maximum value, so it does not depend on the order of the
                    // values.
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
                // 0 on failure matches no version in the table.
                return 0;
            }
        }

        /// this function if m_supportedMask supports p_featureToCheck and returns true, else it returns false.
        internal bool IsFeatureSupported(eSupportedFeatures p_featureToCheck)
        {
            bool returnValue = false;
            try
            {
                // Several features share one bit, so they are always reported together, for
                // example eIPConfigureSupported and eHSSP2Supported on 0x0040.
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
        /// this enum holds the supported features defined for 1000 FW manual v2.4.5
        /// the values represent the faeture mask, i.e. feature iodentifier as taken from the manual.
        /// </summary>
        internal enum eSupportedFeatures : long
        {
            eARASupported = 0x0001,
            eForwardsCompatibilitySupported = 0x0002,
            eTDMBackupSupported = 0x0004,
            eHSSSupported = 0x0008,
            eMIRSupported = 0x0010,
            /// <summary>
            /// Bit 0x0020 is skipped here, yet the 6.20 mask 0x3F includes it.
            /// </summary>
            eIPConfigureSupported = 0x0040,
            eHSSP2Supported = 0x0040,
            eBRSSupported = 0x0080,
            eTDMJBSupported = 0x0080,
            eVLANSupported = 0x0080,
            eLinkLockSupported = 0x0100,
            eAntennaGainSupported = 0x0200,
            eChangesCounterSupported = 0x0200,
            eCentralFrequencySupported = 0x0400,
            eTDMTypeSupported = 0x0800,
            eIduDetectionModeSupported = 0x1000,
            eSFPSupported = 0x1000,
            eOPOSupported = 0x1000,
            eHistoryEventsSupported = 0x1000,
            eVSAccessSupported = 0x2000,
            eCascadedSupported = 0x2000,
            eComboSupported = 0x2000,
            eNewRfpSupported = 0x4000,
            eSerialNumberSupported = 0x4000,
            eComboFreqBandIdSupported = 0x8000,
            eVLANTaggingSupported = 0x00010000,
            eRingProtectionSupported = 0x00020000,
            eTelnetSupported = 0x00020000,
            eCPUId = 0x00020000,
            eGbeSupported = 0x00040000,
            /// <summary>
            /// eNotSupported uses a bit above the 9.6 mask 0x7FFFF, so it never tests as supported.
            /// </summary>
            eNotSupported = 0x00080000//makes sure that the flags are not equal each other(if eNotSupported would be set to 0)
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
            eSupportedFeaturesBitmaskValue_6_5 = 0x00000001,
            eSupportedFeaturesBitmaskValue_6_6 = 0x00000003,
            eSupportedFeaturesBitmaskValue_6_7 = 0x00000007,
            eSupportedFeaturesBitmaskValue_6_9 = 0x0000000F,
            eSupportedFeaturesBitmaskValue_6_10 = 0x0000001F,
            eSupportedFeaturesBitmaskValue_6_20 = 0x0000003F,
            eSupportedFeaturesBitmaskValue_7_10 = 0x0000007F,
            eSupportedFeaturesBitmaskValue_7_50 = 0x000000FF,
            eSupportedFeaturesBitmaskValue_7_70 = 0x000001FF,
            eSupportedFeaturesBitmaskValue_7_90 = 0x000003FF,
            eSupportedFeaturesBitmaskValue_7_95 = 0x000007FF,
            eSupportedFeaturesBitmaskValue_8_1 = 0x00000FFF,
            eSupportedFeaturesBitmaskValue_8_2 = 0x00001FFF,
            eSupportedFeaturesBitmaskValue_8_3 = 0x00003FFF,
            eSupportedFeaturesBitmaskValue_9_1 = 0x00007FFF,
            eSupportedFeaturesBitmaskValue_9_2 = 0x0000FFFF,
            eSupportedFeaturesBitmaskValue_9_4 = 0x0001FFFF,
            eSupportedFeaturesBitmaskValue_9_5 = 0x0003FFFF,
            eSupportedFeaturesBitmaskValue_9_6 = 0x0007FFFF
        }

        /// <summary>
        /// this enum holds the SNMP agent versions for 1000 FW
        /// an enum value represents a supporte agent version formated as MMMmmi,
        /// meaning major version as 3 digit, minor version as 2 digit and build number as 1 digit
        /// </summary>
        private enum eSNMPAgentVersions
        {
            eAgentVersion_6_5 = 605,
            eAgentVersion_6_6 = 606,
            eAgentVersion_6_7 = 607,
            eAgentVersion_6_9 = 609,
            eAgentVersion_6_10 = 610,
            eAgentVersion_6_20 = 620,
            eAgentVersion_7_10 = 710,
            eAgentVersion_7_50 = 750,
            eAgentVersion_7_70 = 770,
            eAgentVersion_7_90 = 790,
            eAgentVersion_7_95 = 795,
            eAgentVersion_8_1 = 801,
            eAgentVersion_8_2 = 802,
            eAgentVersion_8_3 = 803,
            eAgentVersion_9_1 = 901,
            eAgentVersion_9_2 = 902,
            eAgentVersion_9_4 = 904,
            eAgentVersion_9_5 = 905,
            eAgentVersion_9_6 = 906
        }

    }
}
