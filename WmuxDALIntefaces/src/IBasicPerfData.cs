/*
 * Adds received and transmitted megabytes, capacity and traffic thresholds and active seconds, all
 * as strings.
 */
namespace WmuxDALIntefaces
{
    public interface IBasicPerfData: IPerformanceData
    {
        string RxMBytes { get; }
        string TxMBytes { get; }

        string CapacityThresh { get; }
        string TrafficThresh { get; }

        string ActiveSeconds { get; }
    }
}
