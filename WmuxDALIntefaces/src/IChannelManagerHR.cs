using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Interface of the ChannelManagerHR object.
    /// </summary>
    public interface IChannelManagerHR : IChannelManager
    {
        /// <summary>
        /// The list of the allowable static channels.
        /// </summary>
        IList<double> ChannelsList { get; set; }

        /// <summary>
        /// The list of the allowable dynamic channels.
        /// </summary>
        IList<double> DynamicChannelsList { get; set; }
    }
}
