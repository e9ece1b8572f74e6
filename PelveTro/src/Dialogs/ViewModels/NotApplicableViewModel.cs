/*
 * A page view model that adds no behaviour to PageViewModel; it only passes the device to the base
 * constructor.
 */
using LogoFX.ViewModels;
using Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    internal class NotApplicableViewModel : PageViewModel
    {
        public NotApplicableViewModel(IDevice device)
            : base(device)
        { }
    }
}
