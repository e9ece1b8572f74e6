/*
 * Feature queries: general support, capability support, existence and a mode string.
 */
namespace WmuxDALIntefaces.Interfaces
{
    public interface ISwFeatureLogic
    {
        bool IsSupported();
        bool IsCapabilitySupported();
        bool IsExist();
        string Mode();
    }
}
