/*
 * One labeled chart point carrying allocation and traffic values.
 */
namespace WmuxDALIntefaces
{
    public interface IAiuAllocationChart : IAiuAllocationData
    {
        string Label { get; }
    }
}
