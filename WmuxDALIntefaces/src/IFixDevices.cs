/*
 * Model that holds fix-device settings in a dictionary keyed by int.
 */
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IFixDevices : IModel
    {
        Dictionary<int, IFixDeviceSettings> FixDevicesSettings { get; }
    }
}
