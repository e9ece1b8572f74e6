/*
 * Holds the last zoom range and scroll value shared by the spectrum charts, and relays changes to
 * subscribers through events. The stored values change only when at least one handler is attached,
 * so the stored state only moves together with a broadcast.
 */
using System;
using WmuxDALIntefaces;

namespace WmuxSpectrum
{
    public class ChartService : IChartService
    {
        public double MinRange { get; private set; }
        public double MaxRange { get; private set; }
        public double LastScrollValue { get; private set; }

        public event Action<object, double, double> ZoomChanged;
        public event Action<object> ScrollOccured;

        /// <summary>
        /// Returns before storing min and max when nobody listens.
        /// </summary>
        public void Zoom(object sender, double min, double max)
        {
            if (ZoomChanged == null) return;
            MinRange = min;
            MaxRange = max;
            ZoomChanged(sender, min, max);
        }

        /// <summary>
        /// Stores the value for the duplicate check in ChartZoomBehavior; listeners read the offset
        /// from the sender.
        /// </summary>
        public void Scroll(object sender, double scrollValue)
        {
            if (ScrollOccured == null) return;
            LastScrollValue = scrollValue;
            ScrollOccured(sender);
        }

        #region Implementation of IDisposable

        public void Dispose()
        {
        }

        #endregion        
    }
}
