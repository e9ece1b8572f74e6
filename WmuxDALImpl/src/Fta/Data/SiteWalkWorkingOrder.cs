/*
 * A working order for a site walk, adding a spectrum test duration.
 */
namespace WmuxDALImpl.Fta.Data
{
    using WmuxDALIntefaces.Fta.Data;
    
    public class SiteWalkWorkingOrder : WorkingOrder, ISiteSurveyWorkingOrder
    {
        public int SpectrumTestDuration{ get; set; }
    }
}
