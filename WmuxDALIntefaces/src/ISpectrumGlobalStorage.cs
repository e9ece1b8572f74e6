/*
 * Holds five bool display switches for the spectrum view: max, average, CBW, points and DFS.
 */
namespace WmuxDALIntefaces
{
    public interface ISpectrumGlobalStorage
    {
        bool ShowMax { get; set; }
        bool ShowAverage { get; set; }
        bool ShowCbw { get; set; }
        bool ShowPoints { get; set; }
        bool ShowDfs { get; set; }
    }
}
