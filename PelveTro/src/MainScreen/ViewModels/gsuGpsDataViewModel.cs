/*
 * Reuses the GPS data view for a device, with IsGsu always true to mark the GSU case.
 */
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    [UseView("GpsDataView")]
    public class GsuGpsDataViewModel : GpsDataViewModel
    {
        public override bool IsGsu
        {
            get { return true; }
        }

        public GsuGpsDataViewModel(IDevice cpeDirect) : base(cpeDirect)
        {
        }
    }
}
