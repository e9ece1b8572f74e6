/*
 * Attaches a label, fixed at construction, to an allocation and traffic pair for one chart series.
 */
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class AiuAllocationChart : AiuAllocationData, IAiuAllocationChart
    {
        public AiuAllocationChart(string label)
        {
            Label = label;
        }

        public string Label
        {
            get;
            private set;
        }
    }
}
