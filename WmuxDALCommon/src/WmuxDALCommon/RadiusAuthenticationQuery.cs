/*
 * Registers the eQS_SHOW_RADIUS_AUTHENTICATION stage. FillQuery describes thirteen RADIUS,
 * access-control-list and Telnet attributes, each listed twice, for 26 descriptors in total. Every
 * descriptor uses the same six device types and SwFeature.RadiusAuthentication. The first thirteen
 * pass 1L << 28 as the fourth argument and set SupportedToMask to 0x40000000. The last thirteen
 * repeat the same names in the same order with 1L << 45 and leave SupportedToMask unset. All 26 go
 * to GetFilteredAttributes, and a non-empty result is added under the stage key.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Like the other builders in this document, this class overrides only FillQuery and relies on
    /// the inherited _attributes field and the GetFilteredAttributes and CreateIndexesList helpers.
    /// </summary>
    public class RadiusAuthenticationQuery : TypeQueryBase
    {
        #region Methods

        /// <summary>
        /// The map belongs to the caller and may already hold other stages. This method reads only
        /// its own key and writes only its own key, at most once per map.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages,Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                    GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION))
            {
                // Without this return, a second call on the same map would reach Dictionary.Add
                // with an existing key and throw ArgumentException. Returning also leaves the set
                // registered first in place.
                return;
            }

            // Index "0" is used by the seven mode, bypass and access-control-list descriptors in
            // each group, fourteen of the 26 in total.
            List<string> ifIndex = new List<string>(1){"0"};
            // Indexes "1" and "2" are used by the six RadiusServer descriptors (IpAddr, Port,
            // Secret, Connectivity, NumOfRetries, Timeout) in each group, twelve in total. The
            // constructor argument 1 is only the starting capacity; the collection initializer
            // still adds both strings, and the list grows to a Count of 2.
            List<string> ifIndex1To2 = new List<string>(1) { "1", "2" };
            // The list is ordered: in each group the seven index-"0" descriptors come first, then
            // the six index-"1","2" descriptors. The second group repeats the first name for name,
            // with the same index list, device types and feature. To add or remove an attribute,
            // change both groups in the same way, or it will be described for only one
            // fourth-argument value. The fourth arguments need the long literal 1L: in C#, an int
            // shift uses only the low five bits of the count, so 1 << 45 would give 1 << 13, which
            // is 8192, not 35184372088832.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                #region BTS PTP/BTS Sector/Upload

                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusMode, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector |
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        // 0x40000000 equals 1 << 30 (1073741824), the same SupportedToMask value
                        // the LQD query uses. It is a positive int, so it fits without a long
                        // suffix. Only the 1L << 28 group sets this property. The 1L << 45 entries
                        // keep whatever default CMibAttribute gives SupportedToMask.
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListMode, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.TelnetProtocol, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationBypassIp, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationBypassNetMask, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListIpAddr, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListSubnetMask, 
                        ifIndex,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    {
                        SupportedToMask = 0x40000000
                    },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerIpAddr, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerPort, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerSecret, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerConnectivity, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerNumOfRetries, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerTimeout, 
                        ifIndex1To2,
                        1L << 28,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                {
                    SupportedToMask = 0x40000000
                },
                #endregion BTS PTP + BTS Sector

                

                 #region CPE Remote Sector + CPE PTP + CPE Direct Sector + BTS Upload
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusMode, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListMode, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.TelnetProtocol, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationBypassIp, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationBypassNetMask, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListIpAddr, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.AccessControlListSubnetMask, 
                        ifIndex,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerIpAddr, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerPort, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerSecret, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerConnectivity, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerNumOfRetries, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                        MibAttributes.UserAuthenticationRadiusServerTimeout, 
                        ifIndex1To2,
                        1L << 45,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.RadiusAuthentication)
                    #endregion BTS PPTP +BTS, sector and upload
            };

            // GetFilteredAttributes receives all 26 descriptors, including both copies of each
            // attribute name, and its result alone decides what is registered. That same object is
            // kept in _attributes.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // An empty filtered set writes no key. In that case the guard at the top does not
                // fire on the next call, and the full list is built and filtered again.
                queries.Add(GlobalConsts.eQueryStages.eQS_SHOW_RADIUS_AUTHENTICATION,
                            _attributes);
            }
        }

        #endregion Methods

        
    }
}
