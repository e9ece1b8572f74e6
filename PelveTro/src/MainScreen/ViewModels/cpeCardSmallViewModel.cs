/*
 * Holds a device and runtime settings for the small CPE card view to bind to; both remain settable
 * after construction.
 */
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class CpeCardSmallViewModel
    {
        public CpeCardSmallViewModel(IDevice model, IRuntimeSettings settings)
        {
            Model = model;
            RuntimeSettings = settings;
        }

        public IDevice Model { get; set; }
        public IRuntimeSettings RuntimeSettings { get; set; }
    }
}
