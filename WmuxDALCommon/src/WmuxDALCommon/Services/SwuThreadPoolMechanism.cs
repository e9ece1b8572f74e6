/*
 * Runs the upgrade of queued devices with a cap on how many run at once. RunSwu starts devices
 * from the queue until _currentNumberOfDevices reaches the cap or the queue empties, pausing five
 * seconds between starts. DeviceFinish lowers the count, starts the next queued device and, once
 * the count is zero or less, calls the completion action. Both methods hold the same lock, so a
 * DeviceFinish call waits until RunSwu's start loop, sleeps included, has ended.
 */
namespace WmuxDALCommon.Services
{
    using WmuxCommonCS;

    using System.Collections.Generic;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;
    using System;
    using System.Threading;
    using System.Linq;

    public partial class SwuThreadPoolMechanism
    {
        private IUpgradeProcessController _controller;

        private Queue<IDeviceForSwu> _devices;

        private int _maxDevicesOnTheSameTime;
        
        private int _currentNumberOfDevices;

        private object _lockThis = new Object();

        private Action _waitForAllAndProcessHbs;

        /// <summary>
        /// The device list is copied into a new queue, so later changes to the list have no effect
        /// here.
        /// </summary>
        public SwuThreadPoolMechanism(List<IDeviceForSwu> devices, int maxDevicesOnTheSameTime, IUpgradeProcessController controller, Action WaitForAllAndProcessHbs)
        {
            _devices = new Queue<IDeviceForSwu>(devices);
            _maxDevicesOnTheSameTime = maxDevicesOnTheSameTime;
            _currentNumberOfDevices = 0;
            _controller = controller;
            _waitForAllAndProcessHbs = WaitForAllAndProcessHbs;
        }

        public void RunSwu()
        {
            lock (_lockThis)
            {

                GlobalMethods.Log("SwuThreadPoolMechanism - Run Swu Thread Pool Mechanism with limit of max " + _maxDevicesOnTheSameTime + " devices");

                // An empty list calls the completion action at once. With a cap of zero or less
                // the loop below never starts a device.
                if ((_devices.Any()) == true)
                {
                    while (_currentNumberOfDevices < _maxDevicesOnTheSameTime)
                    {
                        if (_devices.Any())
                        {
                            Dequeue();
                            Thread.Sleep(5000);
                        }
                        else
                        {
                            break;
                        }
                    }
                }
                else
                {
                    GlobalMethods.Log("SwuThreadPoolMechanism -  There is no HSU devices in the SWU list");
                    _waitForAllAndProcessHbs();
                }
            }
        }

        public void DeviceFinish(IDeviceForSwu device)
        {
            lock (_lockThis)
            {

                GlobalMethods.Log("SwuThreadPoolMechanism - Device " + device.SiteName + " finish SWU process");

                _currentNumberOfDevices--;

                if (_devices.Any())
                {
                    Dequeue();
                }

                // Checked after the dequeue, so the completion action fires only when no device is
                // still counted as running.
                if (_currentNumberOfDevices <= 0)
                {
                    GlobalMethods.Log("SwuThreadPoolMechanism - All HSU devices is finished");
                    _waitForAllAndProcessHbs();
                }
            }
        }
    }
}
