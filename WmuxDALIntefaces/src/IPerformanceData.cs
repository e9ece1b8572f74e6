/*
 * One performance table row: an integrity flag, a writable date and time string, and UAS, ES, SES
 * and BBE values as strings.
 */
namespace WmuxDALIntefaces
{
    public interface IPerformanceData : ITableDataItem
    {
        bool Integrity { get; }
        string DateAndTime { get; set; }
            
        string UAS { get; }
        string ES { get; }
        string SES { get; }

        string BBE { get; }
    }
}
