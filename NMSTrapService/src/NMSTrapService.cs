/*
 * Runs as a Windows service that listens for SNMP traps on IPv4 and IPv6 and forwards each
 * received message through a local agent to a destination port on 127.0.0.1. It also exposes a
 * loopback Thrift endpoint through which a client can add SNMPv3 users, change the destination
 * port or read the version. OnStart fixes the ports, StartTrapServer builds the two managers, the
 * agent and the Thrift server, and only then are the manager error handlers attached. Received
 * messages travel MessageReceived, then SendNotification, then SendTrap. Undecodable messages
 * carrying either enterprise id are turned into a new trap by CheckAndSendMyTrap. Failures during
 * start, stop, forwarding and logger setup are caught and logged rather than rethrown.
 */
using System;
using System.Diagnostics;
using System.ServiceProcess;
using System.Threading;
using Dart.Snmp;
using SimpleType = Dart.Snmp.SimpleType;
using Thrift;
using Thrift.Server;
using Thrift.Transport;
using TrapInfo;
using TrapInfo.Thrift;

namespace NMSTrapService
{
    internal partial class NMSTrapService : ServiceBase, TrapInfoService.Iface
    {
        #region Initialization

        public NMSTrapService()
        {
            ServiceName = "nmstrap";
            // With _isDebug false the event log is set up here, so Log can write entries from the
            // first OnStart message on.
            if (!_isDebug) InitServiceLogger();
        }

        public static void Main()
        {
            Run(new NMSTrapService());
        }

        /// <summary>
        /// Start the operation of the service.
        /// </summary>
        private void Start()
        {
            // Passing null skips argument parsing, so the defaults apply: traps on 162, forwarding
            // to 9004 and Thrift on 9024.
            OnStart(null);
        }

        /// <summary>
        /// Start the service
        /// </summary>
        /// <param name="args">
        /// Optional trap port, destination port and internal proxy port
        /// </param>
        protected override void OnStart(string[] args)
        {
            var trapPort = 162;
            var serverPort = 9024;
            // DEST_PORT stays -1 until this point, and SendTrap drops every message while it is
            // not positive.
            DEST_PORT = 9004;

            // Arguments are positional: trap port, destination port, then Thrift port. An
            // unparsable or non-positive entry keeps its default, so {"1162","abc","9100"} gives
            // trap port 1162, destination 9004 and Thrift port 9100.
            if (args != null)
            {
                int value;

                if (args.Length > 0 && int.TryParse(args[0], out value) && value > 0) trapPort = value;
                if (args.Length > 1 && int.TryParse(args[1], out value) && value > 0) DEST_PORT = value;
                if (args.Length > 2 && int.TryParse(args[2], out value) && value > 0) serverPort = value;
            }
            StartTrapServer(trapPort, serverPort);
            // Handlers attach only after StartTrapServer, because the managers they hook are
            // created there.
            AddManagerEvents();
        }

        /// <summary>
        /// Stop service from running
        /// </summary>
        protected override void OnStop()
        {
            try
            {
                // Handlers are detached before the managers close, and every field is null-checked
                // because a failed start may have left some of them unset.
                RemoveManagerEvents();
                if (_snmpMgrV4 != null) _snmpMgrV4.Close();
                if (_snmpMgrV6 != null) _snmpMgrV6.Close();
                if (_agent != null) _agent.Close();
                if (_server != null)
                {
                    _server.Stop();
                    // Clearing _server keeps a repeated stop from calling Stop on it again.
                    _server = null;
                }
                Log("NMS Trap Service stopped.", EventLogEntryType.Information);
            }
            catch (Exception ex)
            {
                Log("Failed to stop NMS Trap Service\n" + ex.Message, EventLogEntryType.Error);
            }
        }

