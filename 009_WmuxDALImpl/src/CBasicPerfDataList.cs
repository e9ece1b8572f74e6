namespace WmuxDALImpl
{
    using WmuxDALIntefaces;
    using WmuxDALCommon;

    /// <summary>
    /// Shares the generic table list, holding IPerformanceData rows.
    /// </summary>
    public class CBasicPerfDataList : CTableDataList<IPerformanceData>
    {
    }
}
