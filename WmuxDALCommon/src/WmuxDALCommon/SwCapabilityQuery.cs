/*
 * Registers a single SoftwareCapabilities read under the eQS_SW_UPDATE_CAPABILITY stage. The one
 * descriptor uses interface index "0", the fourth argument 1L << 39 (549755813888) and
 * SwFeature.None. Its device-type mask is the widest here, twelve types in all, including Gsu,
 * Isu, Detector, Osu, HsuUlc and HbsUlc. If the descriptor survives GetFilteredAttributes, it is
 * added under the stage key.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class SwCapabilityQuery : TypeQueryBase
    {
        #region Methods

        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                GlobalConsts.eQueryStages.eQS_SW_UPDATE_CAPABILITY))
            {
                return;
            }

            // The only index read for this stage is "0".
            List<string> ifIndex = new List<string>(1){"0"};
            // To extend this query to another device type, OR that type into the mask. A type left
            // out of the mask here is not covered by this descriptor at all.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                #region BTS PTP /BTS Sector/CPE Remote Sector/CPE PTP/CPE Direct Sector

                new CMibAttribute(GlobalConsts.eQueryStages.eQS_SW_UPDATE_CAPABILITY,
                        MibAttributes.SoftwareCapabilities, 
                        ifIndex,
                        1L << 39,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector |
                        MibDeviceTypes.Gsu |
                        MibDeviceTypes.Isu |
                        MibDeviceTypes.BtsUpload |
                        MibDeviceTypes.Detector |
                        MibDeviceTypes.HsuUlc |
                        MibDeviceTypes.Osu |
                        MibDeviceTypes.HbsUlc,
                        SwFeature.None)
                    #endregion BTS PTP + BTS, sector, cpe remote sector, cpe ptp, cpe direct sector

            };

            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // If filtering removes the only descriptor, the map is left unchanged, and a later
                // call builds and filters it again.
                queries.Add(GlobalConsts.eQueryStages.eQS_SW_UPDATE_CAPABILITY,
                            _attributes);
            }
        }

        #endregion Methods

        
    }
}