        /// <summary>
        /// Starts TrapOid server on a specified port
        /// </summary>
        /// <param name="trapPort">Local TrapOid server port to listen to SNMP Traps</param>
        /// <param name="serverPort">The port where SNMP Proxy waits to receive remote PDUs from NMS application</param>
        private void StartTrapServer(int trapPort, int serverPort)
        {
            try
            {
                _snmpMgrV4 = new Manager();
                _snmpMgrV6 = new Manager();
                _agent = new Agent();

                // Both managers bind the same trap port, one on the IPv4 wildcard and one on the
                // IPv6 wildcard, and both deliver to MessageReceived, so traps from either family
                // take the same forwarding path.
                _snmpMgrV4.Start(MessageReceived, new IPEndPoint(System.Net.IPAddress.Any, trapPort));
                _snmpMgrV6.Start(MessageReceived, new IPEndPoint(System.Net.IPAddress.IPv6Any, trapPort));
                Log("Catcher started on " + trapPort + " port.", EventLogEntryType.Information);

                // The agent gets no callback and only sends: it is bound to AgentLocalPort and is
                // the socket SendTrap forwards through.
                _agent.Start(null, new IPEndPoint(System.Net.IPAddress.Any, AgentLocalPort), false);
                Log("Agent started on " + AgentLocalPort + " port toward " + DEST_PORT + " port.",
                    EventLogEntryType.Information);

                var processor = new TrapInfoService.Processor(this);
                // The Thrift listener binds loopback only, so just local clients reach the Iface
                // methods; 1000 is the client timeout passed to TServerSocket.
                var serverTransport = new TServerSocket(
                    new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, serverPort), 1000);

                _server = new TSimpleServer(processor, serverTransport);
                Log("Internal proxy started on " + serverPort + " port.", EventLogEntryType.Information);

                // Serve blocks while the server runs, so it runs on its own thread to let OnStart
                // return to the service controller.
                var myThread = new Thread(() =>
                {
                    try
                    {
                        _server.Serve();
                    }
                    catch (Exception)
                    {
                        Log("Failed to start update info service.\n Restart NMS Trap service.", EventLogEntryType.Error);
                    }
                });
                myThread.Start();
                Log("NMS Trap Service started.", EventLogEntryType.Information);
            }
            catch (Exception ex)
            {
                Log("Error Starting Service " + ex.Message, EventLogEntryType.Error);
            }
        }

        /// <summary>
        ///     DartManager listeners
        /// </summary>
        private void AddManagerEvents()
        {
            _snmpMgrV4.Error += DartManager_Error;
            _snmpMgrV6.Error += DartManager_Error;
        }

        private void RemoveManagerEvents()
        {
            if (_snmpMgrV4 != null) _snmpMgrV4.Error -= DartManager_Error;
            if (_snmpMgrV6 != null) _snmpMgrV6.Error -= DartManager_Error;
        }

        private void DartManager_Error(object sender, ErrorEventArgs e)
        {
            // A decoding failure is written only to trace output (isTest true), not to the event
            // log, and may still yield a replacement trap.
            if (e.GetException() is DecodingException)
            {
                var ex = (DecodingException)e.GetException();
                var origin = ex.Origin.ToString();
                Log("There was a decoding exception from " + origin + ":\r\n" + ex.Message, EventLogEntryType.Error,
                    true);
                CheckAndSendMyTrap(ex);
            }
            else
            {
                Log(e.GetException().Message, EventLogEntryType.Error);
            }
        }

