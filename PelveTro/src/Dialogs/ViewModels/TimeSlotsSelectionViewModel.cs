/*
 * Lets the user pick a time slot for a remote CPE, using state kept in TimeSlotsSelectionBase.
 * Changing the selection raises notifications for the values that depend on it. Assigning a slot
 * list selects the slot whose index equals MinTimeSlotsValue.
 */
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class TimeSlotsSelectionViewModel:TimeSlotsSelectionBase
    {
        public TimeSlotsSelectionViewModel(ICpeRemote cpe)
            : base(cpe)
        {
        }
             
        public override ITimeSlot SelectedTimeSlot
        {
            get
            {

                return _selectedTimeSlot;
            }
            set
            {
                _selectedTimeSlot = value;

                // The selection value and its legality are notified after the selection itself, so
                // bindings re-read them against the new slot.
                OnPropertyChanged(() => SelectedTimeSlot);
                OnPropertyChanged(() => SelectedTimeSlot.Upload);
                OnPropertyChanged(() => SelectedTimeSlot.Download);

                OnPropertyChanged(() => TimeSlotsSelectionValue);

                OnPropertyChanged(() => IsTimeSlotsValueLegal);
            }
        }

        public override IList<ITimeSlot> TimeSlots {
                get
                {
                return _timeSlots;
                }
                set
                {
                    _timeSlots = value;

                    if (_timeSlots != null && _timeSlots.Count > 0)
                    {
                        // First throws InvalidOperationException when no slot's Index equals
                        // MinTimeSlotsValue. A null or empty list leaves the current selection
                        // unchanged.
                        SelectedTimeSlot = _timeSlots.First(timeslot => timeslot.Index == MinTimeSlotsValue);
                    }

                    OnPropertyChanged(() => LastRelevantTimeSlot);
                }
            }

        public override bool IsExtraAllocated
        {
            get
            {
                // An index of -1 means there is no efficient limit. Example: with a last efficient
                // index of 4, a value of 6 gives true and a value of 4 gives false.
                return (LastEfficientTimeslotIndex != -1) && 
                    TimeSlotsSelectionValue > LastEfficientTimeslotIndex;
            }
        }
    }
}
