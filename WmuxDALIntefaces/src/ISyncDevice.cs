/*
 * A device that also exposes HSS data, asymmetric configuration and an eBtsStates status, all
 * read-only.
 */
using WmuxDALIntefaces.Interfaces;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALIntefaces
{
    public interface ISyncDevice : IDevice
    {
        IHssData HssData { get; }
        IAsymmetric AsymmetricConfig { get; }

        eBtsStates Status { get; }
    }
}
