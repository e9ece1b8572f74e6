using System;
using System.Threading;
using BrireNor.UpgradeTools;
using WmuxCommonCS;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Moves a dual (VxWorks) unit to the Linux release of the package: the Linux image is put where
    /// the program's FTPS server serves it (account oduswu), the unit is set to upgrade mode, which
    /// has it fetch and install the image, and its conversion state (read by its monitoring,
    /// SwuSnmpBasedDeviceBase.VxWorks2LinuxStatus) is followed until it completes or fails.
    /// </summary>
    public class VxWorks2LinuxUpgradeHelper
    {
        private static readonly TimeSpan MaxDuration = TimeSpan.FromMinutes(30);
        private readonly ISnmpBasedDeviceForSwu _device;
        private readonly PackageServiceProvider _packageService;

        public VxWorks2LinuxUpgradeHelper(ISnmpBasedDeviceForSwu device, PackageServiceProvider packageService)
        {
            _device = device;
            _packageService = packageService;
        }

        public void DoVxWorks2LinuxUpgrade()
        {
            long size;
            _device.Status = SwuStatus.UploadPackageToFtp;
            if (!FtpHelperMethods.UploadPackageToFtpServer(GlobalMethods.GetSwuUlcSourceFilePath(false), out size))
            {
                _device.Status = SwuStatus.FailedToUploadPackagetoFtpServer;
                return;
            }
            GlobalMethods.Log(string.Format("VxWorks to Linux: {0} ({1} bytes) for {2}, release {3}", FtpHelperMethods.RestoreFileName, size,
                _device.IpAddress, _packageService != null ? _packageService.AvailableRelease : string.Empty), false);
            _device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.SWU_NOW);
            _device.Status = SwuStatus.SwUpgrading;
            _device.Progress = 40;

            var snmpDevice = _device as SwuSnmpBasedDeviceBase;
            DateTime end = DateTime.Now + MaxDuration;
            while (snmpDevice != null && DateTime.Now < end)
            {
                switch (snmpDevice.VxWorks2LinuxStatus)
                {
                    case GlobalConsts.VxWorks2LinuxStatus.Completed:
                        _device.IsFinishedSuccessfully = true;
                        _device.Progress = 100;
                        _device.Status = SwuStatus.SwuFinishedSuccessfully;
                        return;
                    case GlobalConsts.VxWorks2LinuxStatus.Error:
                    case GlobalConsts.VxWorks2LinuxStatus.VxWorks2LinuxFail:
                        _device.DescriptionStatus = snmpDevice.VxWorks2LinuxErrorData;
                        _device.Status = SwuStatus.UpgradeSwuFailed;
                        return;
                }
                Thread.Sleep(5000);
            }
            _device.Status = SwuStatus.DownloadFailedDoeToTimeout;
        }
    }
}
