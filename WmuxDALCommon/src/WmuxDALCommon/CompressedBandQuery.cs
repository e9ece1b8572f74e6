/*
 * Registers a single CompressedBandData read under the eQS_GET_COMPRESSED_BAND stage. Unlike the
 * band queries, it uses interface index "1" and the fourth argument 1L << 34 (17179869184). It
 * covers only the BtsPtp, BtsPtpRemote and BtsSector device types. The stage is added to the map
 * only if the descriptor survives GetFilteredAttributes.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class CompressedBandQuery : TypeQueryBase
    {
        #region Methods

        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages,Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                    GlobalConsts.eQueryStages.eQS_GET_COMPRESSED_BAND))
            {
                return;
            }

            
            // This query reads index "1", not the index "0" used by the combo-band queries.
            List<string> ifIndex = new List<string>(1){"1"};
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                #region BTS PTP , BTS Remote, BTS Sector

                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMPRESSED_BAND,
                        MibAttributes.CompressedBandData, 
                        ifIndex, 
                        1L << 34,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsPtpRemote | 
                        MibDeviceTypes.BtsSector,
                        SwFeature.None)
                    
                    #endregion BTS PTP , BTS Remote, BTS Sector
            };

            // Since there is only one descriptor, the filtered set holds either that descriptor or
            // nothing.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // An empty result adds no key, so the guard above does not stop a later call from
                // trying again.
                queries.Add(GlobalConsts.eQueryStages.eQS_GET_COMPRESSED_BAND,
                            _attributes);
            }
        }

        #endregion Methods
    }
}
