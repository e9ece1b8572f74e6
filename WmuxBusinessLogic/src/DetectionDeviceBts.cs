/*
 * Detects a Bts5K device. The connection stage maps converted types above 100 to transparent and
 * always moves to MacAddress. The MAC, agent version, optional sub-project and ODU set mode stages
 * follow, and OduSetMode ends detection. Only agent versions of 3065 and above get the sub-project
 * query; older ones are recorded as PMP. Stages this class does not handle fall through to the
 * base class.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;
    using WmuxDALImpl;

    internal class DetectionDeviceBts : DetectionDeviceBase
    {
        /// <summary>
        /// Lowest major*100+minor agent version that gets the sub-project query, e.g. major 30 and
        /// minor 65 give 3065.
        /// </summary>
        private const int PTP_SUPPORTED_AGENT_VERSION = 3065;
        internal DetectionDeviceBts(DetectionDataHolder dataHolder, string ipAddress)
            : base(dataHolder, ipAddress)
        {
            _mibDeviceType = MibDeviceTypes.Bts5K;
        }

        /// <summary>
        /// Exceptions here are logged and DetectionComplited is raised.
        /// </summary>
        public override void UpdateInternalData(GlobalConsts.eQueryStages eQueryStages, Dictionary<string, SNMPVariable> results)
        {
            try
            {
                switch (eQueryStages)
                {
                    case GlobalConsts.eQueryStages.MacAddress:
                        UpdateMacAddress(results);
                        break;
                    case GlobalConsts.eQueryStages.AgenVersion:
                        UpdateAgenVersion(results);
                        break;
                    case GlobalConsts.eQueryStages.SubprojectType:
                        UpdateSubProjectType(results);
                        break;
                    default:
                        base.UpdateInternalData(eQueryStages, results);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                DetectionComplited();
            }
        }

        protected override void UpdateOduSetMode(Dictionary<string, SNMPVariable> results)
        {

            // Odu300 is the default when the value is missing or unparsable; a parsed integer is
            // cast to the enum as is.
            DataHolder.OduSetMode = GlobalConsts.eOduSetModes.OSM_Odu300;

            int intVal;
            if (TryExtractIntVal(results, MibAttributes.OduSetMode + "0", out intVal))
            {
                DataHolder.OduSetMode = (GlobalConsts.eOduSetModes)intVal;
            }
    
            // OduSetMode is the last stage here, so detection ends with one of the two callbacks.
            if (m_settings.IsReadOnlyMode)
            {
                DetectionComplited();
            }
            else
            {
                SnmpRequestRequired = false;
                FinalRequest();
            }
        }

        protected override void UpdateMacAddress(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;
            if (TryExtractStringVal(results, MibAttributes.MacAddress + "1", out stringVal))
            {
                DataHolder.MACAddress = stringVal;
                DataHolder.EncryptedMACAddress = GlobalMethods.GetEncryptedString(DataHolder.MACAddress);
            }
            // Unlike the base version, the MAC is not the last stage here: agent version comes
            // next.
            QueryStage = GlobalConsts.eQueryStages.AgenVersion;
            SessionId = SessionId; 
        }

        protected override void UpdateConnectionType(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;
            string extractedResult = "-1";
            if (TryExtractStringVal(results, MibAttributes.ConnectionType + "0", out stringVal))
            {
                extractedResult = stringVal;
            }
            DataHolder.ConnectionType = GlobalMethods.ConvertConnectionValueToType(extractedResult);


            // Converted values above 100 are stored as CT_Transparent, with the current
            // community's number saved as ConnectionTypeCpeId; otherwise the id is 0. MacAddress
            // follows either way.
            if ((int)DataHolder.ConnectionType > 100)
            {
                m_settings.ConnectionTypeCpeId = (int)CommunityType;
                DataHolder.ConnectionType = GlobalConsts.eConnectionTypes.CT_Transparent;
            }
            else
            {
                m_settings.ConnectionTypeCpeId = 0;
            }

            QueryStage = GlobalConsts.eQueryStages.MacAddress;
            SessionId = SessionId;
        }

        private void UpdateAgenVersion(Dictionary<string, SNMPVariable> results)
        {
            int intVal;
            int mjVersion = 0;
            int mnVersion = 0;
            
            if (TryExtractIntVal(results, MibAttributes.MinorAgentversion + "0", out intVal))
            {
                mnVersion = intVal;
            }
            
            if (TryExtractIntVal(results, MibAttributes.MajorAgentVersion + "0", out intVal))
            {
                mjVersion = intVal;
            }

            // Missing parts count as 0. For example, major 30 and minor 64 give 3064, which is
            // below the threshold, and no version at all gives 0.
            int version = mjVersion * 100 + mnVersion;
            if (version >= PTP_SUPPORTED_AGENT_VERSION)// P10 We reached a version that support PTP sub projects.
            {
                QueryStage = GlobalConsts.eQueryStages.SubprojectType;
                CommunityType = GlobalConsts.eCommunityType.Read;
            }
            else// old agent version. In this case the sub project type is unknown and we won't query it
            {
                m_settings.SubProjectType = GlobalConsts.SubProjectTypes.PMP_ProjectType;
                QueryStage = GlobalConsts.eQueryStages.OduSetMode;
                SessionId = SessionId;
            }
        }

        private void UpdateSubProjectType(Dictionary<string, SNMPVariable> results)
        {
            int intVal;

            // Only 2 maps to PTP; any other value gives PMP, and a missing value leaves
            // SubProjectType as it was.
            if (TryExtractIntVal(results, MibAttributes.ActualConnectMode + "0", out intVal))// 1- PMP 2 - PTP
            {
                m_settings.SubProjectType = intVal == 2 ? GlobalConsts.SubProjectTypes.PTP_ProjectType : GlobalConsts.SubProjectTypes.PMP_ProjectType;
            }

            QueryStage = GlobalConsts.eQueryStages.OduSetMode;
            SessionId = SessionId;
        }
    }
}
