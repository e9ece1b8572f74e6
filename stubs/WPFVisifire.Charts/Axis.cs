// Stands in for Visifire's Axis with its zoom and scroll: Zoom(min, max) sets the shown range and
// raises OnZoom; a new ScrollBarOffset raises Scroll. AxisZoomEventArgs and AxisScrollEventArgs carry
// the new range and the scroll bar's event.
using System;
using System.Windows.Controls.Primitives;

namespace Visifire.Charts
{
    public class AxisZoomEventArgs : EventArgs
    {
        public AxisZoomEventArgs(object minValue, object maxValue)
        {
            MinValue = minValue;
            MaxValue = maxValue;
        }

        public object MinValue { get; private set; }
        public object MaxValue { get; private set; }
    }

    public class AxisScrollEventArgs : EventArgs
    {
        public AxisScrollEventArgs(ScrollEventArgs scrollEventArgs)
        {
            ScrollEventArgs = scrollEventArgs;
        }

        public ScrollEventArgs ScrollEventArgs { get; private set; }
    }

    public class Axis
    {
        private double _scrollBarOffset;

        public event EventHandler<AxisZoomEventArgs> OnZoom;
        public event EventHandler<AxisScrollEventArgs> Scroll;

        public object ViewMinimum { get; private set; }
        public object ViewMaximum { get; private set; }

        /// <summary>Where the scroll bar stands, 0 to 1.</summary>
        public double ScrollBarOffset
        {
            get { return _scrollBarOffset; }
            set
            {
                if (_scrollBarOffset.Equals(value))
                    return;
                _scrollBarOffset = value;
                var handler = Scroll;
                if (handler != null)
                    handler(this, new AxisScrollEventArgs(new ScrollEventArgs(ScrollEventType.ThumbPosition, value)));
            }
        }

        public void Zoom(object minValue, object maxValue)
        {
            ViewMinimum = minValue;
            ViewMaximum = maxValue;
            var handler = OnZoom;
            if (handler != null)
                handler(this, new AxisZoomEventArgs(minValue, maxValue));
        }
    }
}
