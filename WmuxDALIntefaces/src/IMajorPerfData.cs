/*
 * Extends IBasicPerfData with RSL and TSL minima, maxima and thresholds and a BBER threshold, all
 * held as strings.
 */
namespace WmuxDALIntefaces
{
    public interface IMajorPerfData : IBasicPerfData
    {
        string MinRSL { get; }
        string MaxRSL { get; }
        string RSLThresh1 { get; }
        string RSLThresh2 { get; }

        string MinTSL { get; }
        string MaxTSL { get; }
        string TSLThresh { get; }

        string BBERThresh { get; }
    }
}
