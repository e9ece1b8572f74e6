/*
 * Registers the combo-band configuration read under the eQS_GET_COMBO_BAND stage in a map of query
 * stages owned by the caller. FillQuery builds three descriptors: ComboBandDfsOn,
 * ComboBandDefaultChannels and ComboBandDefaultCbw. Each uses interface index "0", the same six
 * device types and no software feature. The inherited GetFilteredAttributes trims the list, and
 * whatever survives is added under the stage key. The method writes only its own key, so other
 * builders can fill the same map without clashing.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BandConfigQuery : TypeQueryBase
    {
        #region Methods

        /// <summary>
        /// There is no return value: the result reaches the caller only through the queries
        /// argument and the inherited _attributes field.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                GlobalConsts.eQueryStages.eQS_GET_COMBO_BAND))
            {
                // Returning here stops Dictionary.Add below from throwing on an existing key. It
                // also keeps the set registered earlier instead of building it again.
                return;
            }



            // A single index, "0", is used by all three descriptors, and the same list instance is
            // passed to each constructor.
            List<string> ifIndex = new List<string>(1) { "0" };
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {

                #region BTS PTP /BTS Sector/CPE Remote Sector/CPE PTP/CPE Direct Sector/BTS Upload
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_BAND, 
                    MibAttributes.ComboBandDfsOn, 
                    ifIndex, 
                    1L,
                    MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                    SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_BAND, 
                    MibAttributes.ComboBandDefaultChannels, 
                    ifIndex,
                    1L,
                    MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                    SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_BAND, 
                    MibAttributes.ComboBandDefaultCbw, 
                    ifIndex,
                    1L,
                    MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                    SwFeature.None)
                    #endregion BTS PTP , BTS Sector, CPE Remote Sector, CPE PTP, CPE Direct Sector, BTS Upload
               

            };

            // The filtered set is kept in the inherited _attributes field, and that same object is
            // what goes into the map.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // If filtering leaves nothing, no key is added, so a later FillQuery on the same
                // map passes the guard and builds the list again.
                queries.Add(
                    GlobalConsts.eQueryStages.eQS_GET_COMBO_BAND,
                    _attributes);
            }
        }

        #endregion Methods
    }
}
