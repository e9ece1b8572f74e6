/*
 * Plain holder for card and band frequency limits. Clear resets all four to zero for reuse.
 */
namespace WmuxDALIntefaces
{
    public class SpectrumRange
    {
        public int MaxCardFreq { get; set; }
        public int MinCardFreq { get; set; }
        public int MaxBandFreq { get; set; }
        public int MinBandFreq { get; set; }
        public void Clear()
        {
            MaxCardFreq = 0;
            MinCardFreq = 0;
            MaxBandFreq = 0;
            MinBandFreq = 0;
        }
    }
}
