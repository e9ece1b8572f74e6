/*
 * A WebUpdatesManager whose UpdateValuesList only calls the base, with _device exposed as
 * I2KDevice.
 */
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class WebUpdates2K:WebUpdatesManager
    {
        protected override void UpdateValuesList()
        {
            base.UpdateValuesList();
        }
        private I2KDevice Device
        {
            get { return (I2KDevice)_device; }
        }
    }
}
