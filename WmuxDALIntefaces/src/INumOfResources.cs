/*
 * Exposes read-only uplink and downlink counts and a Clear call.
 */
namespace WmuxDALIntefaces
{
    public interface INumOfResources
    {
        int UpLink { get; }
        int DownLink { get; }

        void Clear();
    }
}
