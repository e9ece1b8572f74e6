using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Contains all availbe channels collecting by all defined channel's bandwidthe.
    /// Holding IChannel items.
    /// </summary>
    public interface IChannelItems : LogoFX.Data.IModel, IClonable<IChannelItems>
    {
        #region Properties

        /// <summary>
        /// Get-only, so channels are added or removed in place.
        /// </summary>
        List<IChannel> ChannelList { get; }

        #endregion Properties
    }
}
