/*
 * Declares the handler signature for events that report updated channel data.
 */
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public delegate void ChannelsDataUpdatedEventHandler(object sender, ChannelsDataUpdatedEventArgs e);

}
