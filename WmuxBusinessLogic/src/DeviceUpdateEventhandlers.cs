/*
 * Declares handler signatures for device monitor data updates and for unsupported release
 * detection.
 */
namespace WmuxBusinessLogic
{
    public delegate void DeviceMonitorDataUpdatedEventHandler(object sender, DeviceMonitorDataUpdatedEventArgs e);

    public delegate void UnsupportedReleaseEventHandler(object sender, UnsupportedReleaseEventArgs e);

}
