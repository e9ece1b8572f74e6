/*
 * Wraps an ISyncDevice in an ObjectViewModel, adding nothing beyond the base constructor.
 */
using LogoFX.ViewModels;
using Telerik.Windows.Data;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class SyncInfoViewModel : ObjectViewModel<ISyncDevice>
    {
        public SyncInfoViewModel(ISyncDevice device)
            : base(device)
        {
        }
    }

}
