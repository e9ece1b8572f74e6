using BrireNor.WinForm;
using WmuxDALIntefaces;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Opens a unit without one-time-password support for the upgrade's transfers: 017's security
    /// release (an ICMP opening that the security timer repeats while the run lasts).
    /// </summary>
    public static class SwuSecurityHelper
    {
        public static void AddIpForSecurityRelease(IDeviceForSwu device)
        {
            CSWUHandler.StartSecurityTimer();
            CSWUHandler.AddIPForSecurityRelease(device.IpAddress);
        }
    }
}
