namespace WmuxDALImpl
{
    using WmuxDALIntefaces;
    using WmuxDALCommon;

    /// <summary>
    /// Shares the generic table list, holding IPerformanceData rows.
    /// </summary>
    public class CBasicPerfDataList : CTableDataList<IPerformanceData>
    {
        /// <summary>Header of the ten columns that BasicPerfData.ToRawString writes, in its order.</summary>
        public override string GetTitle(string delimeter = "\t")
        {
            return string.Join(delimeter, new[] { "Integrity", "Date & Time", "UAS", "ES", "SES", "BBE", "Rx MBytes", "Tx MBytes",
                "Traffic Thresh", "Active Seconds" }) + delimeter + System.Environment.NewLine;
        }
    }
}
