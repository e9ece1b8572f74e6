/*
 * Settable measurement summary: throughput and received-signal figures as minimum, maximum and
 * average, for the combined signal and for three chains, plus standard deviations and a guard
 * interval flag.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public interface IMeasuringData
  {
    int MimoMode { get; set; }
    int McsIndex { get; set; }
    double TputMin { get; set; }
    double TputMax { get; set; }
    double TputAvg { get; set; }
    /// <summary>
    /// RSS minima and maxima are whole numbers, but averages and deviations are doubles, so an
    /// average can fall between two integer readings.
    /// </summary>
    int RssCombMin { get; set; }
    int RssCombMax { get; set; }
    double RssCombAvg { get; set; }
    int RssMinChain1 { get; set; }
    int RssMaxChain1 { get; set; }
    double RssAvgChain1 { get; set; }
    int RssMinChain2 { get; set; }
    int RssMaxChain2 { get; set; }
    double RssAvgChain2 { get; set; }
    int RssMinChain3 { get; set; }
    int RssMaxChain3 { get; set; }
    double RssAvgChain3 { get; set; }
    bool GuardInterval { get; set; }
    double TputStdev { get; set; }
    double RssStdev { get; set; }
  }
}
