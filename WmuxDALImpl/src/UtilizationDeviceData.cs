/*
 * Carries one device sample as a value type and mirrors it in a bindable model. Update copies all
 * six values as they arrive, without the clamping the chart classes apply, and raises
 * notifications only when asked.
 */
using LogoFX.Data;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// The struct is passed by value, so each Update call works on its own copy of the sample.
    /// </summary>
    public struct SAiuDeviceData
    {
        public double TrafficUp
        {
            get;
            set;
        }

        public double TrafficDown
        {
            get;
            set;
        }

        public double SectorRelUp
        {
            get;
            set;
        }

        public double SectorRelDown
        {
            get;
            set;
        }

        public double AllocRelUp
        {
            get;
            set;
        }

        public double AllocRelDown
        {
            get;
            set;
        }
    }

    public class UtilizationDeviceData : Model, IUtilizationDeviceData
    {
        public double TrafficUp
        {
            get;
            protected set;
        }
    
        public double TrafficDown
        {
            get;
            protected set;
        }

        public double SectorRelUp
        {
            get;
            protected set;
        }

        public double SectorRelDown
        {
            get;
            protected set;
        }

        public double AllocRelUp
        {
            get;
            private set;
        }

        public double AllocRelDown
        {
            get;
            private set;
        }

        /// <summary>
        /// HsuUtilizationElement calls this with withNotify false while paused, so the values keep
        /// tracking the device while the view stays still.
        /// </summary>
        internal virtual void Update(SAiuDeviceData data, bool withNotify)
        {
            TrafficUp = data.TrafficUp;
            TrafficDown = data.TrafficDown;
            SectorRelUp = data.SectorRelUp;
            SectorRelDown = data.SectorRelDown;
            AllocRelUp = data.AllocRelUp;
            AllocRelDown = data.AllocRelDown;
            if (withNotify) // Notify PropertyChanged only if ew are not pause
            {
                // Raises one collective change notification rather than one per property.
                NotifyOfPropertiesChange();
            }
        }
    }
}
