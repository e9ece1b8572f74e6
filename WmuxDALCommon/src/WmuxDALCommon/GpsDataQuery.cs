/*
 * Fills the GpsDataStage with six GPS readings: state, longitude, latitude, altitude, satellite
 * count and time. Each names only CpeRemoteSector, uses 4096L and carries the IscEquipment feature
 * tag instead of GeneralAttribute. FillQuery filters the list once and adds it under the stage key
 * when anything remains.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class GpsDataQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing GpsDataStage entry is kept, and the list below is not built again.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.GpsDataStage))
            {
                return;
            }

            List<string> rows = new List<string>(new string[] { "0" });

            // The trailing comma after the last entry is legal in a C# collection initializer and
            // adds no element, so the list holds exactly six attributes.
            List<CMibAttribute> attributes = new List<CMibAttribute>()
            {
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsState,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector, 
                    SwFeature.IscEquipment),
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsLongitude,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector, 
                    SwFeature.IscEquipment),
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsLatitude,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.IscEquipment),
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsAltitude,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.IscEquipment),
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsNumSatellites,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.IscEquipment),
                new CMibAttribute(GlobalConsts.eQueryStages.GpsDataStage,
                    MibAttributes.GpsTime,
                    rows,
                    4096L,
                    MibDeviceTypes.CpeRemoteSector,
                    SwFeature.IscEquipment),
            };

            // The filtered result replaces the inherited _attributes field before the count check.
            _attributes = GetFilteredAttributes(attributes);

            // With nothing left after filtering, GpsDataStage stays out of the map.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.GpsDataStage, _attributes);
            }
        }
    }
}
