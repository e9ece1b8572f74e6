using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// TxRatioCurrent is reported beside the desired value and the Min/Max limits, and every member
    /// here is read-only.
    /// </summary>
    public interface IRatio : IModel
    {
        int TxRatioCurrent { get; }

        /// <summary>
        /// Desired Tx/Rx ratio
        /// </summary>
        int TxRatioDesired { get; }

        /// <summary>
        /// Minimum Tx/Rx ratio limit
        /// </summary>
        int Min { get; }

        /// <summary>
        /// Maximum Tx/Rx ratio limit
        /// </summary>
        int Max { get; }

        /// <summary>
        /// Manual Tx/Rx ratio setting availability - if not supported - drawn as read only
        /// </summary>
        bool Supported { get; }

        /// <summary>
        /// Ratio supported and Ratio Limits wider then actual Device (Limits)
        /// </summary>
        bool DrawSubLimits { get; }

        /// <summary>
        /// SubMinimum limit
        /// </summary>
        int SubMin { get; }

        /// <summary>
        /// SubMaximum limit
        /// </summary>
        int SubMax { get; }

        /// <summary>
        /// Min/max Tx ratio limits are kept per int key, so each key can carry its own limits.
        /// </summary>
        Dictionary<int, SCbwMinMaxTxRatio> CbwTxRatioList { get; }
    }
}
