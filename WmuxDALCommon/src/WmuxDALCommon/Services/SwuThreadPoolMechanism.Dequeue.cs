// The other half of SwuThreadPoolMechanism (the file with its fields calls Dequeue and counts the
// devices that run): starting the next queued device.
namespace WmuxDALCommon.Services
{
    using System.Threading;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    public partial class SwuThreadPoolMechanism
    {
        /// <summary>
        /// Takes the next device off the queue and has the controller upgrade it on a pool thread;
        /// the caller holds _lockThis. DeviceFinish makes room for the next one.
        /// </summary>
        private void Dequeue()
        {
            if (_devices.Count == 0)
                return;
            IDeviceForSwu device = _devices.Dequeue();
            _currentNumberOfDevices++;
            GlobalMethods.Log("SwuThreadPoolMechanism - Start SWU on " + device.SiteName + " (" + _currentNumberOfDevices + " running)");
            ThreadPool.QueueUserWorkItem(_controller.DoUpgradeAsYouCan, device);
        }
    }
}
