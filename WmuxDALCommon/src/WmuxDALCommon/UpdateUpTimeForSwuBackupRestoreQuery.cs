/*
 * Registers a single SysUpTime read under the eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE stage. The
 * descriptor uses interface index "0", the fourth argument 1L and SwFeature.None. Its mask covers
 * eleven device types, including BtsSwu, CpeSwu and JalnoViaSwu, which the band and capability
 * queries leave out. The stage is added to the caller's map only when GetFilteredAttributes keeps
 * the descriptor. A second call on a map that already holds the key returns at once.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class UpdateUpTimeForSwuBackupRestoreQuery : TypeQueryBase
    {
        #region Methods

        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {

            //Do not generate query for the same GlobalConsts.eQueryStages more than once
            if (queries.ContainsKey(
                GlobalConsts.eQueryStages.eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE))
            {
                return;
            }

            // This single index "0" is the only index read for the stage.
            List<string> ifIndex = new List<string>(1){"0"};
            // The mask mixes the SWU types with the radio and ULC types, so the same SysUpTime
            // descriptor serves all eleven. Removing a type from the OR chain excludes it from
            // this stage.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                #region BTS PTP /BTS Sector/CPE Remote Sector/CPE PTP/CPE Direct Sector

                new CMibAttribute(GlobalConsts.eQueryStages.eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE,
                        MibAttributes.SysUpTime, 
                        ifIndex,
                        1L,
                        MibDeviceTypes.BtsPtp |
                        MibDeviceTypes.BtsSector | 
                        MibDeviceTypes.CpeRemoteSector | 
                        MibDeviceTypes.CpePtp | 
                        MibDeviceTypes.CpeDirectSector |
                        MibDeviceTypes.BtsUpload |
                        MibDeviceTypes.BtsSwu |
                        MibDeviceTypes.CpeSwu |
                        MibDeviceTypes.JalnoViaSwu |
                        MibDeviceTypes.HsuUlc |
                        MibDeviceTypes.HbsUlc,
                        SwFeature.None)
                    #endregion BTS PTP + BTS, sector, cpe remote sector, cpe ptp, cpe direct sector

            };

            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // With no surviving descriptor, no key is added, so the guard above lets the next
                // call run the whole build and filter again.
                queries.Add(GlobalConsts.eQueryStages.eQS_UPDATE_UPTIME_FOR_SWU_BACKUP_RESTORE,
                            _attributes);
            }
        }

        #endregion Methods

        
    }
}
