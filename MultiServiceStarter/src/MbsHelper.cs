/*
 * Makes sure the ToolsFtpsSrv Windows service is running, and stops it on request. When a process
 * named crserv is running, an existing service is only started, never installed. Otherwise, if the
 * service control manager does not list the service, it is first installed with manual start type
 * from ToolsFtpsSrv.exe beside this assembly. Installing and starting go through ServiceStarter's
 * static helpers.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.ServiceProcess;

namespace MultiServiceStarter
{
    public class MbsHelper : IMbsHelper
    {
        public bool RunFtpService()
        {
            // With crserv running, no install is tried, so if the service is missing,
            // IsServiceRunning returns false and RunService then fails and returns false.
            if (Process.GetProcessesByName("crserv").Length != 0)
            {
                if (!IsServiceRunning("ToolsFtpsSrv"))
                    return RunToolsFtpsSrv();
            }
            else
            {
                if (ServiceStarter.IsServiceExist("ToolsFtpsSrv"))
                {
                    if (!IsServiceRunning("ToolsFtpsSrv"))
                        return RunToolsFtpsSrv();
                }
                else
                {
                    var serviceParams = new ServiceStartParams()
                    {
                        Path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\ToolsFtpsSrv.exe",
                        ServiceDisplayName = "Tools FTPS Service",
                        ServiceName = "ToolsFtpsSrv",
                        ServiceProcessName = "ToolsFtpsSrv.exe",
                        IsManualStartType = true
                    };
                    // The install result is ignored; RunService's result alone decides the return
                    // value, and it is false if the service still cannot be opened.
                    ServiceStarter.InstallService(serviceParams);
                    return ServiceStarter.RunService(serviceParams);
                }
            }

            // Reached only when the service was already running, so nothing needed starting.
            return true;
        }

        public bool StopFtpService()
        {
            try
            {
                // Stop is only requested when crserv is absent; ServiceController.Stop throws if
                // the service is missing or cannot be stopped, and that gives false.
                if (Process.GetProcessesByName("crserv").Length == 0)
                {
                    var ftpsService = new ServiceController("ToolsFtpsSrv");
                    ftpsService.Stop();
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        internal bool RunToolsFtpsSrv()
        {
            var serviceParams = new ServiceStartParams()
            {
                ServiceDisplayName = "Tools FTPS Service",
                ServiceName = "ToolsFtpsSrv",
                ServiceProcessName = "ToolsFtpsSrv.exe"
            };

            return ServiceStarter.RunService(serviceParams);
        }

        internal bool IsServiceRunning(string serviceName)
        {
            var service = new ServiceController(serviceName);
            try
            {
                // Any failure to query the status, such as an unknown service name, counts as not
                // running.
                return service.Status == ServiceControllerStatus.Running;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
