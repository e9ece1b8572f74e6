/*
 * Holds a minimum and maximum frequency, visible only inside this assembly.
 */
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class BandMismatchData
    {
        internal double MinFreq;
        internal double MaxFreq;
    }
}
