/*
 * Read-only working order record: an ID, whether results exist, names, addresses and coordinates
 * of the small cell and the donor, a FreqBandID, CBW, and required uplink and downlink throughput.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public interface IWorkingOrder
  {
    int ID { get; }
    bool ResultsExist { get; }
    string SmallCellName { get; }
    string SmallCellAddress { get; }
    double SmallCellLatitude { get; }
    double SmallCellLongitude { get; }
    double SmallCellAltitude { get; }
    double DonorLatitude { get; }
    double DonorLongitude { get; }
    double DonorAltitude { get; }
    string DonorName { get; }
    string DonorAddress { get; }
    int FreqBandID { get; }
    int CBW { get; }
    double RequiredTputUL { get; }
    double RequiredTputDL { get; }
  }
}
