/*
 * Adds the same read-only CommonCbwList to IChannelManagerHR.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IChannelManagerBtsHR : IChannelManagerHR
    {
        IList<IChannelBandwith> CommonCbwList { get; }
    }
}
