/*
 * Defines the register or update dialog for a CPE on top of a shared base class, which supplies
 * the base station and CPE, the time-slot list and the registration flow. UpdateResourcesData
 * builds the time-slot selector and its minimum and maximum from what both sides support. When the
 * base delivers time slots asynchronously, GetTimeSlotsCallback wires the selector and, outside
 * the register window, preselects the CPE's current downlink slot and finds the last efficient
 * index. The register command is enabled only while the selector holds a legal value.
 */
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("RegisterCpeView")]
    public class RegisterCpeViewModel :
        RegisterCpeBeforeGen4Base, IHaveHelpId
    {
        public RegisterCpeViewModel(ICpeRemote cpe):base(cpe)
        {
        }
        protected override void UpdateResourcesData()
        {
            TimeSlotMonitorData = new TimeSlotsSelectionViewModel(m_cpe)
            {
                AvailableTimeSlots = m_bts.NumOfResources.DownLink
            };

            // With consecutive slots supported on both sides, the range is 2 to one less than the
            // maximum, for example 2 to 63 when the maximum is 64. Link32 support gives 2 to half,
            // here 2 to 32. Otherwise the range is fixed at 1 to 8.
            if (((ISupportMp)m_bts.Support).ConsecutiveTimeSlots && m_cpe.Support.ConsecutiveTimeSlots)
            {
                TimeSlotMonitorData.MinTimeSlotsValue  = 2;
                TimeSlotMonitorData.MaxTimeSlotsValue = m_bts.MaxNumOfTimeSlots - 1;
            } else if (((ISupportMp)m_bts.Support).Link32Supported)
            {
                TimeSlotMonitorData.MinTimeSlotsValue = 2;
                TimeSlotMonitorData.MaxTimeSlotsValue = m_bts.MaxNumOfTimeSlots / 2;
            }
            else
            {
                TimeSlotMonitorData.MinTimeSlotsValue = 1;
                TimeSlotMonitorData.MaxTimeSlotsValue = 8;
            }
        }

        public override ICommand RegisterCommand
        {
            get
            {
                // Requery is tied only to IsRegistrationEnabled, so changes to the other
                // conditions are picked up when that property changes.
                return
                    ActionCommand.When(() => IsRegistrationEnabled &&
                                             m_bts != null &&
                                             m_cpe != null &&
                                             TimeSlotMonitorData != null &&
                                             TimeSlotMonitorData.IsTimeSlotsValueLegal).Do(Register).RequeryOnPropertyChanged(this, "IsRegistrationEnabled");
            }
        }

        protected override void GetTimeSlotsCallback(AsyncResponceEventArgs<IList<ITimeSlot>> e)
        {
            TimeSlots = e.Responce;
            TimeSlotMonitorData.TimeSlots = TimeSlots;
            TimeSlotMonitorData.TimeSlotsSelectionValueChanged+=
                ResourcesDataValueChanged;
            // In the register window, the available count is reduced by the minimum, for example
            // 20 available with a minimum of 2 leaves 18.
            if (IsRegisterWindow)
                TimeSlotMonitorData.AvailableTimeSlots -= TimeSlotMonitorData.MinTimeSlotsValue ;
            else
            {
                // First throws if no slot index equals the CPE's downlink resource count.
                TimeSlotMonitorData.SelectedTimeSlot = TimeSlots.First(slot => slot.Index == m_cpe.NumOfResources.DownLink);
                TimeSlotMonitorData.TimeSlotsSelectionValue = m_cpe.NumOfResources.DownLink;
            }

            if(!IsRegisterWindow)
                CalculateLastEfficientValue();
        }
        protected override void CalculateLastEfficientValue()
        {
            // Finds the first index whose download equals the previous one. For downloads 10, 20,
            // 30, 30 the result is 3. If no neighbours match, the value is not set.
            for (var index = 0; index < TimeSlots.Count; index ++)
            {
                if (index > 0 && TimeSlots[index].Download == TimeSlots[index - 1].Download)
                {
                    TimeSlotMonitorData.LastEfficientTimeslotIndex = index;
                    break;
                }
            }
        }

        public string HelpID { get { return GetType().ToString(); }}
    }
}
