/*
 * Record of one detected radar's type, frequency and time difference, settable only inside this
 * assembly.
 */
namespace WmuxBusinessLogic
{
    using WmuxDALIntefaces;

    internal class CRadarDetectedInfo : IRadarDetectedInfo
    {
        public double RadarDifferenceTime { get; internal set; }

        public int Type { get; internal set; }

        public int Frequency { get; internal set; }
    }
}