        private void CheckAndSendMyTrap(DecodingException dEx)
        {
            // The check below reads bytes 30 and 31, so shorter or missing payloads produce
            // nothing.
            if (dEx.EncodedMessage == null || dEx.EncodedMessage.Length < 32)
            {
                return;
            }
            var first = String.Format("{0:x2}",
            Convert.ToUInt32(dEx.EncodedMessage[30].ToString(System.Globalization.CultureInfo.InvariantCulture)));
            var second = String.Format("{0:x2}",
            Convert.ToUInt32(dEx.EncodedMessage[31].ToString(System.Globalization.CultureInfo.InvariantCulture)));
            // Each byte becomes two hex digits, and together they form a big-endian 16-bit value.
            // For example, bytes 0x11 and 0x6A give "116a", which is 4458, equal to REntId.
            var entId = first + second;
            if ((Convert.ToUInt32(entId,16) == REntId) || (Convert.ToUInt32(entId, 16) == LEntId))
            {
                var rLeEntId = Convert.ToUInt32(entId, 16).ToString(System.Globalization.CultureInfo.InvariantCulture);
                var myTrap = new TrapMessage(0, 0, "1.3.6.1.4.1." + rLeEntId + ".1000")
                {
                    AgentAddress = dEx.Origin.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork ? dEx.Origin.Address.ToString() : "127.0.0.1"
                };
                // The decoder's error text travels as the first variable, under the same
                // enterprise subtree.
                myTrap.Variables.Add(new Variable("1.3.6.1.4.1." + rLeEntId + ".1000.100.1",
                    new SimpleType.OctetString(dEx.Message)));
                if (dEx.Origin.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
                {
                    myTrap.Variables.Add(new Variable("1.3.6.1.2.1.55.1.8.1.1.1", new SimpleType.OctetString("")));
                    myTrap.Variables.Add(new Variable("1.3.6.1.6.3.18.1.3.0", new SimpleType.IpAddress(dEx.Origin.Address.ToString())));
                }
                else
                {
                    myTrap.Variables.Add(new Variable("1.3.6.1.2.1.55.1.8.1.1.1", new SimpleType.OctetString(dEx.Origin.Address.ToString())));
                    myTrap.Variables.Add(new Variable("1.3.6.1.6.3.18.1.3.0", new SimpleType.IpAddress("0.0.0.0")));
                }

                myTrap.Variables.Add(new Variable("1.3.6.1.6.3.18.1.4.0", new SimpleType.OctetString("public")));
                 
                SendTrap(myTrap);
            }
        }
        #endregion

        /// <summary>
        /// Sends the message to the local SNMP trap service on the destination port.
        /// </summary>
        /// <param name="message">The message to send</param>
        public void SendTrap(MessageBase message)
        {
            if (_agent != null && DEST_PORT > 0)
            {
                // The target is always loopback with the agent socket's address family. A later
                // UpdateDestinationPort call takes effect on the next send.
                _agent.Send(message, new IPEndPoint("127.0.0.1", _agent.Socket.AddressFamily , DEST_PORT));
            }
        }

        /// <summary>
        /// Sends the notification to the local SNMP trap service, converting SNMPv3 messages to a community-based version first.
        /// </summary>
        /// <param name="message">The message to send</param>
        public void SendNotification(MessageBase message)
        {
            // Version will be set to V2c or the notification will be sent as request
            if (message.Version == SnmpVersion.Three)
            {
                // The message is changed in place, so the caller's object leaves here as a
                // community-based version with community "public".
                message.Community = "public";
                message.Version = SnmpVersion.Two;
            }
            SendTrap(message);
        }

        /// <summary>
        /// Trap callback of both managers: forwards each trap or notification received on the trap
        /// port to the destination port. A failure is only logged, like the service's others.
        /// </summary>
        private void MessageReceived(Manager manager, MessageBase message, object state)
        {
            try
            {
                SendNotification(message);
            }
            catch (Exception ex)
            {
                // Catching here keeps one bad message from escaping the manager's receive
                // callback.
                Log("Failed to forward the trap from " + message.Origin + "\n" + ex.Message, EventLogEntryType.Error);
            }
        }

        #region Service Logger

        /// <summary>
        ///     Creates the event log used for service output
        /// </summary>
        private void InitServiceLogger()
        {
            try
            {
                // The source is created only when absent. If setup fails, _eventLog stays null and
                // Log falls back to trace output alone.
                if (!EventLog.SourceExists("NMSTrapSource"))
                {
                    EventLog.CreateEventSource("NMSTrapSource", "NMSTrapLog");
                }
                // The log is capped at 2048 KB.
                _eventLog = new EventLog
                {
                    Source = "NMSTrapSource",
                    Log = "NMSTrapLog",
                    MaximumKilobytes = 2048
                };
            }
            catch (Exception ex)
            {
                Log("Failed to create event log " + ex.Message, EventLogEntryType.Error);
            }
        }

        /// <summary>
        /// Log is static so the constructor, the Thrift thread and the manager callbacks can all
        /// share it. Any exception while writing is swallowed and traced together with the original
        /// message.
        /// </summary>
        private static void Log(string messageToLog, EventLogEntryType logType, bool isTest = false)
        {
            try
            {
                if (_eventLog != null && !isTest) _eventLog.WriteEntry(messageToLog, logType);
                Trace.WriteLine(messageToLog);
                if (_isDebug)
                {
                    Console.WriteLine(messageToLog);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(string.Format("Message {0}, Exception {1}, Stack {2}", messageToLog, ex.Message,
                    ex.StackTrace));
            }
        }

        #endregion

        #region Thrift Communication

        public Status UpdateNMSTrapService(TrapInfo.Thrift.TrapInfo trapInfo)
        {
            // Both engines must exist and the user name and password must be non-empty before
            // anything changes; otherwise the result is ERROR.
            if (_snmpMgrV4 == null || _snmpMgrV6 == null || string.IsNullOrEmpty(trapInfo.User) ||
                string.IsNullOrEmpty(trapInfo.Password))
                return Status.ERROR;
            var authProtocol = Dart.Snmp.AuthenticationProtocol.MD5;
            // Matching ignores case. An empty or unknown authentication name falls back to MD5,
            // and an unknown privacy name falls back to DES.
            if (!string.IsNullOrEmpty(trapInfo.AuthProtocol))
                switch (trapInfo.AuthProtocol.ToLower())
                {
                    case "sha1":
                        authProtocol = Dart.Snmp.AuthenticationProtocol.SHA1;
                        break;

                    case "md5":
                    default:
                        authProtocol = Dart.Snmp.AuthenticationProtocol.MD5;
                        break;
                }
            var privacyProtocol = Dart.Snmp.PrivacyProtocol.DES;
            if (!string.IsNullOrEmpty(trapInfo.PrivProtocol))
                switch (trapInfo.PrivProtocol.ToLower())
                {
                    case "aes128":
                        privacyProtocol = Dart.Snmp.PrivacyProtocol.AES128;
                        break;

                    case "des":
                    default:
                        privacyProtocol = Dart.Snmp.PrivacyProtocol.DES;
                        break;
                }
            // The same password serves for both authentication and privacy, and the user is added
            // to both engines so either family can decode that user's v3 traps.
            if (!_snmpMgrV4.AuthoritativeEngine.Users.ContainsKey(trapInfo.User))
            {
                _snmpMgrV4.AuthoritativeEngine.Users.Add(trapInfo.User,
                    new Passwords(trapInfo.Password, authProtocol, trapInfo.Password, privacyProtocol));
                _snmpMgrV6.AuthoritativeEngine.Users.Add(trapInfo.User,
                    new Passwords(trapInfo.Password, authProtocol, trapInfo.Password, privacyProtocol));
                return Status.ADDED;
            }
            // Only the IPv4 engine's entry is compared, because both engines are kept in step. For
            // example, an existing DES user sent again with "aes128" fails this check and is
            // replaced in both engines, giving UPDATED.
            if (_snmpMgrV4.AuthoritativeEngine.Users[trapInfo.User].PrivacyPassword.Equals(trapInfo.Password) &&
                _snmpMgrV4.AuthoritativeEngine.Users[trapInfo.User].AuthenticationProtocol == authProtocol &&
                _snmpMgrV4.AuthoritativeEngine.Users[trapInfo.User].PrivacyProtocol == privacyProtocol)
            {
                return Status.OK;
            }
            _snmpMgrV4.AuthoritativeEngine.Users[trapInfo.User] =
                new Passwords(trapInfo.Password, authProtocol, trapInfo.Password, privacyProtocol);
            _snmpMgrV6.AuthoritativeEngine.Users[trapInfo.User] =
                new Passwords(trapInfo.Password, authProtocol, trapInfo.Password, privacyProtocol);
            return Status.UPDATED;
        }
        public void UpdateDestinationPort(int port)
        {
            // Only positive ports are accepted; otherwise the current destination stays in force
            // and the rejection is logged.
            if (port > 0) DEST_PORT = port;
            else Log("Invalid destination port " + port, EventLogEntryType.Error);
        }

        public int GetVersion()
        {
            // Returns the fixed constant Version, which is 5.
            return Version;
        }
        #endregion
    }
}
