/*
 * One chart point of allocation and traffic keyed by an integer time.
 */
namespace WmuxDALIntefaces
{
    public interface IAiuAllocationHistoryChart : IAiuAllocationData
    {
        int Time { get; }
    }
}
