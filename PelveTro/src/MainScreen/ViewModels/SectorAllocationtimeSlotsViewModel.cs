/*
 * Derives time-slot display values for one sector: counts, rounded percentages, a tooltip and a
 * label. Whether a single value or separate uplink and downlink values are shown depends on
 * dynamic bandwidth allocation support. Every value is recomputed on each read. UpdateTimeSlotBar
 * raises change notifications so that bindings re-read them.
 */
using System;
using System.Linq.Expressions;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class SectorAllocationtimeSlotsViewModel : SectorAllocationViewModel
    {
        public SectorAllocationtimeSlotsViewModel(IBtsSector bts)
            : base(bts)
        {
        }

        public int AllocatedTimeSlots
        {
            // Maximum slots minus the downlink resource count, with null resources counted as
            // zero; for example, a maximum of 64 with DownLink 16 gives 48.
            get { return Model.MaxNumOfTimeSlots - (Model.NumOfResources == null ? 0 : Model.NumOfResources.DownLink); }
        }

        public int AllocatedTimeSlotsUp
        {
            // Same as AllocatedTimeSlots, using the uplink count.
            get { return Model.MaxNumOfTimeSlots - (Model.NumOfResources == null ? 0 : Model.NumOfResources.UpLink); }
        }

        public string TimeSlotsTooltip
        {
            get
            {
                // Without dynamic allocation, the tooltip shows only the downlink-based count
                // against the maximum. With it, the tooltip shows uplink, then downlink, each
                // against the maximum.
                if (!Model.Support.DynamicBandwidthAllocation)
                    return string.Format(GlobalResource.AllocatedTimeSlotsTooltip, AllocatedTimeSlots, Model.MaxNumOfTimeSlots);
                else
                    return string.Format(GlobalResource.AllocatedTimeSlotsTooltipDba, AllocatedTimeSlotsUp, Model.MaxNumOfTimeSlots, AllocatedTimeSlots, Model.MaxNumOfTimeSlots);
            }
        }

        public string TimeSlotsText
        {
            get
            {
                if (!Model.Support.DynamicBandwidthAllocation)
                    return "Time Slots";
                else
                    return "Time Slots UL/DL";
            }
        }

        public string AllocatedTimeSlotsInPercentUp
        {
            // The division is done in double, so 48 of 64 gives 75 and "75%". Math.Round rounds
            // midpoints to even, so 62.5 becomes 62.
            get { return Math.Round (((AllocatedTimeSlotsUp/ (double)Model.MaxNumOfTimeSlots)*100)) + "%"; }
        }

        public string AllocatedTimeSlotsInPercentDown
        {
            get { return Math.Round(((AllocatedTimeSlots / (double)Model.MaxNumOfTimeSlots)*100)) + "%"; }
        }

        public bool DbaAllocationVisibility
        {
            get { return Model.Support.DynamicBandwidthAllocation; }
        }

        public bool OldAllocationVisibility
        {
            get { return !Model.Support.DynamicBandwidthAllocation; }
        }

        public ISupportBts Support
        {
            get
            {
                // Null when there is no model, instead of throwing.
                if (Model != null)
                    return Model.Support;
                return null;
            }
        }

        public void UpdateTimeSlotBar()
        {
            // The properties are computed on read, so this call must follow any change to the
            // sector's resources or support flags for the view to update.
            OnPropertyChanged(() => AllocatedTimeSlots);
            OnPropertyChanged(() => AllocatedTimeSlotsUp);
            OnPropertyChanged(() => AllocatedTimeSlotsInPercentUp);
            OnPropertyChanged(() => AllocatedTimeSlotsInPercentDown);
            OnPropertyChanged(() => TimeSlotsTooltip);
            OnPropertyChanged(() => TimeSlotsText);
        }
    }
}
