/*
 * Commissioning working order: adds a sector identifier and a frequency to the common order
 * fields.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public interface ICommissionWorkingOrder : IWorkingOrder
  {
    string SectorID { get; }
    double Frequency { get; }
  }
}
