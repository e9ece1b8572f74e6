using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using MultiServiceStarter;
using Caliburn.Micro;
using IpHlpApidotnet;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxSnmpMng
{
    public class CTrapCatcherFromTrapService : CTrapCatcher, IDisposable
    {
        private readonly SnmpApiHelper _snmpApiHelper;

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="CTrapCatcherFromTrapService"/> class.
        /// </summary>
        private CTrapCatcherFromTrapService()
           : base()
        {
            _snmpApiHelper = new SnmpApiHelper();
        }
        #endregion

        #region Private methods
		void IDisposable.Dispose()
		{
		    Dispose();
		}
        /// <summary>
        /// Get instance of CTrapCatcherFromTrapService (singleton)
        /// </summary>
        /// <returns></returns>
        public static CTrapCatcher GetInstance()
        {
            // Not guarded against concurrent first calls; the instance is shared through the base
            // class field, so later calls return whatever catcher is stored there.
            return m_instance ?? (m_instance = new CTrapCatcherFromTrapService());
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Stop "TrapCatcher" thread.
        /// </summary>
        public override void StopServer()
        {
            // The handler is removed after stopping so a restart does not subscribe TrapTreatment
            // twice.
            _snmpApiHelper.StopServer(ref m_isStarted);
            _snmpApiHelper.ReceivedTrap -= TrapTreatment;
        }

        /// <summary>
        /// Start "TrapCatcher" thread.
        /// </summary>
        /// <param name="trapPort">The current trap catcher port.</param>
        public override bool StartServer(int trapPort)
        {
            // The Windows trap services must be prepared first; if that fails the listener is not
            // started.
            if (!RunTrapServices(trapPort))
                return false;

            // The handler is attached only after a successful start.
            bool started = _snmpApiHelper.StartServer(trapPort, ref m_isStarted);
            if (started)
                _snmpApiHelper.ReceivedTrap += TrapTreatment;

            return started;
        }

        #endregion
        #region Home methods

        /// <summary>
        /// An installed NMSTrapService with a major version below this is stopped and its files
        /// replaced.
        /// </summary>
        private const int NMS_TRAP_VERSION = 5;
        private static bool RunTrapServices(int trapPort)
        {
            try
            {
                var log = string.Empty;
                //port for naming service (client ip-odu, listen this port)
                var port = string.Empty;
                //port for communication from naming service
                var infoPort = string.Empty;
                //if GSnmpD has been instsalled, than we won't start NMSTrapService
                var isGsnmpdRunning = false;

                GlobalMethods.GetRegistryValues("TrapServicePort", ref port, "Advanced");
                //NMS_TRAP_INFO_SERVICE_PORT_KEY
                GlobalMethods.GetRegistryValues("TrapInfoServicePort", ref infoPort, "Advanced");

                //destination folder for trap service
                var destinationFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) +
                    "\\NMSTrapService";
                int nmsServicePort;
                // When the registry value is missing or not a number, port 9004 is used.
                if (!int.TryParse(port, out nmsServicePort))
                    nmsServicePort = 9004; //default value

                var nmsTrapParams = new ServiceStartParams
                {
                    Path = destinationFolder + "\\NMSTrapService.exe",
                    ServiceDisplayName = @"NMS Trap",
                    ServiceName = "nmstrap",
                    ServiceProcessName = "NMSTrapService",
                    UdpPort = trapPort,
                    IsManualStartType = true, //instll manual, due to gsnmpd services is main
                    Parameters = new string[] { trapPort.ToString(), port, infoPort }
                };

                var snmpTrapParams = new ServiceStartParams
                {
                     //c:\\WINDOWS\\system32\\snmptrap.exe might not be provided some times with the package
                    Path = @"C:\WINDOWS\system32\snmptrap.exe", 
                    ServiceDisplayName = @"SNMP Trap",
                    ServiceName = "snmptrap",
                    ServiceProcessName = "snmptrap",
                    IsManualStartType = false,
                    UdpPort = nmsServicePort
                };
                
                // A running "crserv" process means the other services are installed; then
                // NMSTrapService is neither replaced nor started, and only snmptrap is ensured.
                var crservProcs = Process.GetProcessesByName("crserv");
                if (crservProcs.Length != 0)
                    isGsnmpdRunning = true;

                if (!isGsnmpdRunning)
                {
                    var servProcs = Process.GetProcessesByName("NMSTrapService");
                    if (servProcs.Length != 0)
                    {
                        string version = null;
                        int currentMajorVersion = ServiceStarter.WinSnmpHelper.GetTrapServiceVersion(out version);
                        // A version of -1 means the query failed; the message is logged and, being
                        // below the limit, the service is still stopped and refreshed.
                        if (currentMajorVersion == -1)
                            ErrorLogger.AddToLog(version, string.Empty);

                        if (currentMajorVersion < NMS_TRAP_VERSION)
                        {
                            //just stop in current version 9.5.9
                            if (currentMajorVersion == 1)
                                ServiceStarter.ChangeStartupTypeToManual(nmsTrapParams);
                            
                            if (!ServiceStarter.StopService(nmsTrapParams.ServiceName))
                                return false;
                            //delete all files in the directory
                            if (!CreateServiceDirectory(destinationFolder))
                                return false;
                        }
                    }
                    else
                    {
                        //delete all files in the directory
                        if (!CreateServiceDirectory(destinationFolder))
                            return false;
                    }
                }

                var netWatcher = new CNetWatcher();
                if (isGsnmpdRunning)
                {
                    var snmpTrapProcs = Process.GetProcessesByName("snmptrap");
                    //start snmptrap service and check it thru registry
                    if (snmpTrapProcs.Length == 0)
                    {
                        // With those services present, snmptrap listens on the trap port itself
                        // instead of the NMS service port.
                        snmpTrapParams.UdpPort = trapPort;
                        if (!RunSnmpTrapService(snmpTrapParams, trapPort, netWatcher))
                            return false;
                    }
                }
                else
                {                    
                    //take a close look to snmp trap port trought registry
                    var servicePid = new IPEndPoint(IPAddress.Any, trapPort);
                    var netRow = netWatcher.GetProcessThatCatchPort(servicePid);

                    //if trap service is listening default snmp port
                    //stop it, change snmp port in registry, run nms trap service and start snmptrap service again
                    if (netRow.dwProcessId > 0 && netRow.ProcessName.Equals("snmptrap"))
                    {
                        if (!StartSnmpTrapService(snmpTrapParams, nmsServicePort))
                            return false;

                        if (!ServiceStarter.RunNmsTrapService(nmsTrapParams))
                            return false;
                    }
                    else //just start nms trap service and snmp service
                    {
                        if (!ServiceStarter.RunNmsTrapService(nmsTrapParams))
                            return false;

                        if (!RunSnmpTrapService(snmpTrapParams, nmsServicePort, netWatcher))
                            return false;
                    }
                }
                
                // The default port is passed as -1, the same value UpdateTrapService is given
                // elsewhere in this code.
                if (nmsServicePort.Equals(9004))
                    nmsServicePort = -1;

                var user =  IoC.Get<IRuntimeSettings>().TrapUser;
                var password = IoC.Get<IRuntimeSettings>().TrapPassword;
                var authProtocol = IoC.Get<IRuntimeSettings>().GetAuthProtocol(IoC.Get<IRuntimeSettings>().AuthenticationMode);
                var privProtocol = GlobalMethods.GetPrivacyModeAsString(IoC.Get<IRuntimeSettings>().PrivacyMode);
                //changed to notice log for successful output

                var updated = ServiceStarter.WinSnmpHelper.UpdateTrapService(user,password, authProtocol, privProtocol, out log, nmsServicePort);
                ErrorLogger.addToLog(log, string.Empty, updated ?  LogLevel.Notice :  LogLevel.Error);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }

            return true;
        }

        private static bool CreateServiceDirectory(string destinationFolder)
        {
            try
            {
                if (!Directory.Exists(destinationFolder))
                    Directory.CreateDirectory(destinationFolder);

                //copy trap services and dll's from the application folder
                var sourceFolder = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                //this copy existing found files and skip from updating files that does not exist
                if (File.Exists(Path.Combine(sourceFolder, "NMSTrapService.exe")))
                {
                    //overrite old trap service & dll
                    File.Copy(sourceFolder + "\\NMSTrapService.exe", destinationFolder + "\\NMSTrapService.exe", true);
                    File.Copy(sourceFolder + "\\Dart.Snmp.dll", destinationFolder + "\\Dart.Snmp.dll", true);
                    File.Copy(sourceFolder + "\\Thrift.dll", destinationFolder + "\\Thrift.dll", true);
                    File.Copy(sourceFolder + "\\TrapInfoService.dll", destinationFolder + "\\TrapInfoService.dll", true);
                }
                
                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        private static bool RunSnmpTrapService(ServiceStartParams snmpTrapParams, int servicePort, CNetWatcher netWatcher)
        {
            //take a close look to snmp trap port trought registry
            var servicePid = new IPEndPoint(IPAddress.Any, servicePort);
            var netRow = netWatcher.GetProcessThatCatchPort(servicePid);

            //if trap service is listening default snmp port
            //stop it, change snmp port in registry, run nms trap service and start snmptrap service again
            if (netRow.dwProcessId > 0 && netRow.ProcessName.Equals("snmptrap"))
            {
                if (!ServiceStarter.RunNmsTrapService(snmpTrapParams))
                    return false;
            }
            else
            {
                if (!StartSnmpTrapService(snmpTrapParams, servicePort))
                    return false;
            }
            return true;
        }

        private static bool StartSnmpTrapService(ServiceStartParams snmpTrapParams, int port)
        {
            //try to stop trap service
            if (!ServiceStarter.StopService(snmpTrapParams.ServiceName))
                return false;

            //change default snmp port
            if (!ServiceStarter.ChangeSnmpTrapPort(port))
                return false;

            return ServiceStarter.RunNmsTrapService(snmpTrapParams);
        }
        #endregion
    }
}
