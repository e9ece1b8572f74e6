/*
 * Adds an uplink time-slot selection next to the downlink one kept by the base class. Assigning
 * TimeSlots selects, for both directions, the slot whose Index equals MinTimeSlotsValue. Setting
 * TimeSlotsSelectionValueUL moves the uplink selection to the slot with that index, shifts
 * AvailableTimeSlotsUL by the index difference, and raises TimeSlotsSelectionULValueChanged.
 * IsTimeSlotsULValueLegal turns false once that uplink budget goes negative.
 */
using System.Linq;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
  public class TimeSlotsSelectionDbaViewModel : TimeSlotsSelectionBase
    {
        private ITimeSlot _selectedTimeSlotUL;
        private int _availableTimeSlotsUL;

        /// <summary>
        /// Receives the new uplink index after the selection has moved.
        /// </summary>
        public event System.Action<int> TimeSlotsSelectionULValueChanged;

        public override ITimeSlot SelectedTimeSlot
        {
            get { return _selectedTimeSlot; }

            set
            {
                _selectedTimeSlot = value;
                OnPropertyChanged(() => SelectedTimeSlot);
                OnPropertyChanged(() => SelectedTimeSlot.Download);
                OnPropertyChanged(() => TimeSlotsSelectionValue);
                OnPropertyChanged(() => IsTimeSlotsValueLegal);
            }
        }

        public ITimeSlot SelectedTimeSlotUL
        {
            get { return _selectedTimeSlotUL; }

            set
            {
                _selectedTimeSlotUL = value;
                OnPropertyChanged(() => SelectedTimeSlotUL);
                OnPropertyChanged(() => SelectedTimeSlotUL.Upload);
                OnPropertyChanged(() => TimeSlotsSelectionValueUL);
                OnPropertyChanged(() => IsTimeSlotsULValueLegal);
            }
        }
        public int TimeSlotsSelectionValueUL
        {
            get
            {
                if (SelectedTimeSlotUL == null && TimeSlots != null)
                {
                    // The getter lazily selects the minimum slot, which raises change
                    // notifications. First throws InvalidOperationException if no slot has that
                    // index.
                    SelectedTimeSlotUL = TimeSlots.First(
                    (slot) => slot.Index == MinTimeSlotsValue);
                }
                return SelectedTimeSlotUL != null ? SelectedTimeSlotUL.Index : MinTimeSlotsValue;
            }
            set
            {
                // A value is ignored until an uplink slot is selected.
                if (SelectedTimeSlotUL == null || SelectedTimeSlotUL.Index == value)
                {
                    return;
                }

                if (TimeSlots != null)
                {
                    // The budget changes by the index difference. For example, moving from index 2
                    // to 5 subtracts 3, and moving back adds 3.
                    if (SelectedTimeSlotUL.Index < value)
                    {
                        AvailableTimeSlotsUL -= value - SelectedTimeSlotUL.Index;
                    }
                    else if (SelectedTimeSlotUL.Index > value)
                    {
                        AvailableTimeSlotsUL += SelectedTimeSlotUL.Index - value;
                    }
                    // Replaced only after the budget is adjusted, because the difference uses the
                    // old index. Throws if no slot has the requested index.
                    SelectedTimeSlotUL = TimeSlots.First(slot => slot.Index == value);

                    OnPropertyChanged(() => IsExtraAllocated);
                    // Fires only when the index actually changed and TimeSlots is set.
                    if (TimeSlotsSelectionULValueChanged != null)
                    {
                        TimeSlotsSelectionULValueChanged(value);
                    }
                }
            }
        }

        public override System.Collections.Generic.IList<ITimeSlot> TimeSlots
        {
            get { return _timeSlots; }
            set
            {
                _timeSlots = value;
                if (_timeSlots != null && _timeSlots.Count > 0)
                {
                    // Both directions reset to the minimum slot. A non-empty list without that
                    // index makes First throw.
                    SelectedTimeSlot = _timeSlots.First((timeslot) => timeslot.Index == MinTimeSlotsValue);
                    SelectedTimeSlotUL = _timeSlots.First((timeslot) => timeslot.Index == MinTimeSlotsValue);
                }
                OnPropertyChanged(() => LastRelevantTimeSlot);
            }
        }

        public int AvailableTimeSlotsUL
        {
            get { return _availableTimeSlotsUL; }

            set
            {
                _availableTimeSlotsUL = value;
                OnPropertyChanged(() => AvailableTimeSlotsUL);
                OnPropertyChanged(() => IsTimeSlotsULValueLegal);
            }
        }
        public bool IsTimeSlotsULValueLegal
        {
            // Zero remaining slots still counts as legal.
            get { return AvailableTimeSlotsUL >= 0; }
        }

        public int LastEfficientTimeslotIndexUL { get; set; }

        public override bool IsExtraAllocated
        {
            get
            {
                // -1 disables a direction's check. For example, with LastEfficientTimeslotIndex 3
                // and a downlink value of 4, this is true.
                return ((LastEfficientTimeslotIndex != -1 && TimeSlotsSelectionValue > LastEfficientTimeslotIndex) ||
                        (LastEfficientTimeslotIndexUL != -1 && TimeSlotsSelectionValueUL > LastEfficientTimeslotIndexUL));
            }
        }

        public TimeSlotsSelectionDbaViewModel(ICpeRemote cpe)
            : base(cpe)
        {
            // The uplink efficiency check starts disabled.
            LastEfficientTimeslotIndexUL = -1;
        }
    }
}
