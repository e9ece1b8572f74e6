/*
 * Four priority levels from None, 0, to High, 3, with Medeum at 2.
 */
namespace PelveTro
{
    public enum OrderPriority
    {
        None = 0,
        Low = 1,
        Medeum = 2,
        High = 3,
    }
}
