/*
 * Per-site link figures: location, throughput and its maximum, byte and frame rates as read-only
 * text, combined RSS and three per-chain RSS values, an SGI flag, rate, MIMO and MCS indices, and
 * a Clear method.
 */
namespace WmuxDALIntefaces.SiteSurveyor
{
  public interface ISiteMonitorData
  {
    string Location { get; set; }
    double Tput { get; set; }
    double MaxTput { get; set; }
    string RxRateBytes { get; }
    string TxRateBytes { get; }
    string RxRateFrames { get; }
    string TxRateFrames { get; }
    int RssComb { get; set; }
    int RssChain1 { get; set; }
    int RssChain2 { get; set; }
    int RssChain3 { get; set; }
    bool IsSgi { get; set; }
    int RateIndex { get; set; }
    int MimoMode { get; set; }
    int McsIndex { get; set; }
    void Clear();
  }
}
