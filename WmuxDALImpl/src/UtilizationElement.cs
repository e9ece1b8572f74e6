/*
 * Keeps the sector utilization view state: two live charts for the current uplink and downlink
 * values and two rolling histories sized by the X axis range. Update clamps negative values for
 * the live charts, which are changed on the UI thread. It also appends raw samples to the
 * histories under locks, trimming the oldest point. IsPaused suppresses notifications but not data
 * collection.
 */
using System.Collections.Generic;
using System.Windows.Threading;

using LogoFX.Data;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class UtilizationElement : Model, IUtilizationElement
    {
        /// <summary>
        /// This public static field is shared by all instances. It sets both the default X axis
        /// maximum and the history trim threshold, so histories hold X_MAX_VALUE + 1 points.
        /// </summary>
        public static int X_MAX_VALUE = 300 - 1; // 5 minutes by default

        protected AiuAllocationChart _sectorAllocationChartUp;
        protected AiuAllocationChart _sectorAllocationChartDown;

        private int _axisXMinValue;
        private int _axisXMaxValue;
        private int _axisXStep;

        public UtilizationElement()
        {
            _sectorAllocationChartUp = new AiuAllocationChart("Uplink");
            _sectorAllocationChartDown = new AiuAllocationChart("Downlink");

            SectorAllocation = new List<IAiuAllocationData>() { _sectorAllocationChartUp, _sectorAllocationChartDown };
            SectorHistoryUp = new List<IAiuAllocationHistoryChart>();
            SectorHistoryDown = new List<IAiuAllocationHistoryChart>();

            // The axis range is set before the histories are filled because InitHistoryCollection
            // loops over it.
            AxisXMinValue = 0;
            AxisXMaxValue = UtilizationElement.X_MAX_VALUE;
            AxisXStep = 1;
            AxisYTrafficMax = 250;
            AxisYTrafficInterval = 125;

            InitHistoryCollection(SectorHistoryUp, 0);
            InitHistoryCollection(SectorHistoryDown, 0);

            // A new element starts paused, so its charts and histories raise no notifications
            // until IsPaused is cleared.
            IsPaused = true;
        }

        /// <summary>
        /// Refills the list in place, keeping the same instance that callers lock and bind to. It
        /// adds one zero-traffic point per X step from min to max inclusive, so 0..299 gives 300
        /// points.
        /// </summary>
        protected void InitHistoryCollection(List<IAiuAllocationHistoryChart> historyList, int defaultvalue)
        {
            historyList.Clear();
            for (int i = _axisXMinValue; i <= _axisXMaxValue; ++i)
            {
                historyList.Add(new AiuAllocationHistoryChart { Allocation = defaultvalue, Traffic = 0 });
            }
        }

        public List<IAiuAllocationData> SectorAllocation
        {
            get;
            private set;
        }

        public List<IAiuAllocationHistoryChart> SectorHistoryUp
        {
            get;
            private set;
        }

        public List<IAiuAllocationHistoryChart> SectorHistoryDown
        {
            get;
            private set;
        }

        public bool UpdatedSectorUp
        {
            get
            {
                return true;    // Compatibility with UI updated through timer
            }
        }

        public bool UpdatedSectorDown
        {
            get
            {
                return true;    // Compatibility with UI updated through timer
            }
        }

        public bool IsMonitorRunning
        {
            get;
            set;
        }

        public int AxisYTrafficMax
        {
            get;
            protected set;
        }

        public int AxisYTrafficInterval
        {
            get;
            protected set;
        }

        internal virtual void Update(SAiuDeviceData data)
        {
            // Negative values become 0 for the live charts only; the history points below keep the
            // raw values.
            double sectorRelUp = (data.SectorRelUp < 0) ? 0 : data.SectorRelUp;
            double sectorRelDown = (data.SectorRelDown < 0) ? 0 : data.SectorRelDown;
            double trafficUp = (data.TrafficUp < 0) ? 0 : data.TrafficUp;
            double trafficDown = (data.TrafficDown < 0) ? 0 : data.TrafficDown;
            Dispatch.BeginOnUiThread(() =>
            {
                _sectorAllocationChartUp.Update(sectorRelUp, trafficUp, !IsPaused);
                _sectorAllocationChartDown.Update(sectorRelDown, trafficDown, !IsPaused);
            });

           
            // The trim check happens before the add, so a full 300-point list drops its oldest
            // point and stays at 300.
            lock (SectorHistoryUp) lock (SectorHistoryDown)
            {
            if (SectorHistoryUp.Count > UtilizationElement.X_MAX_VALUE)
            {
                SectorHistoryUp.RemoveAt(0);
            }
            if (SectorHistoryDown.Count > UtilizationElement.X_MAX_VALUE)
            {
                SectorHistoryDown.RemoveAt(0);
            }
            
            SectorHistoryUp.Add(new AiuAllocationHistoryChart { Allocation = data.SectorRelUp, Traffic = data.TrafficUp });
            // Updated created objects 
            if (!IsPaused)
            {
                // Notifications are queued to the UI thread only when not paused; the data is
                // appended either way.
                Dispatch.BeginOnUiThread(() => OnPropertyChanged(() => UpdatedSectorUp));
            }

            SectorHistoryDown.Add(new AiuAllocationHistoryChart { Allocation = data.SectorRelDown, Traffic = data.TrafficDown });
            // Updated created objects 
            if (!IsPaused)
            {
                Dispatch.BeginOnUiThread(() => OnPropertyChanged(() => UpdatedSectorDown));
            }
            }
        }

        public int AxisXMinValue
        {
            get
            {
                return _axisXMinValue;
            }
            set
            {
                // The axis setters store a changed value without raising a notification. Changing
                // them does not resize existing histories until the next InitHistoryCollection.
                if (_axisXMinValue != value)
                {
                    _axisXMinValue = value;
                }
            }
        }

        public int AxisXMaxValue
        {
            get
            {
                return _axisXMaxValue;
            }
            set
            {
                if (_axisXMaxValue != value)
                {
                    _axisXMaxValue = value;
                }
            }
        }

        public int AxisXStep
        {
            get
            {
                return _axisXStep;
            }
            set
            {
                if (_axisXStep != value)
                {
                    _axisXStep = value;
                }
            }
        }

        public bool IsPaused
        {
            get;
            set;
        }

        /// <summary>
        /// Locks each list instance, as Update does, so a clear does not race with an update.
        /// </summary>
        public virtual void ClearHistory()
        {
            // Sector histories are reset with allocation 0, matching the constructor.
            lock (SectorHistoryUp) InitHistoryCollection(SectorHistoryUp, 0);
            lock (SectorHistoryDown) InitHistoryCollection(SectorHistoryDown, 0);
        }

        public virtual void ClearAll()
        {
            // The charts are reset on the calling thread with notification forced, even when
            // paused. ClearHistory is virtual, so a derived class's override also clears its own
            // histories.
            _sectorAllocationChartUp.Update(0, 0, true);
            _sectorAllocationChartDown.Update(0, 0, true);
            ClearHistory();
        }
    }
}
