/*
 * Plain settable holder for one alignment poll: the 3x3 step counters, the device alignment status
 * and the report state.
 */
using WmuxDALIntefaces.AntennaAlignment;

namespace WmuxDALImpl.AntennaAlignment
{
    public class AlignmentPollingData : IAlignmentPollingData
    {
        public int Alignment3X3Step { get; set; }
        public int Alignment3X3TotalSteps { get; set; }
        public DeviceAlignmentStatuses AlignmentStatus { get; set; }
        public AlignmentReportStates ReportStat { get; set; }
    }
}
