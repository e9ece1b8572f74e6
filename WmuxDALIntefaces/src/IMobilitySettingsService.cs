/*
 * Registers and deregisters mobility devices, and each call reports its outcome through an
 * Action<bool> callback. Deregistration takes an upload configuration and a list of int entries to
 * remove. Registration takes settings, a device, a count and a registration type.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IMobilitySettingsService
    {
        void DeregisterMobilityDevices(IBtsUploadConfiguration device, List<int> mobilityDevicesToDeregister,
                                       System.Action<bool> callback);

        void RegisterMobilityDevices(IMobilitySettings mobilitySettings, IDevice device, int mobilityCount, int registrationType,
                                     System.Action<bool> callback);
    }
}
