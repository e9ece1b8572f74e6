/*
 * Holds the automatic realignment settings: a mode, plus immediate uplink, downlink and aggregate
 * limits, each with its own enable flag, and a time frame. Besides equality and cloning,
 * UpdateData copies another instance's values into this one.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IAutomaticRealignmentConfig : LogoFX.Data.IModel, IEquatable<IAutomaticRealignmentConfig>, IClonable<IAutomaticRealignmentConfig>
    {
        ReAlignmentModes ReAlignmentMode { get; set; }

        bool ImmediateLimitUlEnabled { get; set; }

        bool ImmediateLimitDlEnabled { get; set; }

        bool ImmediateLimitAggEnabled { get; set; }

        int ImmediateLimitUl { get; set; }

        int ImmediateLimitDl { get; set; }

        int ImmediateLimitAgg { get; set; }

        int ImmediateTimeFrame { get; set; }

        void UpdateData(IAutomaticRealignmentConfig data);
    }
}
