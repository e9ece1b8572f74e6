/*
 * Builds the attribute set for the EQS_ChangesCounterBtsWizard stage and registers it in the
 * shared per-stage dictionary. It follows the same guard, build, filter and add sequence as the
 * other TypeQueryBase subclasses here. The list is broader than the BTS wizard one: several
 * entries also target Gsu, Isu or Osu devices, two index lists are used, and some entries carry a
 * SupportedToMask value or start deactivated. GetFilteredAttributes reduces the list into the
 * inherited _attributes field. The stage key is added only when that result has at least one
 * entry.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Several fourth-argument literals here, such as 2147483648, 274877906944 and 17592186044416,
    /// lie above the signed 32-bit range. The constructors used must therefore take that value as a
    /// wider type, and narrowing that parameter would stop this list from compiling.
    /// </summary>
    public class ChangesCounterBtsQuery : TypeQueryBase
    {
        /// <summary>
        /// Returns at once when the stage key already exists, because Dictionary.Add would throw an
        /// ArgumentException on a second insertion of EQS_ChangesCounterBtsWizard. Callers can
        /// therefore invoke FillQuery on every pass without checking first.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // if this query been initialized already
            if (queries.ContainsKey(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard))
                return;

            // index1 holds "0" and is shared by every entry except the two trap destination
            // entries.
            List<string> index1 = new List<string>(1) { "0" };
            // index2 holds "1" and is used only by TrapDestination and TrapDestinationIPv6. Those
            // two are queried at index "1", while everything else uses "0".
            List<string> index2 = new List<string>(1) { "1" };

            // The IPv4 addressing entries, SysName and SysLocation target BtsPtp | BtsSector | Gsu
            // | Isu. Their IPv6 counterparts use SwFeature.IPv6 with 32768, and the HSS sync
            // protocol and domain entries target only Gsu | Isu. WiFiPowerMode and the three
            // SrvSync entries start with Activated false. AvailTimeSlots and AvailTimeSlotsUp get
            // SupportedToMask 0x80000000. ManagerIp appears twice through the overload that takes
            // a List<SwFeature> before the device flags. One entry is for BtsSector with value
            // 2^38 and SupportedToMask 2^39, and the other is for BtsPtp with value 2^39.
            var attributes = new List<CMibAttribute>{     
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SectorId                        ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SysLocation                     ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SysName                         ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.ChannelBW                      ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.AntennaType                    ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.Rfd                            ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.TxRatioDesired                 ,index1  , 8, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.IpAddress                      ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SubnetMask                    ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.IPStackMode                   ,index1  , 32768, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.IPv6),        
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.IPv6Address                   ,index1  , 32768, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.IPv6),   
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.IPv6SubnetPrefix             ,index1  , 32768, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.IPv6),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.TrapDestination               ,index2  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.TrapDestinationIPv6           ,index2  , 32768, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.IPv6),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HssPulseType                  ,index1  , 2, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.Feature_HSS_Pulse_Type),
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.AvailTimeSlots                ,index1  , 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None){SupportedToMask = 0x80000000},
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.AvailTimeSlotsUp              ,index1  , 512 , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None){SupportedToMask = 0x80000000},
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.AggregateCapacity            ,index1  , 256 , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),           
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HssDesiredSyncProtocol        ,index1  , 8192, MibDeviceTypes.Gsu | MibDeviceTypes.Isu                               , SwFeature.Feature_HSS_Pulse_Type),        
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HssDomainId                   ,index1  , 8192, MibDeviceTypes.Gsu | MibDeviceTypes.Isu                               , SwFeature.Feature_HSS_Pulse_Type),       
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.WiFiPowerMode                 ,index1  , 8192, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Osu  , SwFeature.Feature_WiFi_Power_Mode)       {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SrvSync1588TCEnable           ,index1  , 8388608, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                        , SwFeature.Feature_5443_TC_Sync){Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SrvSyncEEnable                ,index1  , 8388608, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                        , SwFeature.Feature_5443_SyncE){Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.SrvSyncEDesiredReferenceClock,index1  , 8388608, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                        , SwFeature.Feature_5443_SyncE){Activated = false},               
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.RadiusAuthorizationMode  ,index1  , 0x01000000 , MibDeviceTypes.BtsSector                                              , SwFeature.None),
	                            new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.FrequencyBandID			  ,index1  , 67108864	    , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                              , SwFeature.None),
	                            new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.ChannelAllowabilityStr	  ,index1  , 1073741824	    , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                              , SwFeature.None),
	                            new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HbsAvailableResourcesDl    ,index1  , 2147483648	, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector							  , SwFeature.None),
	                            new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HbsAvailableResourcesUl    ,index1  , 2147483648	, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector							  , SwFeature.None),
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.BEPercentage ,index1  , 2147483648   , MibDeviceTypes.BtsSector                                              , SwFeature.None),
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.IGMPSnoopingEnable         ,index1  , 274877906944    , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector             , SwFeature.Feature_IGMPSnoopingEnable),
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.ManagerIp       ,                   index1   , 274877906944    , new List<SwFeature>() {SwFeature.Feature_BSRadiusCredentialsNTP, SwFeature.Feature_NetActApStatisticsExchange}, MibDeviceTypes.BtsSector){ SupportedToMask = 549755813888},
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.ManagerIp       ,                   index1   , 549755813888    , new List<SwFeature>() {SwFeature.Feature_BSRadiusCredentialsNTP, SwFeature.Feature_NetActApStatisticsExchange}, MibDeviceTypes.BtsPtp),
                                 new CMibAttribute(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, MibAttributes.HbsAirSecuredSyncType,index1   , 17592186044416     , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                   , SwFeature.None),
            };

            // The filtered result replaces _attributes wholesale. The unfiltered list is not kept
            // after this call, so any entry the filter removes never reaches the dictionary.
            _attributes = GetFilteredAttributes(attributes);

            // Skipping the Add on an empty result leaves the stage key missing, so the next
            // FillQuery call rebuilds and refilters the whole list.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.EQS_ChangesCounterBtsWizard, _attributes);
        }
    }
}
