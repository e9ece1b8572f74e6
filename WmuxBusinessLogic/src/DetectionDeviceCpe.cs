/*
 * Detects a CPE device through the same stage handlers. The connection stage treats converted
 * values above 100 as transparent, and a transparent link reads the remote static IP from the CPE
 * before the MAC stage. Agent version, direct link state and a general cookie then decide the
 * sub-project type and whether the SubprojectType stage runs. OduSetMode ends detection through
 * one of the two callbacks.
 */
namespace WmuxBusinessLogic
{
    using System;
    using System.Collections.Generic;
    using System.Net;
    using WmuxCommonCS;
    using static WmuxCommonCS.BLConsts;
    using WmuxDALCommon;
    using WmuxDALIntefaces;
    using WmuxDALImpl;

    internal class DetectionDeviceCpe : DetectionDeviceBase
    {
        /// <summary>
        /// Same threshold as the Bts detector; here the direct link must also be reported as not
        /// LS_DOWN.
        /// </summary>
        private const int PTP_SUPPORTED_AGENT_VERSION = 3065;

        public DetectionDeviceCpe(DetectionDataHolder dataHolder, string ipAddress)
            : base(dataHolder, ipAddress)
        {
            _mibDeviceType = MibDeviceTypes.Cpe;
        }

        /// <summary>
        /// The base switch runs first and handles Connection, BroadcastIp, MacAddress and
        /// OduSetMode through this class's overrides; the switch below adds the CPE-only stages.
        /// Both switch on the stage passed in, so a stage change made by the base call does not
        /// redirect this one.
        /// </summary>
        public override void UpdateInternalData(GlobalConsts.eQueryStages eQueryStages, Dictionary<string, SNMPVariable> results)
        {
            try
            {
                base.UpdateInternalData(eQueryStages, results);
                switch (eQueryStages)
                {
                    case GlobalConsts.eQueryStages.MacAddress:
                        UpdateMacAddress(results);
                        break;
                    case GlobalConsts.eQueryStages.CpeRemoteStaticIp:
                        UpdateIpAddressFromCpe(results);
                        break;
                    case GlobalConsts.eQueryStages.AgenVersion:
                        UpdateAgenVersion(results);
                        break;
                    case GlobalConsts.eQueryStages.SubprojectType:
                        UpdateSubProjectType(results);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                DetectionComplited();
            }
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

            // Values above 100 are stored as CT_Transparent, with the current community's number
            // saved as ConnectionTypeCpeId, so they always take the CpeRemoteStaticIp path.
            if ((int)DataHolder.ConnectionType > 100)
            {
                m_settings.ConnectionTypeCpeId = (int)CommunityType;
                DataHolder.ConnectionType = GlobalConsts.eConnectionTypes.CT_Transparent;
            }
            else
            {
                m_settings.ConnectionTypeCpeId = 0;
            }

            if (DataHolder.ConnectionType == GlobalConsts.eConnectionTypes.CT_Transparent)
            {
                //If we are not connected through the CPE broadcast not needed just query the link
                //to obtain the actual ip address.
                QueryStage = GlobalConsts.eQueryStages.CpeRemoteStaticIp;
                SessionId = SessionId;
                CommunityType = GlobalConsts.eCommunityType.Read;
            }
            else
            {
                QueryStage = GlobalConsts.eQueryStages.MacAddress;
                SessionId = SessionId;
            }  
        }

        /// <summary>
        /// Expects a comma-separated value whose second field is the address in hex. The hex is
        /// read as a 64-bit number, and its decimal text is parsed as IPv4, e.g. "x,C0A80101" gives
        /// 3232235777 and then 192.168.1.1.
        /// </summary>
        private void UpdateIpAddressFromCpe(Dictionary<string, SNMPVariable> results)
        {
            string stringVal;
            if (TryExtractStringVal(results, MibAttributes.CpeRemoteStaticComp + "0", out stringVal))
            {
                var valuesDelimiter = new[] { ',' };
                var valueStrings = stringVal.Split(valuesDelimiter);
                if (valueStrings.Length >= 2 && !string.IsNullOrEmpty(valueStrings[1]))
                {
                    IPAddress ipadd;
                    long nRemoteIp = -1;
                    //try convert!!!
                    try 
                    { 
                        // If the hex conversion throws, nRemoteIp stays -1, whose text does not
                        // parse as an address, so LocalOduIpAddress is left unchanged.
                        nRemoteIp = Convert.ToInt64(valueStrings[1], 16);
                    }
                    catch (Exception)
                    { 
                        ErrorLogger.addToLog("Parsing error", "ProjectDetector::UpdateIpAddres", LogLevel.Level_3);
                    }
                    if (IPAddress.TryParse(nRemoteIp.ToString(), out ipadd))
                    {
                        DataHolder.LocalOduIpAddress = ipadd.ToString();
                    }
                }
            }
            // The next stage is MacAddress with the Read community, whether or not an address was
            // found.
            QueryStage = GlobalConsts.eQueryStages.MacAddress;
            CommunityType = GlobalConsts.eCommunityType.Read;
        }

        protected override void UpdateOduSetMode(Dictionary<string, SNMPVariable> results)
        {
            // Odu300 is the fallback; a parsed integer is cast to the enum as is, and this final
            // stage ends detection.
            DataHolder.OduSetMode = GlobalConsts.eOduSetModes.OSM_Odu300;
            int intVal;
            if (TryExtractIntVal(results, MibAttributes.OduSetMode + "0", out intVal))
            {
                DataHolder.OduSetMode = (GlobalConsts.eOduSetModes)intVal;
            }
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
            // Agent version follows the MAC here rather than detection ending.
            QueryStage = GlobalConsts.eQueryStages.AgenVersion;
            SessionId = SessionId; 
        }

        private void UpdateAgenVersion(Dictionary<string, SNMPVariable> results)
        {
            int intVal;
            string uintValStr = string.Empty;
            int mjVersion = 0;
            int mnVersion = 0;
            var cookie = new GeneralCookie5K();
            // The link counts as down when its state is not reported, which rules out the
            // SubprojectType stage.
            eCpeStates linkDirectStates = eCpeStates.LS_DOWN;

            if (TryExtractIntVal(results, MibAttributes.MinorAgentversion + "0", out intVal))
            {
                mnVersion = intVal;
            }

            if (TryExtractIntVal(results, MibAttributes.MajorAgentVersion + "0", out intVal))
            {
                mjVersion = intVal;
            }

            if (TryExtractIntVal(results, MibAttributes.CpeLinkStateDirect + "0", out intVal))
            {
                linkDirectStates = (eCpeStates)intVal;
            }

            // The cookie decides the provisional sub-project type: a value accepted by
            // cookie.Update supplies it, while a missing, empty or rejected cookie gives PMP.
            if (TryExtractStringVal(results, MibAttributes.GeneralCookie + "0", out uintValStr))
            {
                if (cookie.Update(uintValStr))
                    m_settings.SubProjectType = cookie.SubProjectType;
                else// This means old fw version with cookie implementation that is not valid
                    m_settings.SubProjectType = GlobalConsts.SubProjectTypes.PMP_ProjectType;
            }
            else
                m_settings.SubProjectType = GlobalConsts.SubProjectTypes.PMP_ProjectType;

            int version = mjVersion * 100 + mnVersion;
            // Both conditions are needed for the SubprojectType query. For example, version 3070
            // with the link down goes to OduSetMode and keeps the cookie's type.
            if (version >= PTP_SUPPORTED_AGENT_VERSION && linkDirectStates != eCpeStates.LS_DOWN)// P10
            {
                QueryStage = GlobalConsts.eQueryStages.SubprojectType;
                CommunityType = GlobalConsts.eCommunityType.Read;
            }
            else// old agent version. In this case the sub project type is unknown and we won't query it
            {
                QueryStage = GlobalConsts.eQueryStages.OduSetMode;
                SessionId = SessionId;
            }
        }

        private void UpdateSubProjectType(Dictionary<string, SNMPVariable> results)
        {
            int intVal;

            // A reported 2 gives PTP_CpeProjectType, unlike the Bts detector's PTP_ProjectType;
            // other values give PMP, and a missing value keeps the cookie-based type.
            if (TryExtractIntVal(results, MibAttributes.ActualConnectMode + "0", out intVal))//1- PMP 2 - PTP
            {
                m_settings.SubProjectType = intVal == 2 ? GlobalConsts.SubProjectTypes.PTP_CpeProjectType : GlobalConsts.SubProjectTypes.PMP_ProjectType;
            }
            QueryStage = GlobalConsts.eQueryStages.OduSetMode;
            SessionId = SessionId;

        }
    }
}
