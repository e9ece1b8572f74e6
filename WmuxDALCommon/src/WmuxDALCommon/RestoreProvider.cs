/*
 * Reuses the software upgrade provider for restore, exposing one restorable device from its
 * inherited upgrade device list.
 */
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.SwuAPI;

namespace WmuxDALCommon
{
    public class RestoreProvider: SoftwareUpgradeProvider, IRestoreProvider
    {
        public RestoreProvider(IBLService snmpService)
            :base(snmpService)
        {
        }

        public IRestorable DeviceToRestore
        {
            // Only the first listed device is returned; any others are ignored.
            get { return DevicesForSwu[0]; }
        }
    }
}
