/*
 * Extends IDevice with a channel manager, a state, a band description and an Init call.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ILocalDevice:IDevice
    {
        IChannelManager ChannelManager { get; }
        BLConsts.eBtsStates Status { get;}
        string BandDescription { get; }
        void Init();
    }
    
}
