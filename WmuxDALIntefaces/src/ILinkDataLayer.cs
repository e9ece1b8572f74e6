/*
 * Extends IUserDataLayer with local, remote and master devices. Its geo-location updates, for all
 * devices or for one, report a bool through a ResultCallback.
 */
using LogoFX.Async;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ILinkDataLayer : IUserDataLayer
    {
        ICpe2KLocal LocalCpe { get; }

        ICpe2KRemote RemoteCpe { get; }

        I2KDevice MasterCpe { get; }

        void UpdateDevicesGeoLocation(ResultCallback<bool> callback);

        void UpdateDeviceGeoInformation(IDevice device, ResultCallback<bool> callback);
    }
}
