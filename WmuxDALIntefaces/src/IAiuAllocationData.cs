/*
 * The allocation and traffic pair that both chart point interfaces inherit.
 */
namespace WmuxDALIntefaces
{
    public interface IAiuAllocationData
    {
        double Allocation { get; }
        double Traffic { get; }
    }
}
