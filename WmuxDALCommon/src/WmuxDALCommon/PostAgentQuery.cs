/*
 * Builds the list of MIB attributes to request during the POST_AGENT query stage and adds it to a
 * caller-owned dictionary keyed by stage. It follows the same guard, filter and conditional-add
 * sequence as the AGENT stage. Unlike the AGENT list, entries here carry varying fourth-argument
 * values, some name one or more SwFeature values, three set SupportedToMask, and one uses a
 * two-element index list. Several attributes also appear in both stages with different device-type
 * sets. For example, ProductName covers BtsSwu, CpeSwu and JalnoViaSwu in AGENT, but CpePtp and
 * CpeDirectSector here.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon
{
    /// <summary>
    /// Supplies the POST_AGENT stage's attribute set by overriding FillQuery from TypeQueryBase.
    /// Like the AGENT query, it declares no fields. The only state it keeps between calls is the
    /// inherited _attributes, which is overwritten on every call that gets past the guard.
    /// </summary>
    public class PostAgentQuery : TypeQueryBase
    {
        /// <summary>
        /// Adds at most one entry to queries, under POST_AGENT, and returns nothing. queries must
        /// be non-null, since ContainsKey is called on it first. This method neither reads nor
        /// depends on any AGENT entry in the same dictionary, so nothing here enforces the order in
        /// which the two stage classes fill it.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Without this guard, a second call would reach Dictionary.Add with a key already
            // present and throw ArgumentException. With it, an existing POST_AGENT entry from any
            // source is left unchanged and no new list is built.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.POST_AGENT))
            {
                // The early return also leaves _attributes as it was, since the filtering
                // assignment below is skipped.
                return;
            }

            // Index list holding "0", passed to every entry in this stage except
            // PortOperationStatus. All of those entries share this one list instance, so giving a
            // single attribute a different index means passing it a list of its own, as is done
            // with allCarriers.
            List<string> index = new List<string> { "0" };

            // Two-element index list {"1", "2"}, used only by the PortOperationStatus entry for
            // BtsSwu. That makes it the one attribute in this stage requested at two indices
            // rather than at "0".
            List<string> allCarriers = new List<string>() { "1", "2" };


            // The fourth arguments here are all powers of two, for example 1073741824 = 2^30,
            // 4294967296 = 2^32 and 17592186044416 = 2^44. Values from 2147483648 up exceed
            // int.MaxValue, so the matching constructor parameter must take a type wider than int.
            // SupportedToMask is set on SoftwareCapabilities (2^39), ReAlignmentOnStartup (2^45)
            // and AvailTimeSlots (2^31), separately from that argument. Six attributes appear
            // twice: MobilTypeInCpe, SysObjectID, SrvSync1588TCSupport, SrvSyncESupport,
            // IPStackMode and SoftwareCapabilities. In each pair the device-type sets do not
            // overlap. ManagerIp uses an overload that takes a SwFeature list before the device
            // types.
            List<CMibAttribute> attributes = new List<CMibAttribute>
                    {
                        #region RF
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.NumberOfLinks, index, 1, 
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.FrequencyResolution, index, 1,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpeDirectSector),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ProductName, index, 1,
                                               MibDeviceTypes.CpePtp 
                                            | MibDeviceTypes.CpeDirectSector
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SerialNumber, index, 1,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            ),                                                                                
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ChannelAllowabilityStr, index, 2,
                                               MibDeviceTypes.CpeRemoteSector                                            
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.MaxNumOfHSUs, index, 32,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.BtsUpload
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.GpsState, index, 4096,
                                               MibDeviceTypes.CpeRemoteSector,
                                               SwFeature.oduDetailedCpeDisplayFeature)
                        ,
                        #endregion
                        #region RouterMode
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.IPv6Address, index, 32768,
                                               MibDeviceTypes.CpeRemoteSector,
                                               SwFeature.oduIPV6aggregation
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.IPStackMode, index, 32768,
                                               MibDeviceTypes.CpeRemoteSector,
                                               SwFeature.oduIPV6aggregation
                                            ),
                        #endregion
                        #region L2Switch                                
                                   
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.BsaOperationMode, index, 4194304,
                                               MibDeviceTypes.CpeRemoteSector,
                                               SwFeature.oduL2Switch
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.NumberOfEthernetPorts, index, 1,
                                               MibDeviceTypes.CpeRemoteSector
                                            ),
                        #endregion
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SysUpTime, index, 1,
                                               MibDeviceTypes.CpeRemoteSector
                                               | MibDeviceTypes.CpePtpRemote
                                               ),                      

                        #region 1588TC
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SrvSync1588TCSupport, index, 8388608,
                                               MibDeviceTypes.CpeRemoteSector                                              
                                            ),    
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SrvSyncESupport, index, 8388608,
                                               MibDeviceTypes.CpeRemoteSector 
                                            ),
                        #endregion

                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SiteSurveyMode, index, 1073741824,
                                               MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpeDirectSector,
                                               SwFeature.oduSurvey),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SoftwareCapabilities, index, 1073741824,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpeDirectSector
                                            | MibDeviceTypes.BtsUpload
                                            )
                                                                        {
                                                                            SupportedToMask = 549755813888
                                                                    },
                        #region BSARecoveryMode
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ReAlignmentOnStartup, index, 1073741824,
                                               MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpePtpRemote,
                                               SwFeature.oduBsaRecoveryMode
                                            )
                                                                        {
                                                                            SupportedToMask = 35184372088832
                                                                    },
                        #endregion
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.MobilTypeInCpe, index, 2147483648,
                                               MibDeviceTypes.CpeRemoteSector
                                            ),

                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SysObjectID, index, 4294967296,
                                               MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtpRemote
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.AvailTimeSlots, index, 1,
                                           MibDeviceTypes.BtsSwu
                                        )
                                        {
                                            SupportedToMask = 2147483648
                                        },
                        #region EWS

                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.DeviceTypeState, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
						new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ComboSwitchBand, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.AggregateCapacity, index, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.Aes256Supported, index, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu,
            SwFeature.oduLinkSecurity
                                            ),
					
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ComboBandId, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ComboBandAdminState, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.MobilTypeInCpe, index, 1,
                                               MibDeviceTypes.CpeSwu
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SshProtocol, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu,
                                            SwFeature.oduSSHSupported
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.OduCpuType, index, 1, MibDeviceTypes.JalnoViaSwu),
				
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SrvSync1588TCSupport, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SrvSyncESupport, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.RadioRevision, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SysObjectID, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu                                            
                                            ),

                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.HsuSerialInHbs, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.CpeNumberOfTs, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.HbsType, index, 4294967296,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
						new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SecurityMode, index, 8589934592,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu,
                                               SwFeature.oduLinkSecurity
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.ManagerIp, index, 274877906944,
                                               new List<SwFeature> { SwFeature.oduBts2bts,SwFeature.oduBtsBased },
                                               MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.IPStackMode, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            ),
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.SoftwareCapabilities, index, 1,
                                               MibDeviceTypes.BtsSwu
                                            ),                       
                        new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.PortOperationStatus,  allCarriers, 1,
                                               MibDeviceTypes.BtsSwu
                                            ),
                        #endregion
				    	#region EXTENDEDIMAGE
											
								    	new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.OduSupportExtendedImage, index, 17592186044416,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsPtpRemote
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtp 
                                            | MibDeviceTypes.CpePtpRemote
                                            | MibDeviceTypes.CpeDirectSector
                                            | MibDeviceTypes.Gsu
                                            | MibDeviceTypes.Isu
                                            | MibDeviceTypes.BtsUpload
                                            | MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeSwu
                                            ),
											new CMibAttribute(GlobalConsts.eQueryStages.POST_AGENT, MibAttributes.OduAdmBootVersion, index, 17592186044416,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsPtpRemote
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtp 
                                            | MibDeviceTypes.CpePtpRemote
                                            | MibDeviceTypes.CpeDirectSector
                                            | MibDeviceTypes.Gsu
                                            | MibDeviceTypes.Isu
                                            | MibDeviceTypes.BtsUpload
											),
						#endregion
					};

            //*filtering
            _attributes = GetFilteredAttributes(attributes);
            // Same rule as in the AGENT stage: an empty filtered result adds no POST_AGENT key, so
            // a later call passes the guard and rebuilds and refilters the list. Meanwhile
            // _attributes keeps the empty result. A non-empty result is added under a key the
            // guard has already shown to be absent, so this Add does not throw for a duplicate
            // key.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.POST_AGENT, _attributes);
        }
    }
}
