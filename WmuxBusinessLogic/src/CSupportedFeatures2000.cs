using System;
using System.Collections.Generic;
using System.Linq;

using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    //draft class for 2000 FW features.
  
    public class CSupportedFeatures2000 : CSupportedFeaturesObj
    {
        bool m_disposed;

        protected override void InitSupportedFeaturesTable()
        {
            try
            {
                // The table is reused and cleared instead of replaced, so a second call does not
                // fail on duplicate keys.
                if (m_supportedFeaturesTable == null)
                {//initialize the supported feature table
                    m_supportedFeaturesTable = new SortedList<int, long>();
                }
                else
                {//clear the table.
                    m_supportedFeaturesTable.Clear();
                }

                // Keys are 2010 to 2097, so the major number from the divide by 100 is 20 for
                // every entry.
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_1_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_1_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_1_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_1_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_2_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_2_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_3_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_3_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_4_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_4_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_4_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_4_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_5_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_5_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_5_1, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_5_1);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_5_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_5_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_6_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_6_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_6_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_6_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_7_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_7_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_8_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_8_0);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_8_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_8_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_9_0, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_9_0);
                                // Every key must be distinct, or Add throws and the catch leaves
                                // the table holding only the entries before it.
                                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_9_5, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_9_5);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_9_6, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_9_6);
                m_supportedFeaturesTable.Add((int)eSNMPAgentVersions.eAgentVersion_2_0_9_7, (long)eSupportedFeaturesBitmaskValues.eSupportedFeaturesBitmaskValue_2_0_9_7);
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
                // GetValues sorts by value, so the last element is 2097.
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
                    // The cast to int keeps only the low 32 bits; every feature value fits in
                    // them.
                    returnValue = Convert.ToBoolean(m_supportedMask & (int)p_featureToCheck);                             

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

        public CSupportedFeatures2000():base()
        {
           
        }

        /// <summary>
        /// this enum holds the SNMP agent versions for 2000 FW
        /// an enum value represents a supporte agent version formated as MMMmmi,
        /// meaning major version as 3 digit, minor version as 2 digit and build number as 1 digit
        /// </summary>
        private enum eSNMPAgentVersions
        {
            eAgentVersion_2_0_1_0 = 2010,
            eAgentVersion_2_0_1_5 = 2015,
            eAgentVersion_2_0_2_0 = 2020,
            eAgentVersion_2_0_3_0 = 2030,
            eAgentVersion_2_0_4_0 = 2040,
            eAgentVersion_2_0_4_5 = 2045,
            eAgentVersion_2_0_5_0 = 2050,
            eAgentVersion_2_0_5_1 = 2051,
            eAgentVersion_2_0_5_5 = 2055,
            eAgentVersion_2_0_6_0 = 2060,
            eAgentVersion_2_0_6_5 = 2065,
            eAgentVersion_2_0_7_0 = 2070,
            eAgentVersion_2_0_8_0 = 2080,
            eAgentVersion_2_0_8_5 = 2085,
            eAgentVersion_2_0_9_0 = 2090,
            eAgentVersion_2_0_9_5 = 2095,
            eAgentVersion_2_0_9_6 = 2096,
            eAgentVersion_2_0_9_7 = 2097
        }


        /// <summary>
        /// this enum holds the supported features for 2000 FW
        /// an enum value represents the feature mask for a specific feature
        /// the value of the bitmasks are copied from the SNMP Manual Rev2.2.11
        /// 
        /// The a feature supported by a higher version of the SNMP agent should be added to an additional bitmask value(see eSupportedFeaturesBitmaskValues)
        /// </summary>
         internal enum eSupportedFeatures : long
        {
            eBase2000Supported = 0x0001,
            eTDM2000Supported = 0x0002,
            eSfpSupported = 0x0004,
            eComboProducts = 0x0004,
            eFccProducts = 0x0004,
            eHistoryEventsSupported = 0x0004,
            eSpectrumSupported = 0x0008,
            eHSSSupported = 0x0008,
            eOPOSupported = 0x0008,
            eDiversitySupported = 0x0008,
            eFrameFillMode = 0x0008,
            eAtddSupported = 0x0010,
            eAccUasSupported = 0x0020,
            eCbw40Supported = 0x0040,
            eTelnetSupported = 0x0080,
            eRingProtectionSupported = 0x00100,
            eQoSSupported = 0x00100,
            eCPUIDSupported = 0x00100,
            eEnchance5MHz = 0x00200,
            eGbeSupported = 0x400,
            eTdmLineInterface = 0x00800,
            ePortConnection = 0x01000,
            eVlanMembership = 0x01000,
            eSyncLossThreshold = 0x02000,
            eHssOverTheEthernet = 0x4000,
            eBackUpRestoreRestriction = 0x8000,
            eFalseRadarMitigation = 0x00010000,
            eFalseRadarMitigationDisable = 0x00020000,
            eNotSupported = 0x00040000//makes sure that the flags are not equal each other(if eNotSupported would be set to 0)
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
            eSupportedFeaturesBitmaskValue_2_0_1_0 = (long)eSupportedFeatures.eBase2000Supported,
            eSupportedFeaturesBitmaskValue_2_0_1_5 = eSupportedFeaturesBitmaskValue_2_0_1_0 | (long)eSupportedFeatures.eTDM2000Supported,
            eSupportedFeaturesBitmaskValue_2_0_2_0 = eSupportedFeaturesBitmaskValue_2_0_1_5 | (long)eSupportedFeatures.eSfpSupported, //also  eComboProducts,eFccProducts  
            eSupportedFeaturesBitmaskValue_2_0_3_0 = eSupportedFeaturesBitmaskValue_2_0_2_0 | (long)eSupportedFeatures.eHSSSupported, //also eOPOSupported, eDiversitySupported,eFrameFillMode, eSpectrumSupported
            eSupportedFeaturesBitmaskValue_2_0_4_0 = eSupportedFeaturesBitmaskValue_2_0_3_0 | (long)eSupportedFeatures.eAtddSupported,
            eSupportedFeaturesBitmaskValue_2_0_4_5 = eSupportedFeaturesBitmaskValue_2_0_4_0 | (long)eSupportedFeatures.eAccUasSupported,
            eSupportedFeaturesBitmaskValue_2_0_5_0 = eSupportedFeaturesBitmaskValue_2_0_4_5 | (long)eSupportedFeatures.eCbw40Supported,
            eSupportedFeaturesBitmaskValue_2_0_5_1 = eSupportedFeaturesBitmaskValue_2_0_5_0 | (long)eSupportedFeatures.eTelnetSupported,
            eSupportedFeaturesBitmaskValue_2_0_5_5 = eSupportedFeaturesBitmaskValue_2_0_5_1 | (long)eSupportedFeatures.eRingProtectionSupported, //also eQoSSupported,eCPUIDSupported
            eSupportedFeaturesBitmaskValue_2_0_6_0 = eSupportedFeaturesBitmaskValue_2_0_5_5 | (long)eSupportedFeatures.eEnchance5MHz,
            eSupportedFeaturesBitmaskValue_2_0_6_5 = eSupportedFeaturesBitmaskValue_2_0_6_0 | (long)eSupportedFeatures.eGbeSupported,
            eSupportedFeaturesBitmaskValue_2_0_7_0 = eSupportedFeaturesBitmaskValue_2_0_6_5 | (long)eSupportedFeatures.eTdmLineInterface,
            eSupportedFeaturesBitmaskValue_2_0_8_0 = eSupportedFeaturesBitmaskValue_2_0_7_0 | (long)eSupportedFeatures.ePortConnection,//also eVlanMembership
            eSupportedFeaturesBitmaskValue_2_0_8_5 = eSupportedFeaturesBitmaskValue_2_0_8_0 | (long)eSupportedFeatures.eSyncLossThreshold,
            eSupportedFeaturesBitmaskValue_2_0_9_0 = eSupportedFeaturesBitmaskValue_2_0_8_5 | (long)eSupportedFeatures.eHssOverTheEthernet,
            eSupportedFeaturesBitmaskValue_2_0_9_5 = eSupportedFeaturesBitmaskValue_2_0_9_0 | (long)eSupportedFeatures.eBackUpRestoreRestriction,
            eSupportedFeaturesBitmaskValue_2_0_9_6 = eSupportedFeaturesBitmaskValue_2_0_9_5 | (long)eSupportedFeatures.eFalseRadarMitigation,
            eSupportedFeaturesBitmaskValue_2_0_9_7 = eSupportedFeaturesBitmaskValue_2_0_9_6 | (long)eSupportedFeatures.eFalseRadarMitigationDisable
        }
    }
}
