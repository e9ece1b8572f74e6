/*
 * Extends the SNMP-based upgrade file list for these devices. When the package supports the web
 * interface, it adds the two web interface component files to whatever the base controller filled.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;

namespace BrireNor.UpgradeTools
{
    internal class UpgradeProcessControllerGss : UpgradeSnmpBasedProcessController
    {
        public UpgradeProcessControllerGss(ISoftwareUpgradeProvider provider, PackageServiceProvider packageService)
            : base(provider, packageService)
        {
        }

        protected override bool FillDeviceFilesToUpload(ISnmpBasedDeviceForSwu device)
        {
            // If the base fill fails, nothing is added and false is returned.
            var fill = base.FillDeviceFilesToUpload(device);

            if (!fill)
            {
                return false;
            }

            if (m_packageSevice.IsWebIntSupported)
            {
                // Both web interface paths are appended after the base entries, in this order.
                device.TextFiles.AddRange(new List<string>
                {
                    // web interface
                    "/MNG/WIComp",
                    "/MNG/WICompOEM"
                });
            }

            return true;
        }
    }
}
