/*
 * Contract for any object that exposes a settable integer Index.
 */
namespace PelveTro.Extensions
{
    public interface IHaveIndex
    {
        int Index { get; set; }
    }
}
