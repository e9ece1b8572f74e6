/*
 * Registers the combo frequency-band details read under the eQS_GET_COMBO_FREQ_BAND_ID stage in a
 * map of query stages owned by the caller. FillQuery builds five descriptors: ComboFreqBandId,
 * ComboBandId, ComboBandDescription, ComboSwitchBand and ComboBandDefaultCbw. Each uses interface
 * index "0" and the six device types also used by the band configuration query, with no software
 * feature. The inherited GetFilteredAttributes trims the list, and the result is added under the
 * stage key only when it is not empty. A second call on a map that already holds the key does
 * nothing.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class BandDetailsQuery : TypeQueryBase
    {
        #region Methods

        /// <summary>
        /// The caller passes in the map and keeps it; this method only adds the one key it owns and
        /// never removes or replaces entries.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID))
            {
                // The early return matters because Dictionary.Add throws when the key already
                // exists. It also means a set that was filtered once is not filtered again on the
                // same map.
                return;
            }

            
            // Every descriptor in this stage reads the scalar at index "0"; no descriptor here
            // reads a table row.
            List<string> ifIndex = new List<string>(1){"0"};
            // ComboBandDefaultCbw is also requested by the combo-band configuration query, but
            // there it is filed under eQS_GET_COMBO_BAND, so the two entries live under different
            // keys of the map. All five descriptors share the fourth argument 1L and
            // SwFeature.None, so the device-type mask is the only per-entry difference that
            // filtering can act on.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {

                #region BTS PTP /BTS Sector/CPE Remote Sector/CPE PTP/CPE Direct Sector/BTS Upload
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID, 
                        MibAttributes.ComboFreqBandId, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID, 
                        MibAttributes.ComboBandId, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID, 
                        MibAttributes.ComboBandDescription, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID, 
                        MibAttributes.ComboSwitchBand, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector | 
                        MibDeviceTypes.BtsUpload,
                        SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID, 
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
            // what gets registered below.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // When nothing survives filtering, the stage key stays absent, so calling
                // FillQuery again on the same map rebuilds and refilters the list.
                queries.Add(
                    GlobalConsts.eQueryStages.eQS_GET_COMBO_FREQ_BAND_ID,
                    _attributes);
            }
        }

        #endregion Methods
    }
}
