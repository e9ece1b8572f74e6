/*
 * Each bandwidth entry carries its numeric value and display text, an ACS state, an index, an
 * EConflictStates value and the settable list of channels for that width.
 */
using System.Collections.Generic;

using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Hold the current availbe channel's by connected device.
    /// </summary>
    public interface IChannelBandwith : LogoFX.Data.IModel, IClonable<IChannelBandwith>
    {
        #region Properties
        
        int CbwValue { get; }

        string CbwDisplayValue { get; }

        GlobalConsts.eCBWACSStates CbwState { get; }

        IList<IChannel> ChannelsList { get; set; }

        int CbwIndex { get; }

        EConflictStates ConflictState { get; }

        #endregion Properties
    }
}
