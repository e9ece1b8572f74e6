/*
 * Adds a read-only common bandwidth list to the common channel manager.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IChannelManagerBts : IChannelManagerCommon
    {
        IList<IChannelBandwith> CommonCbwList { get; }
    }
}
