/*
 * Builds the mobility levels table for fourth-generation sectors and turns on the uplink column
 * and the resource-percentage headers in the shared MobilityCpeView. It first picks one hybrid
 * mobility type, then fills four rows, Low, Medium, High and Critical, from the sector's CPEs of
 * that type. Each row holds how many CPEs sit at that level and the downlink and uplink resources
 * of the first such CPE.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("MobilityCpeView")]
    class MobilityCpeGen4ViewModel : MobilityCpeViewModel
    {
        private AllocatedResourcesValueConverter _resourcesValueConverter;

        public MobilityCpeGen4ViewModel(IDevice device)
            : base(device)
        {
            _resourcesValueConverter = new AllocatedResourcesValueConverter();
        }

        protected override void InitLevelsTable()
        {
            // The 20 MHz hybrid type is used when MobilityType contains it; otherwise the plain
            // Hybrid39 type is used.
            var type = MobilityType.Contains(BLConsts.MobilityTypes.Hybrid39_20Mhz)
                ? BLConsts.MobilityTypes.Hybrid39_20Mhz
                : BLConsts.MobilityTypes.Hybrid39;

            // This query is deferred, so it runs again for each level inside the ForEach below.
            var mobilityDevices = _sector.Cpes.Where(remote => remote.MobilityType == type);

            var levels = new List<MobilityItem>()
            {
                new MobilityItem (true) {LevelId =  BLConsts.MobilityLevels.Low},
                new MobilityItem (true) {LevelId =  BLConsts.MobilityLevels.Medium},
                new MobilityItem (true) {LevelId =  BLConsts.MobilityLevels.High},
                new MobilityItem (true) {LevelId =  BLConsts.MobilityLevels.Critical},
            };

            levels.ForEach(item =>
            {
                item.Type = type;
                var currentMobilityDevices = mobilityDevices.Where(cpe => cpe.MobilityLevel == item.LevelId);

                item.Count = currentMobilityDevices.Count();
                // Resources come from the first matching CPE only, and are 0 when the level has
                // none. For example, three Medium CPEs give Count 3 and DL/UL taken from the first
                // of them.
                item.LevelResourceDl = item.Count > 0 ? currentMobilityDevices.First().NumOfResources.DownLink : 0;
                item.LevelResourceUl = item.Count > 0 ? currentMobilityDevices.First().NumOfResources.UpLink : 0;
                // Called only after Type, Count and both resource values are set on the item.
                item.UpdateInitial(true);
            });

            LevelsTable = levels;
        }

        public override bool UplinkVisibility
        {
            get { return true; }
        }

        public override string TimeSlotsDLHeader
        {
            get { return "Resources DL [%]"; }
        }

        public override string TimeSlotsULHeader
        {
            get { return "Resources UL [%]"; }
        }

        public override bool IsGen4Supported
        {
            get { return true;}
        }
    }
}
