/*
 * Commissioning working order: the base WorkingOrder plus a sector identifier and frequency.
 */
namespace WmuxDALImpl.Fta.Data
{
    using WmuxDALIntefaces.Fta;
    using WmuxDALIntefaces.Fta.Data;

    public class CommissioningWorkingOrder : WorkingOrder, ICommissionWorkingOrder
    {
        public string SectorID { get; set; }

        public double Frequency { get; set; }
    }
}
