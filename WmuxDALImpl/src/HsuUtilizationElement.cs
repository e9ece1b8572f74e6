/*
 * Adds uplink and downlink allocation series to the sector utilization element, fed from the same
 * device sample. Update runs the base sector update, copies the raw sample into the device data,
 * pushes clamped values to the live allocation charts on the UI thread and appends raw values to
 * rolling histories. The element starts unpaused, with a smaller traffic axis, and seeds its
 * histories with allocation 1.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Threading;

using LogoFX.Data;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class HsuUtilizationElement : UtilizationElement, IHsuUtilizationElement
    {
        private UtilizationDeviceData _utilizationDeviceData;

        private AiuAllocationChart _allocationChartUp;
        private AiuAllocationChart _allocationChartDown;

        /// <summary>
        /// base() must run first because it sets the X axis range that InitHistoryCollection reads
        /// (0..299 gives 300 points). It also sets the IsPaused and Y axis values that are
        /// overridden below.
        /// </summary>
        public HsuUtilizationElement() : base()
        {
            _utilizationDeviceData = new UtilizationDeviceData();

            _allocationChartUp = new AiuAllocationChart("Uplink");
            _allocationChartDown = new AiuAllocationChart("Downlink");

            Allocation = new List<IAiuAllocationData>() { _allocationChartUp, _allocationChartDown };
            AllocationHistoryUp = new List<IAiuAllocationHistoryChart>();
            AllocationHistoryDown = new List<IAiuAllocationHistoryChart>();

            InitHistoryCollection(AllocationHistoryUp, 1);
            InitHistoryCollection(AllocationHistoryDown, 1);
            
            AxisYTrafficMax = 150;
            AxisYTrafficInterval = 75;

            IsPaused = false;
        }

        public IUtilizationDeviceData UtilizationDeviceData
        {
            get
            {
                return _utilizationDeviceData;
            }
        }

        public List<IAiuAllocationData> Allocation
        {
            get;
            private set;
        }

        public List<IAiuAllocationHistoryChart> AllocationHistoryUp
        {
            get;
            private set;
        }

        public List<IAiuAllocationHistoryChart> AllocationHistoryDown
        {
            get;
            private set;
        }

        public bool UpdatedAllocationUp
        {
            get
            {
                return true;    // Compatibility with UI updated through timer
            }
        }

        public bool UpdatedAllocationDown
        {
            get
            {
                return true;    // Compatibility with UI updated through timer
            }
        }

        internal override void Update(SAiuDeviceData data)
        {
            base.Update(data);
            _utilizationDeviceData.Update(data, !IsPaused);

            // For the live charts only, allocation is raised to at least 1 and traffic to at least
            // 0; for example, an AllocRelUp of 0.4 is shown as 1. The history entries below take
            // the unclamped sample values.
            double allocRelUp = (data.AllocRelUp < 1) ? 1 : data.AllocRelUp;
            double allocRelDown = (data.AllocRelDown < 1) ? 1 : data.AllocRelDown;
            double trafficUp = (data.TrafficUp < 0) ? 0 : data.TrafficUp;
            double trafficDown = (data.TrafficDown < 0) ? 0 : data.TrafficDown;
            // The chart update is queued to the UI thread, and IsPaused is read when the lambda
            // runs, not when this method is called.
            Dispatch.BeginOnUiThread(() =>
            {
                _allocationChartUp.Update(allocRelUp, trafficUp, !IsPaused);
                _allocationChartDown.Update(allocRelDown, trafficDown, !IsPaused);
            });

            lock (AllocationHistoryUp) lock (AllocationHistoryDown)
            {
            // Trimming before adding keeps the length steady: a 300-point list exceeds 299, loses
            // its oldest point and gets the new one, so it stays at 300.
            if (AllocationHistoryUp.Count > UtilizationElement.X_MAX_VALUE)
            {
                AllocationHistoryUp.RemoveAt(0);
            }
            if (AllocationHistoryDown.Count > UtilizationElement.X_MAX_VALUE)
            {
                AllocationHistoryDown.RemoveAt(0);
            }            

            AllocationHistoryUp.Add(new AiuAllocationHistoryChart { Allocation = data.AllocRelUp, Traffic = data.TrafficUp });
            // Updated created objects 
            if (!IsPaused)
            {
                // Raising a change on the constant flag prompts bound views to re-read the history
                // list.
                Dispatch.BeginOnUiThread(() => OnPropertyChanged(() => UpdatedAllocationUp));
            }

            AllocationHistoryDown.Add(new AiuAllocationHistoryChart { Allocation = data.AllocRelDown, Traffic = data.TrafficDown });
            // Updated created objects 
            if (!IsPaused)
            {
                Dispatch.BeginOnUiThread(() => OnPropertyChanged(() => UpdatedAllocationDown));
            }
            }
        }

        public override void ClearHistory()
        {
            base.ClearHistory();
            lock (AllocationHistoryUp) InitHistoryCollection(AllocationHistoryUp, 1);
            lock (AllocationHistoryDown) InitHistoryCollection(AllocationHistoryDown, 1);
        }
    }
}
