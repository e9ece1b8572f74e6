/*
 * Read-only record of a radar detection: a time difference, a type and a frequency.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IRadarDetectedInfo
    {
        double RadarDifferenceTime { get; }

        int Type { get; }

        int Frequency { get; }
    }
}
