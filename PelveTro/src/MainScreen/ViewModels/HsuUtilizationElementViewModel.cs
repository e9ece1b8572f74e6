using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// One HSU in the sector utilization view: its allocation against the sector (sector-related) and
    /// against its own allocation (HSU-based), now and over time, as the utilization charts show them.
    /// </summary>
    public class HsuUtilizationElementViewModel : ObjectViewModel<ICpeRemote>
    {
        public HsuUtilizationElementViewModel(ICpeRemote cpe)
            : base(cpe)
        {
        }

        private IHsuUtilizationElement Element
        {
            get { return Model.UtilizationElement; }
        }

        public object ChartSectorAllocation
        {
            get { return Element.SectorAllocation; }
        }

        public object ChartSectorAllocationHistory
        {
            get { return new[] { Element.SectorHistoryUp, Element.SectorHistoryDown }; }
        }

        public object ChartAllocation
        {
            get { return Element.Allocation; }
        }

        public object ChartAllocationHistory
        {
            get { return new[] { Element.AllocationHistoryUp, Element.AllocationHistoryDown }; }
        }
    }
}
