using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Linq;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using LogoFX.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Base class for time slots monitor data, without notions of up and down link 
    /// </summary>
    public abstract class TimeSlotsSelectionBase : ObjectViewModel
    {
        /// <summary>
        /// Upper bound on the number of major scale divisions.
        /// </summary>
        protected const int MAX_MAJOR_DEVISION = 10;

        protected int _minTimeSlotsValue;

        protected int _maxTimeSlotsValue;

        protected IList<ITimeSlot> _timeSlots;

        protected ITimeSlot _selectedTimeSlot;

        protected int _availableTimeSlots;

        protected ICpeRemote _cpe;

        protected double _linkCapacityLimit;

        public abstract IList<ITimeSlot> TimeSlots { get; set; }

        public abstract ITimeSlot SelectedTimeSlot { get; set; }

        public double LinkCapacityLimit
        {
            get { return _linkCapacityLimit; }
        }

        public int MajorDivisionsCount
        {
            get
            {
                // One division per 5 units of capacity below 100. For example, a capacity of 40
                // gives 8 divisions.
                if (LinkCapacityLimit >= 100)
                    return MAX_MAJOR_DEVISION;
                else
                    return (int) (_linkCapacityLimit/5);
            }
        }

        #region Common Properties for both DLink and ULink

        /// <summary>
        /// Min time slots value (not decreasable if link is already registered to bts)
        /// </summary>
        public int MinTimeSlotsValue
        {
            get { return _minTimeSlotsValue; }
            set
            {
                _minTimeSlotsValue = value;
                OnPropertyChanged(() => MinTimeSlotsValue);
            }
        }

        /// <summary>
        /// Max number of resources that could be set for the link
        /// </summary>
        public int MaxTimeSlotsValue
        {
            get { return _maxTimeSlotsValue; }
            set
            {
                _maxTimeSlotsValue = value;
                OnPropertyChanged(() => MaxTimeSlotsValue);
            }
        }

        /// <summary>
        /// Returns the last time slot which is relevant for its maximum throughput
        /// </summary>
        public ITimeSlot LastRelevantTimeSlot
        {
            get
            {
                // Returns the row at MaxTimeSlotsValue-1, or null when the table is shorter than
                // that.
                if (TimeSlots == null || TimeSlots.Count <= MaxTimeSlotsValue - 1)
                    return null;
                return TimeSlots[MaxTimeSlotsValue - 1];
            }
        }

        /// <summary>
        /// Link number of time slots (2,4,6,8,...,92,... etc, dependent on for both DLink/ULink or ConfigureCPE window)
        /// </summary>
        public int TimeSlotsSelectionValue
        {
            get
            {
                if (SelectedTimeSlot == null && TimeSlots != null)
                {
                    // On first read, the selection defaults to the row whose Index equals the
                    // minimum. This throws if no such row exists.
                    SelectedTimeSlot = TimeSlots.First(slot => slot.Index == MinTimeSlotsValue);
                }
                if (SelectedTimeSlot != null)
                {
                    return SelectedTimeSlot.Index;
                }
                return MinTimeSlotsValue;
            }
            set
            {
                if (SelectedTimeSlot == null)
                    return;
                if (SelectedTimeSlot.Index == value)
                    return;
                if (TimeSlots != null)
                {
                    // Moving the selection adjusts the free pool by the difference. For example,
                    // going from 4 to 6 slots takes 2 from AvailableTimeSlots, and the value may
                    // go negative, which makes the selection illegal.
                    if (SelectedTimeSlot.Index < value)
                    {
                        AvailableTimeSlots -= (value - SelectedTimeSlot.Index);
                    }
                    else if (SelectedTimeSlot.Index > value)
                    {
                        AvailableTimeSlots += (SelectedTimeSlot.Index - value);
                    }
                    // Throws if no row has the requested Index.
                    SelectedTimeSlot = TimeSlots.First(slot => slot.Index == value);
                    OnPropertyChanged(() => IsExtraAllocated);

                    if (TimeSlotsSelectionValueChanged != null)
                    {
                        TimeSlotsSelectionValueChanged(value);
                    }
                }
            }
        }

        public abstract bool IsExtraAllocated { get; }

        public event Action<int> TimeSlotsSelectionValueChanged;


        /// <summary>
        /// Calculation of available number of time slots that could be assigned to the link
        /// </summary>
        public int AvailableTimeSlots
        {
            get { return _availableTimeSlots; }
            set
            {
                _availableTimeSlots = value;
                OnPropertyChanged(() => AvailableTimeSlots);
                OnPropertyChanged(() => IsTimeSlotsValueLegal);
            }
        }

        /// <summary>
        /// Checks in the available time slots is bigger then or equal to zero
        /// </summary>
        public bool IsTimeSlotsValueLegal
        {
            get
            {
                return AvailableTimeSlots >= 0;
            }
        }

        protected TimeSlotsSelectionBase(ICpeRemote cpe)
        {
            _cpe = cpe;
            // Capacity is scaled to tens and rounded up above 1. For example, 25000 gives 2.5,
            // then 3, then 30. Values of 1 or less are not rounded, so 8000 gives 8.
            double link = _cpe.Throughput.CapacityLimit / 10000.0;
            if (link > 1)
            {
                link = Math.Ceiling(link);
            }
            _linkCapacityLimit = (link) * 10.0;
            LastEfficientTimeslotIndex = -1;
        }

        /// <summary>
        /// Index of the last efficient time slot (-1 when not calculated)
        /// </summary>
        public int LastEfficientTimeslotIndex { get; set; }

        public string ExtraAllocatedText
        {
            get { return GlobalResource.ExtraAllocationMessage; }
        }

        public void RaiseIsExtraAllocatedPropertyChanged()
        {
            OnPropertyChanged(() => IsExtraAllocated);
        }

        #endregion
    }
}
