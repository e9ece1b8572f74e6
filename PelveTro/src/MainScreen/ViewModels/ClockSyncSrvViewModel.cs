/*
 * Wraps a base station as the clock synchronization service view model; the point-to-point variant
 * also carries the CPE device passed with it, readable through Cpe.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class ClockSyncSrvViewModel : ObjectViewModel<IBts>
    {
        public ClockSyncSrvViewModel(IBts bts): base(bts)
        {
        }
    }

    public class ClockSyncSrvPtPViewModel : ClockSyncSrvViewModel
    {
        public ClockSyncSrvPtPViewModel(IBts bts, ICpePtp cpe)
            : base(bts)
        {
            Cpe = cpe;
        }

        public ICpePtp Cpe { get; private set; }
    }
}
