/*
 * Adapts the web updates manager for sync devices, leaving value-list refreshing to the base
 * implementation.
 */
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class WebUpdatesSync : WebUpdatesManager
    {

        protected override void UpdateValuesList()
        {
            base.UpdateValuesList();

        }

        private ISyncDevice Device
        {
            get
            {
                // The cast throws InvalidCastException when the inherited device does not
                // implement ISyncDevice.
                return (ISyncDevice)_device;
            }
        }
    }

}
