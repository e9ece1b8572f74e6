/*
 * Static entry points that start, stop, install, uninstall and reconfigure Windows services
 * described by ServiceStartParams, and that edit the snmptrap line of the Windows services file.
 * Most public methods catch exceptions, write them to Trace and return false, so callers only see
 * a bool. RunNmsTrapService is the full path for the trap receiver: it validates the parameters,
 * points the shared WinSnmpHelper at the Thrift port given in the start arguments, installs the
 * service if it is missing, then starts or restarts it depending on its status and on whether its
 * UDP port is taken.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.ServiceProcess;

namespace MultiServiceStarter
{
    public class ServiceStarter
    {
        /// <summary>
        /// Created on first access through the properties below and kept for the life of the
        /// process, so the port set in RunNmsTrapService also applies to later UpdateTrapService
        /// and GetTrapServiceVersion calls.
        /// </summary>
        private static IWinSnmpHelper _winSnmpHelper;
        private static IMbsHelper _mbsHelper;

        public static IWinSnmpHelper WinSnmpHelper
        {
            get { return _winSnmpHelper ?? (_winSnmpHelper = new WinSnmpHelper()); }
        }

        public static IMbsHelper MbsHelper
        {
            get { return _mbsHelper ?? (_mbsHelper = new MbsHelper()); }
        }

        /// <summary>
        /// Returns false on invalid parameters, on a stopped service whose UDP port is already
        /// held, or on any exception; otherwise true, even when the service was only found pending
        /// or paused.
        /// </summary>
        public static bool RunNmsTrapService(ServiceStartParams trapParams)
        {
            try
            {
                if (!trapParams.Validate())
                    return false;
                // The service serves its Thrift interface on its third start argument when that is > 0
                // (020 OnStart), so the client follows it.
                int infoPort;
                // For example, Parameters {"x", "y", "9100"} set ServerPort to 9100; with fewer
                // than three arguments, a non-number, or 0, the helper keeps its current port.
                if (trapParams.Parameters.Length > 2 && int.TryParse(trapParams.Parameters[2], out infoPort) && infoPort > 0)
                    WinSnmpHelper.ServerPort = infoPort;
			
			    var trapService = new ServiceController(trapParams.ServiceName);

                try
                {
                    // Reading Status throws when the service is not installed, and that exception
                    // is how a missing service is detected.
                    ServiceControllerStatus status = trapService.Status;
                }
                catch (Exception)
                {
                    // Installed with start = false and started here instead, because
                    // ServiceInstaller.InstallService starts without arguments and this call
                    // passes Parameters.
                    ServiceInstaller.InstallService(trapParams.Path, trapParams.ServiceName, trapParams.ServiceDisplayName, null, null, false, trapParams.IsManualStartType);
                    trapService = new ServiceController(trapParams.ServiceName);
                    // Start does not wait, so the switch below sees whatever status the service
                    // has reached by then.
                    trapService.Start(trapParams.Parameters);
                }

			    switch (trapService.Status)
			    {
				    case ServiceControllerStatus.StartPending:
					    Trace.WriteLine("Service waiting...");
					    break;
				    case ServiceControllerStatus.Stopped:
                        // A UDP port already held by another listener makes the method return
                        // false without starting the service.
                        if (trapParams.UdpPort != 0)
                        {
                            if (IsUdpPortBusy(trapParams.UdpPort))
                                return false;
                        }
					    trapService.Start(trapParams.Parameters);

					    Trace.WriteLine(trapParams.ServiceDisplayName + " Service Started...");
					    break;
				    case ServiceControllerStatus.Running:
                        // If the service is running but nothing listens on its UDP port, it is
                        // stopped, the loop waits until no process named ServiceProcessName is
                        // left, and the service is started again with the current parameters. If
                        // the port is busy, the running service is left as it is.
                        if (!IsUdpPortBusy(trapParams.UdpPort))
                        {   
                            trapService.Stop();
                            do
                            {
                            } while (Process.GetProcessesByName(trapParams.ServiceProcessName).Length != 0);

                            trapService.Start(trapParams.Parameters);
                        }
					    Trace.WriteLine(trapParams.ServiceDisplayName + " Service is currently running");
					    break;
				    default:
					    Trace.WriteLine(trapParams.ServiceDisplayName + " Service is currently paused");
					    break;
			    }
			    return true;
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.Message + "\r\n" + exception.StackTrace);
				return false;
            }
        }

        /// <summary>
        /// Starts an existing service only if it is stopped and just logs any other status. A
        /// missing service throws on Status, which gives false. Unlike RunNmsTrapService, there is
        /// no validation, install or port check.
        /// </summary>
        public static bool RunService(ServiceStartParams trapParams)
        {
            try
            {
                var service = new ServiceController(trapParams.ServiceName);

                switch (service.Status)
                {
                    case ServiceControllerStatus.StartPending:
                        Trace.WriteLine("Service waiting...");
                        break;
                    case ServiceControllerStatus.Stopped:
                        service.Start(trapParams.Parameters);

                        Trace.WriteLine(trapParams.ServiceDisplayName + " Service Started...");
                        break;
                    case ServiceControllerStatus.Running:
                        Trace.WriteLine(trapParams.ServiceDisplayName + " Service is currently running");
                        break;
                    default:
                        Trace.WriteLine(trapParams.ServiceDisplayName + " Service is currently paused");
                        break;
                }
                return true;
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.Message + "\r\n" + exception.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Requests a stop only when the service is running and does not wait for it to reach
        /// Stopped. A service that is not installed counts as success.
        /// </summary>
        public static bool StopService(string serviceName)
        {
            try
            {
                var trapService = new ServiceController(serviceName);

                try
                {
                    ServiceControllerStatus status = trapService.Status;
                }
                catch (Exception)
                {
                    Trace.WriteLine(serviceName + " Service not installed");
                    return true;
                }

                switch (trapService.Status)
                {
                    case ServiceControllerStatus.Running:
                        Trace.WriteLine(serviceName + " Service is currently running");
                        trapService.Stop();
                        break;
                    default:
                        Trace.WriteLine(string.Format("{0} Service is currently {1}", serviceName, trapService.Status));
                        break;
                }
                return true;
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.Message + "\r\n" + exception.StackTrace);
                return false;
            }
        }

        public static bool IsServiceExist(string serviceName)
        {
            // Matches the service key name (not the display name) exactly against all services on
            // the local machine; exceptions from the enumeration are not caught here.
            return ServiceController.GetServices().Any(s => s.ServiceName == serviceName);
        }

        public static bool InstallService(ServiceStartParams trapParams)
        {
            try
            {
                ServiceInstaller.InstallService(trapParams.Path, trapParams.ServiceName, trapParams.ServiceDisplayName, null, null, false, trapParams.IsManualStartType);
                return true;
            }
            catch (Exception exception)
            {
                Trace.WriteLine(trapParams.ServiceName + " Unable to Install: " + exception.Message);
                return false;
            }
        }

        /// <summary>
        /// StopService's result is ignored, so deletion is tried whatever the stop outcome.
        /// </summary>
        public static bool UnInstallService(string serviceName)
        {
            try
            {
                StopService(serviceName);
                ServiceInstaller.UnInstallService(serviceName);
                return true;
            }

            catch (Exception exception)
            {
                Trace.WriteLine(serviceName + " Unable to Uninstall: " + exception.Message);
                return false;
            }
        }

        /// <summary>
        /// Rewrites every line containing "snmptrap" in the Windows services file with udpPort and
        /// copies the other lines unchanged. Writing needs access to that file; any I/O error
        /// returns false.
        /// </summary>
        public static bool ChangeSnmpTrapPort(int udpPort)
        {
            try
            {
                string servicesFilePath = Environment.ExpandEnvironmentVariables("%systemroot%") + @"\system32\drivers\etc\services";

                if (!File.Exists(servicesFilePath))
                {
                    Trace.WriteLine("SNMP service config file not found at: " + servicesFilePath);
                    return false;
                }

                var serviceFileLines = File.ReadAllLines(servicesFilePath);
                var sb = new System.Text.StringBuilder();

                foreach (string line in serviceFileLines)
                {
                    if (line.Contains("snmptrap"))
                    {
                        // E.g. with udpPort 1162, "snmptrap 162/udp" splits into ["snmptrap",
                        // "162/udp"]; the text before '/' is replaced, and the rejoined line reads
                        // "snmptrap     1162/udp".
                        string[] lineData = line.Split(new string[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                        lineData[1] = lineData[1].Replace(lineData[1].Substring(0, lineData[1].IndexOf("/", StringComparison.Ordinal)), udpPort.ToString());
                        sb.Append(String.Join("     ", lineData) + "\r\n");
                        continue;
                    }
                    // Every rewritten line ends in CRLF, whatever its original ending.
                    sb.Append(line + "\r\n");
                }

                File.WriteAllText(servicesFilePath, sb.ToString());
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.Message + "\r\n" + exception.StackTrace);
                return false;
            }
            return true;
        }

        private static bool IsUdpPortBusy(int udpPort)
        {
            try
            {
                IPGlobalProperties ipGlobalProperties = IPGlobalProperties.GetIPGlobalProperties();
                // Lists active UDP listeners on all local addresses; a match on the port number
                // alone counts as busy, and a failed query reports the port as free.
                IPEndPoint[] ipEndPoints = ipGlobalProperties.GetActiveUdpListeners();

                return ipEndPoints.Any(p => p.Port == udpPort);
            }
            catch (Exception exception)
            {
                Trace.WriteLine(exception.Message + "\r\n" + exception.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Switches an existing service to manual start; errors are traced, not thrown.
        /// </summary>
        public static bool ChangeStartupTypeToManual(ServiceStartParams trapParams)
        {
            try
            {
                ServiceInstaller.ChangeStartMode(trapParams.ServiceName, ServiceStartMode.Manual);
                return true;
            }
            catch (Exception error)
            {
                Trace.WriteLine(error.Message + Environment.NewLine + error.StackTrace);
                return false;
            }
            
        }


        /// <summary>
        /// Kills each process with the given name, which GetProcessesByName expects without ".exe".
        /// The first failure ends the loop and returns false; finding no processes still returns
        /// true.
        /// </summary>
        public static bool KillProcess(string processName)
        {
            try
            {
	            var processes = Process.GetProcessesByName(processName);
	            foreach (var process in processes)
	            {
		            process.Kill();
	            }
            	return true;
            }
            catch (Exception exception)
            {
                Trace.WriteLine(processName + " Unable to Kill: " + exception.Message);
                return false;
            }
        }
    }

    /// <summary>
    /// Describes one service for the methods above; Parameters are the start arguments passed to
    /// ServiceController.Start.
    /// </summary>
    public class ServiceStartParams
    {
        public string Path { get; set; }
        public string ServiceName { get; set; }
        public string ServiceDisplayName { get; set; }
        public string ServiceProcessName { get; set; }
        public int UdpPort { get; set; }
        public string[] Parameters { get; set; }
        public bool IsManualStartType { get; set; }

        public ServiceStartParams()
        {
            // Defaults to an empty array, so Start(Parameters) and the Length check in
            // RunNmsTrapService work when no arguments are set.
            Parameters = new string[] {};
        }

        /// <summary>
        /// All four strings must be non-empty and UdpPort nonzero; only RunNmsTrapService calls
        /// this.
        /// </summary>
        internal bool Validate()
        {
            if (String.IsNullOrEmpty(Path) || String.IsNullOrEmpty(ServiceName) ||
               String.IsNullOrEmpty(ServiceDisplayName) || String.IsNullOrEmpty(ServiceProcessName) || UdpPort == 0)
            {
                return false;
            }
            return true;
        }
    }
}
