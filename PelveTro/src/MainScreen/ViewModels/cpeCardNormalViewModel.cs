/*
 * Holds a device and runtime settings for the normal-size CPE card view to bind to; both remain
 * settable after construction.
 */
using WmuxDALIntefaces;
using LogoFX.ViewModels;

namespace PelveTro.MainScreen.ViewModels
{
    public class CpeCardNormalViewModel
    {
        public CpeCardNormalViewModel(IDevice model, IRuntimeSettings settings)
        {
            Model = model;
            RuntimeSettings = settings;
        }

        public IDevice Model { get; set; }
        public IRuntimeSettings RuntimeSettings { get; set; }
    }
}
