/*
 * Builds the list of MIB attributes to request during the AGENT query stage and registers it in a
 * caller-owned dictionary keyed by query stage. FillQuery first returns if an AGENT entry already
 * exists. Otherwise it constructs a fixed list of CMibAttribute objects, each naming an attribute,
 * an index list, the number 1 and the device types it applies to. The list goes through the
 * inherited GetFilteredAttributes, and the result is stored in the inherited _attributes field.
 * That result is added under the AGENT key only if it holds at least one entry. State between
 * calls lives only in _attributes, which each call past the guard overwrites.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon
{
    /// <summary>
    /// Supplies the AGENT stage's attribute set by overriding FillQuery from TypeQueryBase. It
    /// declares no fields of its own, so besides the caller's dictionary the only state it touches
    /// is the inherited _attributes. To request another attribute in this stage, add a
    /// CMibAttribute to the list in FillQuery rather than to the dictionary directly, so that it
    /// passes through the same filtering step as the rest.
    /// </summary>
    public class AgentQuery : TypeQueryBase
    {
        /// <summary>
        /// queries maps each query stage to a dictionary of attributes keyed by string, and this
        /// method adds at most one entry to it, under AGENT. It returns nothing; the outcome shows
        /// only as the added key and the updated _attributes. queries must not be null, because the
        /// first statement calls ContainsKey on it and would throw NullReferenceException.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The guard makes repeated calls harmless: without it, the Add at the end would throw
            // ArgumentException on a second call, because Dictionary.Add rejects a key that is
            // already present. It also means an AGENT entry placed by any other code is kept as it
            // is, never merged with or replaced by this list.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.AGENT))
            {
                // Returning here skips the filtering step too, so _attributes keeps whatever value
                // it had before this call instead of a fresh result.
                return;
            }

            // Index list holding the single value "0". Despite its name, this same list instance
            // is passed to every attribute in the stage except MacAddress, including SysName,
            // SerialNumber and both agent version attributes. To give one attribute a different
            // index, give it a separate list, as MacAddress gets below.
            List<string> hwRev = new List<string> { "0" };

            // Index list holding "1", used only by the MacAddress entry. MacAddress is therefore
            // the one attribute in this stage requested at index "1", while every other attribute
            // uses "0" from hwRev.
            List<string> mac = new List<string> { "1" };


            // Every entry carries the AGENT stage, the value 1 as its fourth argument and no
            // software-feature argument. The entries differ only in attribute, index list and the
            // set of MibDeviceTypes flags, which are combined with bitwise OR so that one entry
            // covers each listed device type. For example, CpeStateDirect lists only CpePtp and
            // CpeDirectSector, IpAddress and FrequencyResolution list only CpeRemoteSector, and
            // GeneralCookie lists only DetectionCpe. MinorAgentversion and MajorAgentVersion share
            // the same 17-flag set. Which entries are kept is decided by GetFilteredAttributes.
            List<CMibAttribute> attributes = new List<CMibAttribute>
                {
                    #region BasicInfo
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.MinorAgentversion, hwRev, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.JalnoViaSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.MajorAgentVersion, hwRev, 1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.DetectionBts | MibDeviceTypes.DetectionCpe | MibDeviceTypes.JalnoViaSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.ProductId, hwRev, 1, 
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
                                        | MibDeviceTypes.HbsUlc
                                        ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.BtsState, hwRev, 1,
                                               MibDeviceTypes.BtsPtp
                                            | MibDeviceTypes.BtsSector
                                            | MibDeviceTypes.Gsu
                                            | MibDeviceTypes.Isu
                                            | MibDeviceTypes.BtsUpload
                                            | MibDeviceTypes.DetectionBts
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.CpeStateDirect, hwRev, 1, 
                                               MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpeDirectSector
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.IpAddress, hwRev, 1, 
                                               MibDeviceTypes.CpeRemoteSector
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.FrequencyResolution, hwRev, 1, 
                                               MibDeviceTypes.CpeRemoteSector
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SysLocation, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            | MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SysName, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            | MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SwRevision, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            | MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.OduCpuType, hwRev, 1, 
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
                                        | MibDeviceTypes.HsuUlc
                                        | MibDeviceTypes.HbsUlc
                                        ),

                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SectorId, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.ComboBandNumber, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.HwRevision, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.MacAddress, mac, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.CpeLinkStateDirect, hwRev, 1, 
                                               MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.DetectionCpe
                                            | MibDeviceTypes.HsuUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.GeneralCookie, hwRev, 1,
                                               MibDeviceTypes.DetectionCpe
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SysUpTime, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SysObjectID, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.CpeRemoteSector
                                            | MibDeviceTypes.CpePtp
                                            | MibDeviceTypes.CpePtpRemote
                                            | MibDeviceTypes.CpeDirectSector
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.ProductName, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.SerialNumber, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu                                            
                                            | MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.JalnoViaSwu
                                            | MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.ManagerIp, hwRev, 1,
                                               MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
					new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.MobilTypeInCpe, hwRev, 1,
                                               MibDeviceTypes.HsuUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.HsuIdInHsu, hwRev, 1, 
                                               MibDeviceTypes.CpeSwu
                                            | MibDeviceTypes.HsuUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.NumberOfLinks, hwRev, 1, 
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),                   
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.MaxNumOfHSUs, hwRev, 1,
                                               MibDeviceTypes.BtsSwu
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.WebProtocol, hwRev, 1, 
                                               MibDeviceTypes.HsuUlc
                                            | MibDeviceTypes.HbsUlc
                                            ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.OduSetMode, hwRev, 1,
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
                                        | MibDeviceTypes.HsuUlc
                                        | MibDeviceTypes.HbsUlc
                                        ),
                    new CMibAttribute(GlobalConsts.eQueryStages.AGENT, MibAttributes.OduAdmProductType, hwRev, 1,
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
                                        | MibDeviceTypes.DetectionBts
                                        | MibDeviceTypes.DetectionCpe
                                        | MibDeviceTypes.HsuUlc
                                        | MibDeviceTypes.HbsUlc
                                        )
					#endregion
				};


            //*filtering
            _attributes = GetFilteredAttributes(attributes);
            // The Count check keeps an empty dictionary out of queries. When filtering leaves
            // nothing, no AGENT key is added, so a later call will pass the guard, rebuild the
            // list and filter again. _attributes is assigned before this check, so after such a
            // call it still holds the empty result. When Count is above zero, Add cannot collide
            // with an existing key, because the guard at the top has already returned in that
            // case.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.AGENT, _attributes);
        }
    }
}
