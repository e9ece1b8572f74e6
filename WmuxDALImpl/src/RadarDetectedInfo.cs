/*
 * Radar detection record whose three values can be set only from inside this assembly.
 */
using System;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class RadarDetectedInfo : IRadarDetectedInfo
    {
        public double RadarDifferenceTime { get; internal set; }

        public int Type { get; internal set; }

        public int Frequency { get; internal set; }
    }
}
