/*
 * Holds one allocation value and one traffic value for binding. The internal setters store a
 * changed value without raising a notification. Update sets both values and, when asked, raises
 * change events for both afterwards, so the UI sees the pair already consistent.
 */
using LogoFX.Data;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class AiuAllocationData : Model, IAiuAllocationData
    {
        private double _allocation = 0d;
        private double _traffic = 0d;

        public double Allocation
        {
            get
            {
                return _allocation;
            }
            internal set
            {
                if (_allocation == value)
                {
                    return;
                }
                _allocation = value;
            }
        }

        public double Traffic
        {
            get
            {
                return _traffic;
            }
            internal set
            {
                if (_traffic == value)
                {
                    return;
                }
                _traffic = value;
            }
        }

        /// <summary>
        /// Callers pass false while paused, so the values still advance but listeners are not told.
        /// </summary>
        internal void Update(double allocation, double traffic, bool withNotify)
        {
            Allocation = allocation;
            Traffic = traffic;
            if (withNotify)
            {
                OnPropertyChanged(() => Allocation);
                OnPropertyChanged(() => Traffic);
            }
        }
    }
}
